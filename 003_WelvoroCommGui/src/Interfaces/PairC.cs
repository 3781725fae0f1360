/*
 * A serializable pair of a hit time and a ControlProxyMethods value, held in a CBPair and exposed
 * both typed, as First and Second, and untyped, as FirstObject and SecondObject. Serialization
 * writes and reads the two values under the keys "First" and "Second", so GetObjectData and the
 * deserialization constructor must keep the same names.
 */
using Welvoro.Comm.Base;
using System;
using System.ComponentModel;
using System.Runtime.Serialization;

namespace Welvoro.Comm.Gui.Interfaces
{
    [DefaultProperty("First")]
    [Category("PairC")]
    [Description("PairC class")]
    [Serializable]
    public class PairC : ICBPair, ISerializable
    {
        #region Private Data
        private CBPair<DateTime, ControlProxyMethods> m_pair;
        #endregion Private Data

        #region Constructors
        public PairC(DateTime first, ControlProxyMethods second)
        {
            m_pair = new CBPair<DateTime, ControlProxyMethods>(first, second);
        }

        /// <summary>
        /// This is the deserialization constructor. GetValue throws if either key is missing from
        /// the stream, and the casts fail if a stored value has another type.
        /// </summary>
        public PairC(SerializationInfo info, StreamingContext context)
        {
            DateTime first = (DateTime)info.GetValue("First", typeof(DateTime));
            ControlProxyMethods second = (ControlProxyMethods)info.GetValue("Second", typeof(ControlProxyMethods));
            m_pair = new CBPair<DateTime, ControlProxyMethods>(first, second);
        }
        #endregion Constructors

        #region Properties
        [Category("PairC")]
        [DisplayName("Hit Time")]
        [Description("First Object")]
        public DateTime First
        {
            get { return m_pair.First; }
            set { m_pair.First = value; }
        }

        /// <summary>
        /// The category here is "PairCS" while First uses "PairC", so a property grid shows the two
        /// values in separate groups.
        /// </summary>
        [Category("PairCS")]
        [DisplayName("Hit Method")]
        [Description("Second Object")]
        public ControlProxyMethods Second
        {
            get { return m_pair.Second; }
            set { m_pair.Second = value; }
        }

        /// <summary>
        /// Each read boxes the DateTime into a new object.
        /// </summary>
        public object FirstObject
        {
            get { return m_pair.First; }
        }

        public object SecondObject
        {
            get { return m_pair.Second; }
        }
        #endregion Properties

        #region Serialization
        public void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            info.AddValue("First", First);
            info.AddValue("Second", Second);
        }
        #endregion Serialization
    }
}

#region USINGZ

using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using System.Xml;
using System.Xml.Schema;
using System.Xml.Serialization;

#endregion

namespace Welvoro.Comm.Utils
{
    /// <summary>
    /// A List that can be written both by XmlSerializer through IXmlSerializable and by runtime
    /// formatters through ISerializable.
    /// </summary>
    [Serializable()]
    public class SerializableList<TVal> : List<TVal>, IXmlSerializable, ISerializable
    {
        #region PROPERTIEZ

        private XmlSerializer valueSerializer;
        protected XmlSerializer ValueSerializer
        {
            get
            {
                if (valueSerializer == null)
                {
                    // Created lazily and cached per instance, because building an XmlSerializer is
                    // costly.
                    valueSerializer = new XmlSerializer(typeof(TVal));
                }

                return valueSerializer;
            }
        }

        /// <summary>
        /// The name of a series of nodes named &quot;Dictionary&quot;
        /// </summary>
        private const string DictionaryNodeName = "Dictionary";

        /// <summary>
        /// The name of a series of nodes named &quot;Item&quot;
        /// </summary>
        private const string ItemNodeName = "Item";

        /// <summary>
        /// The name of a node named &quot;Key&quot;
        /// </summary>
        private const string KeyNodeName = "Key";

        /// <summary>
        /// Th name of a node named &quot;Value&quot;
        /// </summary>
        private const string ValueNodeName = "Value";

        #endregion

        #region CONSTRUCTION

        public SerializableList()
        { }

        public SerializableList(List<TVal> list) : base(list)
        { }

        public SerializableList(IEnumerable<TVal> list) : base(list)
        { }

        public SerializableList(int capacity) : base(capacity)
        { }

        /// <summary>
        /// Reads the count first, then items named Item0, Item1 and so on; names must match
        /// GetObjectData.
        /// </summary>
        protected SerializableList(SerializationInfo info, StreamingContext context)
        {
            // Get the value of the custom collection as an int
            int totalValues = info.GetInt32("ItemCount");

            // Iterate over the stored items and load them
            for (int currentIndex = 0; currentIndex < totalValues; currentIndex++)
            {
                TVal value = (TVal)info.GetValue(string.Format("Item{0}", currentIndex), typeof(TVal));
                // Add the item to the list
                Add(value);
            }
        }

        #endregion

        #region UTLITIEZ

        public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // Write out the number of custom objects stored
            info.AddValue("ItemCount", Count);

            int iter = 0;
            foreach (TVal value in this)
            {
                // Each value is stored under its index, so three items give Item0 to Item2 plus
                // ItemCount 3.
                info.AddValue(string.Format("Item{0}", iter), value, typeof(TVal));
                iter++;
            }
        }

        public virtual void WriteXml(XmlWriter writer)
        {
            foreach (TVal value in this)
            {
                // Each value is wrapped in an Item element; ReadXml expects exactly this wrapper.
                writer.WriteStartElement(ItemNodeName);
                ValueSerializer.Serialize(writer, value);
                writer.WriteEndElement();
            }
        }

        public virtual void ReadXml(XmlReader reader)
        {
            // An empty element such as <List/> has no end tag, so reading further would consume
            // the next sibling.
            if (reader.IsEmptyElement)
            {
                return;
            }

            if (!reader.Read())
            {
                throw new XmlException("Error in Deserialization of List");
            }

            // Loops until the list's own end tag; MoveToContent skips whitespace between items.
            while (reader.NodeType != XmlNodeType.EndElement)
            {
                reader.ReadStartElement(ItemNodeName);

                TVal newTVal = (TVal)ValueSerializer.Deserialize(reader);
                reader.ReadEndElement();

                Add(newTVal);
                reader.MoveToContent();
            }
            reader.ReadEndElement();
        }

        public virtual XmlSchema GetSchema()
        {
            return null;
        }

        #endregion
    }
}

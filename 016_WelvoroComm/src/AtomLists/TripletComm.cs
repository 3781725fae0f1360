using System.Collections.Generic;
using Welvoro.Comm;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;

namespace Welvoro.Comm.AtomLists
{
    /// <summary>
    /// A real-valued triplet of X, Y and Z, such as a position, size or direction; Quantity and
    /// PreferredUnits apply to all three values.
    /// </summary>
    public class TripletComm : DoubleListComm
    {
        public virtual DoubleComm X { get { return (DoubleComm)this["X"]; } }

        public virtual DoubleComm Y { get { return (DoubleComm)this["Y"]; } }

        public virtual DoubleComm Z { get { return (DoubleComm)this["Z"]; } }

        /// <summary>
        /// The quantity of the three values; read from X, set on all three.
        /// </summary>
        public virtual string Quantity
        {
            get { return X.Quantity; }
            set
            {
                X.Quantity = value;
                Y.Quantity = value;
                Z.Quantity = value;
            }
        }

        /// <summary>
        /// The preferred units of the three values; read from X, set on all three.
        /// </summary>
        public virtual string PreferredUnits
        {
            get { return X.PreferredUnits; }
            set
            {
                X.PreferredUnits = value;
                Y.PreferredUnits = value;
                Z.PreferredUnits = value;
            }
        }

        /// <summary>
        /// The values of X, Y and Z in their preferred units, in that order.
        /// </summary>
        public virtual List<double> PreferredValue
        {
            get { return new List<double>() { X.PreferredValue, Y.PreferredValue, Z.PreferredValue }; }
            set
            {
                X.PreferredValue = value[0];
                Y.PreferredValue = value[1];
                Z.PreferredValue = value[2];
            }
        }

        public TripletComm()
            : base()
        {
            this.Add("X", new DoubleComm());
            this.Add("Y", new DoubleComm());
            this.Add("Z", new DoubleComm());
        }

        public TripletComm(CBTriple<double> values)
            : this()
        {
            X.Value = values.First;
            Y.Value = values.Second;
            Z.Value = values.Third;
        }
    }
}

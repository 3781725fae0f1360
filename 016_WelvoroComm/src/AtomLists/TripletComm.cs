using System;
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

        /// <summary>
        /// The Euclidean length of the triplet, sqrt(X² + Y² + Z²), in base units.
        /// </summary>
        public virtual double Length
        {
            get { return Math.Sqrt(X.Value * X.Value + Y.Value * Y.Value + Z.Value * Z.Value); }
        }

        /// <summary>
        /// The three base-unit values in brief, such as "(1, 0, 0)".
        /// </summary>
        public virtual string ShortString
        {
            get { return string.Format(Singletons.Config.Instance.NumberProvider, "({0}, {1}, {2})", X.Value, Y.Value, Z.Value); }
        }

        /// <summary>
        /// The display values of X, Y and Z, such as "1.2 m, 0 m, 3 m".
        /// </summary>
        public virtual string DisplayValue
        {
            get { return X.DisplayValue + ", " + Y.DisplayValue + ", " + Z.DisplayValue; }
        }

        public TripletComm()
            : base()
        {
            this.Add("X", new DoubleComm());
            this.Add("Y", new DoubleComm());
            this.Add("Z", new DoubleComm());
        }

        public TripletComm(double x, double y, double z)
            : this()
        {
            X.Value = x;
            Y.Value = y;
            Z.Value = z;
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

using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;

using Welvoro.Comm;
using System.CodeDom;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;

namespace Welvoro.Comm.AtomLists
{
    /// <summary>
    /// Comm for color handling.
    /// </summary>
    public class ColorComm : AtomList<DoubleComm, double>
    {
        /// <summary>
        /// Virtual property for setting and getting the alpha value.
        /// </summary>
        public virtual DoubleComm A { get { return (DoubleComm)this["A"]; } }

        /// <summary>
        /// Virtual property for setting and getting the red value.
        /// </summary>
        public virtual DoubleComm R { get { return (DoubleComm)this["R"]; } }

        /// <summary>
        /// Virtual property for setting and getting the green value.
        /// </summary>
        public virtual DoubleComm G { get { return (DoubleComm)this["G"]; } }

        /// <summary>
        /// Virtual property for setting and getting the blue value.
        /// </summary>
        public virtual DoubleComm B { get { return (DoubleComm)this["B"]; } }

        /// <summary>
        /// Gets or sets the color as a system color.
        /// </summary>
        [Category("ColorComm"), Description("The color as a system color.")]
        public Color SystemColor { get { return GetAsSystemColor(); } set { SetFromSystemColor(value); } }

        /// <summary>
        /// Default constructor for this class. Initializes RGBA to 0.0
        /// </summary>
        public ColorComm()
            : this(0.0, 0.0, 0.0, 0.0)
        {
        }

        /// <summary>
        /// A custom constructor that initializes all values.
        /// </summary>
        public ColorComm(double rd, double gd, double bd, double ad)
        {

            // Each channel is a separate atom limited to 0.0 to 1.0 with fixed bounds and shown
            // with three significant digits, for example 0.502.
            DoubleComm valR = new DoubleComm()
            {
                RangeMax = 1.0,
                RangeMin = 0.0,
                RangeMinIsFixed = true,
                RangeMaxIsFixed = true,
                FormatString = "G3"
            };

            DoubleComm valG = new DoubleComm()
            {
                RangeMax = 1.0,
                RangeMin = 0.0,
                RangeMinIsFixed = true,
                RangeMaxIsFixed = true,
                FormatString = "G3"
            };

            DoubleComm valB = new DoubleComm()
            {
                RangeMax = 1.0,
                RangeMin = 0.0,
                RangeMinIsFixed = true,
                RangeMaxIsFixed = true,
                FormatString = "G3"
            };

            DoubleComm valA = new DoubleComm()
            {
                RangeMax = 1.0,
                RangeMin = 0.0,
                RangeMinIsFixed = true,
                RangeMaxIsFixed = true,
                FormatString = "G3"
            };

            // The atoms must be stored under their keys before the values are set, because R, G, B
            // and A look them up by name.
            this["R"] = valR;
            this["G"] = valG;
            this["B"] = valB;
            this["A"] = valA;
            R.Value = rd;
            G.Value = gd;
            B.Value = bd;
            A.Value = ad;
        }

        /// <summary>
        /// Another constructor, C-type copy constructor.
        /// </summary>
        /// <param name="other">The color comm to copy from.</param>
        public ColorComm(ColorComm other)
            : this(other.R.Value, other.G.Value, other.B.Value, other.A.Value)
        {
        }

        /// <summary>
        /// Adds the given atom comm at the given index.
        /// </summary>
        /// <param name="itemComm">The atom comm to add.</param>
        /// <param name="insertAt">At which index to insert the item.</param>
        public override void Add(ICommBase itemComm, int insertAt)
        {
            // Adds no behaviour beyond the base class; the count read here is not used.
            int count = this.Count;
            base.Add(itemComm, insertAt);
        }

        /// <summary>
        /// Gets the item from the color list as a System color
        /// </summary>
        /// <returns>Returns the system color.</returns>
        public System.Drawing.Color GetAsSystemColor()
        {
            return RealColor.GetAsSystemColor(R.Value, G.Value, B.Value, A.Value);
        }

        /// <summary>
        /// Converts a system color and updates this color's value to that color.
        /// </summary>
        /// <param name="color">The color to store.</param>
        public void SetFromSystemColor(System.Drawing.Color color)
        {
            // The list returned by RealColor is read in R, G, B, A order and must hold at least
            // four entries.
            List<double> rgba = RealColor.GetFromSystemColor(color);
            R.Value = rgba[0];
            G.Value = rgba[1];
            B.Value = rgba[2];
            A.Value = rgba[3];
        }

        /// <summary>
        /// This method creates an atom comm of the proper type.
        /// </summary>
        /// <returns>The created item.</returns>
        public override DoubleComm CreateAndAppend()
        {
            // Unlike the other lists, the new atom is returned without being appended.
            return new DoubleComm();
        }

        /// <summary>
        /// Enumerates the underlying data list directly.
        /// </summary>
        public IEnumerator GetEnumerator() { return m_dataList.GetEnumerator(); }
    }
}

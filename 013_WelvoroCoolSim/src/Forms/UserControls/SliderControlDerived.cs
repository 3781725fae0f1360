using System;
using System.Linq;
using System.Windows.Forms;

using Welvoro;
using Welvoro.CoolSim;
using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Singletons;
using Welvoro.CoolSim.Comms;

namespace Welvoro.CoolSim.Forms.UserControls
{
    /// <summary>
    /// Modelled after base slider control
    /// Avoids direct modification of base class
    /// </summary>
    public partial class SliderControlDerived : SliderControl
    {
        #region Declarations

        public delegate void InvalidDataEnteredHandler();
        public delegate void ValueChangedHandler(double changedValue);

        public event InvalidDataEnteredHandler OnInvalidDataEntered;
        public event ValueChangedHandler OnValueChanged;

        private Room m_room;

        #endregion

        #region Constructors

        /// <summary>
        /// Slider constructor
        /// </summary>
        public SliderControlDerived()
        {
            InitializeComponent();
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Initializes track bar based on the current room's supply plenum height
        /// </summary>
        protected override void initializeTrackbar()
        {
            // This runs from the base constructor, so a current session document with a room must
            // exist whenever this control is created, including in the designer.
            CoolSimDoc cDoc = (CoolSimDoc)ApplicationManager.Instance.CurrentApplication.Session.CurrentContext.CurrentDocument;
            m_room = cDoc.GetRoom();

            // The bar's lower end is the negated plenum height. Example: height 1.76 gives -1.76,
            // and Floor gives -2, so a fractional height always widens the range downward.
            double val = 0 - (double)m_room.SupplyPlenumHeight.Value;

            int lower = (int)(Math.Round(val));

            // Math.Round alone could round -1.4 up to -1 and cut off part of the range; Floor
            // keeps the full negative span.
            if (val < 0)
            {
                lower = (int)Math.Floor(val);
            }

            trackBar.Minimum = lower;
            // The range is fixed at four decimal places regardless of Precision: Maximum 10000 and
            // SmallChange 100.
            int pVal = (int)Math.Pow(10, 4);
            trackBar.Maximum = pVal;
            trackBar.SmallChange = (int)(pVal / 100);
        }

        /// <summary>
        /// Sets value from the value text box; out of range input is replaced by the visible limit
        /// </summary>
        protected override bool setValueByValue()
        {
            try
            {
                if (textBoxValue.Text.Contains(".") && textBoxValue.Text.EndsWith("."))
                {
                    setInValidInputColor(textBoxValue);
                    return false;
                }

                // Because the previous check already returns for every text ending in ".", this
                // branch is reached only when that check is changed.
                if (textBoxValue.Text.EndsWith("."))
                {
                    setInValidInputColor(textBoxValue);
                    return true;
                }

                dettachControls();
                bool bResult = false;
                string strVal = textBoxValue.Text;
                double value = 0.0;
                

                if (isDoubleValue(strVal, out value))
                {
                    // Out-of-range input rewrites the text to the nearer visible limit, which is
                    // then applied to m_value, the bar and the percentage like any typed value.
                    if (value > VisibleMaximum || value < VisibleMinimum)
                    {
                        if (value > VisibleMaximum)
                        {
                            textBoxValue.Text = VisibleMaximum.ToString();
                            value = VisibleMaximum;
                        }
                        else if (value < VisibleMinimum)
                        {
                            textBoxValue.Text = VisibleMinimum.ToString();
                            value = VisibleMinimum;
                        }
                    }
                    setValidInputColor(textBoxValue);
                    setValidInputColor(textBoxPercentage);

                    textBoxPercentage.Clear();
                    m_value = value;

                    // The percentage is measured from the visible minimum across the full
                    // span. Example: -2..10 gives a divisor of 12.
                    double perVal = ((m_value - VisibleMinimum) * 100) / (VisibleMaximum - VisibleMinimum);

                    perVal = Math.Round(perVal, MidpointRounding.AwayFromZero);

                    textBoxPercentage.Text = perVal.ToString() + "%";

                    //Based on trackBar value, slider is internal
                    int val = (int)(Math.Round((((double)trackBar.Maximum * (m_value - VisibleMinimum)) / (VisibleMaximum - VisibleMinimum)), MidpointRounding.AwayFromZero));

                    if (val >= 0 && val <= trackBar.Maximum)
                    {
                        trackBar.Value = val;
                    }
                    else if (val < 0)
                    {
                        trackBar.Value = 0;
                    }
                    else if (val > trackBar.Maximum)
                    {
                        trackBar.Value = trackBar.Maximum;
                    }
                    bResult = true;
                }
                else
                {
                    setInValidInputColor(textBoxValue);
                    bResult = false;
                }

                attachControls();
                return bResult;
            }
            catch (Exception ex)
            {
                throw new Exception("Invalid Input Value.\n" + ex.Message);
            }
        }

        #endregion
    }
}

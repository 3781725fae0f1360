/*
 * Keeps one double value in sync across a trackbar, a percentage box and a value box. User input
 * in any of the three goes through a setValueBy method, which computes m_value, rewrites the other
 * two displays and, on success, raises OnValueChanged. SetValue is the programmatic path: it
 * clamps to the allowed range and redraws through updateControls without raising the event. The
 * visible range maps m_value to a bar position and a percentage, while the allowed range only
 * clamps. Every programmatic write to a child control happens between dettachControls and
 * attachControls so it does not re-enter the input handlers. Rejected input turns its box pink and
 * raises OnInvalidDataEntered.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

using Welvoro;
using Welvoro.CoolSim;
using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui;
using Welvoro.CoolSim.Comms;

namespace Welvoro.CoolSim.Forms.UserControls
{
    /// <summary>
    /// Slider has a trackbar and two text boxes: value and % (percentage of value realtived to range)
    /// </summary>
    public partial class SliderControl : UserControl
    {
        #region Declarations

        public delegate void InvalidDataEnteredHandler();
        public delegate void ValueChangedHandler(double changedValue);

        /// <summary>
        /// Raised once for every box that setInValidInputColor marks as invalid, so one bad entry
        /// can raise it more than once.
        /// </summary>
        public event InvalidDataEnteredHandler OnInvalidDataEntered;
        public event ValueChangedHandler OnValueChanged;
        
        private Room m_room;
        private int m_precision = 2;
        /// <summary>
        /// Divides 10^Precision to give the bar's SmallChange. Setting Ticks does not rebuild the
        /// bar; the new count applies the next time initializeTrackbar runs, for example on the
        /// next Precision change.
        /// </summary>
        private int m_tickCount = 100;
        /// <summary>
        /// The visible range maps m_value to a bar position and a percentage in the input paths.
        /// The allowed range below only clamps m_value in its setters and in SetValue.
        /// </summary>
        private double m_visibleMin = 0.0;
        private double m_visibleMax = 0.0;
        private double m_allowedMin = 0.0;
        private double m_allowedMax = 0.0;
        /// <summary>
        /// Protected so a subclass's setValueByValue can commit typed values directly.
        /// </summary>
        protected double m_value = 0.0;
        private string m_controlLabel;
        private Color m_controlColor;
        
        #endregion

        #region Properties
        
        /// <summary>
        /// Gets or sets slider minmum value.
        /// </summary>
        public double VisibleMinimum
        {
            get { return m_visibleMin; }
            set
            {
                // Raising the minimum pulls m_value up to it, but the displays are not redrawn
                // until the next update.
                m_visibleMin = value;
                if (m_value < m_visibleMin)
                {
                    m_value = m_visibleMin;
                }
            }
        }

        /// <summary>
        /// Gets or sets slider maximum value
        /// </summary>
        public double VisibleMaximum
        {
            get { return m_visibleMax; }
            // Unlike the other range setters, this one leaves m_value unchanged.
            set { m_visibleMax = value; }
        }

        /// <summary>
        /// Gets or sets slider minimum aloowed value
        /// </summary>
        public double AllowedMinimum
        {
            get { return m_allowedMin; }
            set 
            { 
                m_allowedMin = value;
                if (m_value < m_allowedMin)
                {
                    m_value = m_allowedMin;
                }
            }
        }

        /// <summary>
        /// Gets or sets slider maximum allowed value
        /// </summary>
        public double AllowedMaximum
        {
            get { return m_allowedMax; }
            set 
            { 
                m_allowedMax = value;
                if (m_value > m_allowedMax)
                {
                    m_value = m_allowedMax;
                }
            }
        }

        /// <summary>
        /// Gets or sets value precision
        /// </summary>
        public int Precision
        {
            get { return m_precision; }
            set 
            { 
                m_precision = value;
                // Rebuilds the bar immediately, so the bar's Maximum always follows Precision.
                initializeTrackbar();
            }
        }

        /// <summary>
        /// Gets or sets slider tickcount
        /// </summary>
        public int Ticks
        {
            get { return m_tickCount; }
            set { m_tickCount = value; }
        }

        /// <summary>
        /// Gets current value.
        /// </summary>
        public double Value
        {
            get { return m_value; }
        }

        /// <summary>
        /// Gets or sets slider label
        /// </summary>
        public string Label
        {
            get { return m_controlLabel; }
            set 
            {
                m_controlLabel = value;
                controlText.Text = m_controlLabel;
            }
        }

        /// <summary>
        /// Gets or sets slider trackbar color
        /// </summary>
        public Color Color
        {
            get { return m_controlColor; }
            set 
            { 
                m_controlColor = value;
                setControlColor();
            }
        }

        public bool PercentageBoxVisible
        {
            get { return textBoxPercentage.Visible; }
            set 
            {
                textBoxPercentage.Visible = value;
                // Hiding the box lets the bar span its own column and the percentage column of the
                // four-column table; showing it shrinks the span back to one column.
                if (!textBoxPercentage.Visible)
                {
                    // Trackbar is sized to fill two columns (i.e. control label column and value column)
                    tableLayoutPanel1.SetColumnSpan(trackBar, 2);
                    trackBar.Width = trackBar.Width + textBoxPercentage.Width;
                }
                else
                {
                    tableLayoutPanel1.SetColumnSpan(trackBar, 1);
                    trackBar.Width = trackBar.Width - textBoxPercentage.Width;
                }
            }
        }

        #endregion

        #region Constructors

        /// <summary>
        /// Slider constructor
        /// </summary>
        public SliderControl()
        {
            // The range setters run after InitializeComponent because they read and write m_value.
            // initializeTrackbar is virtual, so a subclass override runs here, before the subclass
            // constructor's own body.
            InitializeComponent();
            VisibleMinimum = 0;
            VisibleMaximum = 100;
            AllowedMinimum = 0;
            AllowedMaximum = 100;
            initializeTrackbar();
            // The only attach not preceded by a detach in the same method; it gives each handler
            // its single subscription.
            attachControls();
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// Allows to programatically set slider value. Doesn't fire OnValueChanged event
        /// </summary>
        /// <param name="value">Value to be set</param>
        public void SetValue(double value)
        {
            // Clamps to the allowed range, not the visible one. Example: allowed 0..100,
            // SetValue(150) stores 100 and SetValue(-5) stores 0.
            if (value < m_allowedMin)
            {
                m_value = m_allowedMin;
            }
            else if (value > m_allowedMax)
            {
                m_value = m_allowedMax;
            }
            else
            {
                m_value = value;
            }
            // updateControls detaches the handlers, so the bar move it makes cannot route back
            // into OnValueChanged.
            updateControls();
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Initializes track bar based on Precision and Ticks
        /// </summary>
        protected virtual void initializeTrackbar()
        {
            trackBar.Minimum = 0;

            // Precision decides the bar's resolution. Example: Precision 2 gives Maximum 100, and
            // with 100 ticks the SmallChange is 1. Precision 4 gives 10000 and a SmallChange of
            // 100. The division is integer, so Precision 1 with 100 ticks gives 0, and a tick
            // count of zero throws DivideByZeroException.
            int pVal = (int)Math.Pow(10, m_precision);
            trackBar.Maximum = pVal;
            trackBar.SmallChange = (int) (pVal/m_tickCount);
        }

        #region Text Box events handling

        /// <summary>
        /// Reached only through the TextChanged subscription made in attachControls; it commits on
        /// every keystroke while the box has focus.
        /// </summary>
        private void textBoxPercentage_TextChanged(object sender, EventArgs e)
        {
            updateTextBoxPercentageDependentControls();
        }

        protected void textBoxValue_LostFocus(object sender, EventArgs e)
        {
            // A box still showing its value is no change of it.
            if (textBoxValue.Text == m_value.ToString())
                return;
            //Precision is enforced only on textBoxValue
            if (textBoxValue.Text.Contains("."))
            {
                // Truncates rather than rounds. Example: "1.239" with Precision 2 gives indPointer
                // 1 and upper 4, and 3 - 1 = 2 digits is not more than 2, so nothing is cut.
                // "1.2399" gives 4 digits, which is more than 2, so the text becomes "1.23".
                int indPointer = textBoxValue.Text.IndexOf(".");
                int upper = indPointer + Precision + 1;

                if ((textBoxValue.Text.Length - 1) - indPointer > m_precision)
                {
                    //999.99999999 =  999.99
                    textBoxValue.Text = textBoxValue.Text.Remove(upper);
                }
            }

            // This runs on every loss of focus and commits the box's value: under Mono the focus
            // has already moved on (textBoxValue is no longer the ActiveControl) when it comes.
            if (setValueByValue())
            {
                // A failed parse returns false here, so no event is raised and the box stays pink.
                fireValueChangedEvent();
            }
        }

        #endregion

        /// <summary>
        /// Updates slider controls base on current value
        /// </summary>
        private void updateControls()
        {
            // Detaches first, because writing trackBar.Value would otherwise raise ValueChanged
            // and commit the value a second time.
            dettachControls();

            double fAllowedPercentageValue = 0.0;

            // This percentage uses the allowed range, and an empty or inverted range leaves it at
            // 0. Example: allowed 0..100 with m_value 37.5 gives 37.5, which the cast below
            // truncates to 37.
            if ((AllowedMaximum - AllowedMinimum) > 0)
            {
                fAllowedPercentageValue = ((m_value - AllowedMinimum) * 100.0) / (AllowedMaximum - AllowedMinimum);
            }

            int iPercentageVal = (int)fAllowedPercentageValue;

            // No child has focus, so all three displays are rewritten. Here the bar follows the
            // allowed-range percentage, whereas the focused branches below use the visible range.
            if (this.ActiveControl == null)
            {
                textBoxPercentage.Text = iPercentageVal + "%";
                textBoxValue.Text = m_value.ToString();
                // Example: Maximum 100 and 37 percent give position 37. With Maximum 10000 the
                // same percentage gives 3700.
                int _val = (int)(trackBar.Maximum * iPercentageVal / 100.0);

                // TrackBar.Value throws outside Minimum..Maximum, so positions are clamped into
                // 0..Maximum before assignment, here and in every copy of this check below.
                if (_val >= 0 && _val <= trackBar.Maximum)
                {
                    trackBar.Value = _val;
                }
                else if (_val < 0)
                {
                    trackBar.Value = 0;
                }
                else if (_val > trackBar.Maximum)
                {
                    trackBar.Value = trackBar.Maximum;
                }
                setValidInputColor(textBoxPercentage);
                setValidInputColor(textBoxValue);

                attachControls();
                return;
            }

            // The box being edited is left as the user's own text, with no "%" sign, which matches
            // the bare number that textBoxPercentage_Enter leaves in it.
            if (this.ActiveControl.Name == textBoxPercentage.Name)
            {
                textBoxValue.Text = m_value.ToString();

                // Maps m_value across the visible range and rounds half away from zero. Example:
                // visible 0..100, Maximum 100 and m_value 42.5 give 42.5, which rounds to 43.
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

                textBoxPercentage.Text = iPercentageVal.ToString();
            }

            if (this.ActiveControl.Name == textBoxValue.Name)
            {
                // Example: visible 0..200 and m_value 25 give 12.5, which rounds to 13, so the box
                // shows "13%".
                int _per = (int)(Math.Round(((m_value - VisibleMinimum) * 100) / (VisibleMaximum - VisibleMinimum), MidpointRounding.AwayFromZero));
                textBoxPercentage.Text = _per.ToString() + "%";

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

                textBoxValue.Text = m_value.ToString();
            }

            // The branches compare by Name, so if the focused child is none of the three, only the
            // colours are reset.
            if (this.ActiveControl.Name == trackBar.Name)
            {
                int _per = (int)(Math.Round(((m_value - VisibleMinimum) * 100) / (VisibleMaximum - VisibleMinimum), MidpointRounding.AwayFromZero));
                textBoxPercentage.Text = _per.ToString() + "%";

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

                textBoxValue.Text = m_value.ToString();
            }

            setValidInputColor(textBoxPercentage);
            setValidInputColor(textBoxValue);
            
            attachControls();
        }
        
        private void updateTrackBarDependentControls()
        {
            //Don't handle when trackBar's value changed by the parent code
            if (this.ActiveControl != null && this.ActiveControl.Name == trackBar.Name)
             {
                // setValueByTrackBar returns true whenever it does not throw, so each user-driven
                // bar move raises OnValueChanged.
                if (setValueByTrackBar())
                 {
                     fireValueChangedEvent();
                 }
             }
        }
        
        private void updateTextBoxPercentageDependentControls()
        {
            // The && chain makes setValueByPercentage run only while the percentage box has focus,
            // so a programmatic text change never commits.
            if (this.ActiveControl != null && this.ActiveControl.Name == textBoxPercentage.Name && setValueByPercentage())
            {
                fireValueChangedEvent();
            }
        }
        
        protected void updateTextBoxValueDependentControls()
        {
            // Used for the Enter key in the value box, which commits without waiting for focus to
            // leave.
            if (this.ActiveControl != null && this.ActiveControl.Name == textBoxValue.Name && setValueByValue())
            {
                fireValueChangedEvent();
            }
        }

        #region Slider calculations

        private bool setValueByTrackBar()
        {
            try
            {
                // Inverse of the position mapping. Example: visible 0..50 with the bar at 30 of
                // 100 gives m_value 15, and the percentage box then shows "30%".
                dettachControls();
               
                //Based on trackBar value, slider is internal
                double val = VisibleMinimum + ((double)trackBar.Value / (double)trackBar.Maximum) * (VisibleMaximum - VisibleMinimum);

                //Slider value is calculated based on Maximum and Minimum
                m_value = val;
                textBoxValue.Text = m_value.ToString();
                
                //Text boxes are updated based on value
                double perVal = ((m_value - VisibleMinimum) * 100) / (VisibleMaximum - VisibleMinimum);

                // Half percentages round away from zero, so 12.5 shows as "13%".
                perVal = Math.Round(perVal, MidpointRounding.AwayFromZero);
                
                textBoxPercentage.Clear();
                textBoxPercentage.Text = perVal.ToString() + "%";
                setValidInputColor(textBoxPercentage);
                setValidInputColor(textBoxValue);
                attachControls();
                return true;
            }
            catch (Exception ex)
            {
                // The rethrown exception carries only the original message under a fixed prefix.
                throw new Exception("Invalid Input Value.\n" + ex.Message);
            }
        }

        private bool setValueByPercentage()
        {
            try
            {
                dettachControls();

                bool bResult = false;

                string strPerValue = textBoxPercentage.Text;

                int percentVal = 0;
                
                // The percentage box text itself is not rewritten here, so the user's typing stays
                // untouched while the other two displays follow.
                if (isValidPercentageValue(strPerValue, out percentVal))
                {
                    setValidInputColor(textBoxPercentage);
                    setValidInputColor(textBoxValue);

                    // Percentages outside 0..100 are not clamped. Example: 150% on visible 0..100
                    // gives m_value 150, while the bar is clamped to its Maximum below.
                    double val = VisibleMinimum + (percentVal*(VisibleMaximum - VisibleMinimum)/100);
                    m_value = val;
                    textBoxValue.Text = m_value.ToString();

                    //Based on trackBar value, slider is internal
                    int trackPosition = (int)(Math.Round((((double)trackBar.Maximum * (m_value - VisibleMinimum)) / (VisibleMaximum - VisibleMinimum)), MidpointRounding.AwayFromZero));

                    if (trackPosition >= 0 && trackPosition <= trackBar.Maximum)
                    {
                        trackBar.Value = trackPosition;
                    }
                    else if (trackPosition < 0)
                    {
                        trackBar.Value = 0;
                    }
                    else if (trackPosition > trackBar.Maximum)
                    {
                        trackBar.Value = trackBar.Maximum;
                    }

                    // Recomputes m_value from the same percentage and range as above.
                    double valueFromPercent = VisibleMinimum + ((VisibleMaximum - VisibleMinimum) * percentVal / 100.0);
                    m_value = valueFromPercent;
                    bResult = true;
                }
                else
                {
                    // Fires OnInvalidDataEntered on every keystroke that leaves unparsable text,
                    // since this path runs on each TextChanged.
                    setInValidInputColor(textBoxPercentage);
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

        protected virtual bool setValueByValue()
        {
            try
            {
                // Text such as "12." is rejected before any handler is detached, so nothing is
                // committed and no attach is needed on this return.
                if (textBoxValue.Text.Contains(".") && textBoxValue.Text.EndsWith("."))
                {
                    setInValidInputColor(textBoxValue);
                    return false;
                }

                if (textBoxValue.Text.EndsWith("."))
                {
                    setValidInputColor(textBoxValue);
                    return true;
                }

                dettachControls();
                bool bResult = false;
                string strVal = textBoxValue.Text;
                double value = 0.0;

                // A parsed value is not clamped to either range here. Example: visible 0..100 and
                // typed 150 give "150%" and a bar pinned at its Maximum.
                if (isDoubleValue(strVal, out value))
                {
                    setValidInputColor(textBoxValue);
                    setValidInputColor(textBoxPercentage);
                    
                    textBoxPercentage.Clear();
                    m_value = value;

                    // Same rounding rule as setValueByTrackBar, so the three input paths show the
                    // same percentage for the same value.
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

        private bool isValidPercentageValue(string perValue, out int val)
        {
            val = 0;
            bool bIsDouble = false;
            
            // Any "." is rejected, so only whole percentages are accepted, and a rejected value
            // leaves val at 0.
            if (perValue.Contains(".") == true)
            {
                return bIsDouble;
            }

            // A "%" is stripped only as the last character. Example: "45%" parses to 45 and "4%5"
            // fails. A lone "%" leaves an empty string, which fails to parse.
            if (perValue.Contains("%") == true && perValue.IndexOf("%") == (perValue.Length - 1))
            {
                //Differentiate "%" over "" only if % is at the end
                return int.TryParse(perValue.Remove(perValue.IndexOf("%")), out val);
            }

            // Accepts a bare whole number, including a negative one such as "-10".
            return int.TryParse(perValue, out val);
        }

        protected bool isDoubleValue(string valueStr, out double value)
        {
            // Parses with the current culture's number format, while the "." checks in the callers
            // look for a literal period.
            return double.TryParse(valueStr, out value);
        }

        #endregion

        #region Set colors according to input validations

        protected void setInValidInputColor(object control)
        {
            if (control is System.Windows.Forms.TextBox)
            {
                (control as System.Windows.Forms.TextBox).BackColor = Color.LightPink;
                (control as System.Windows.Forms.TextBox).ForeColor = Color.White;
                // Only text boxes are recoloured and reported; any other control passed in is
                // ignored.
                fireInvalidDataEnteredEvent();
            }
        }

        protected void setValidInputColor(object control)
        {
            if (control is System.Windows.Forms.TextBox)
            {
                (control as System.Windows.Forms.TextBox).BackColor = Color.White;
                (control as System.Windows.Forms.TextBox).ForeColor = Color.Black;
            }
        }

        #endregion

        private void setControlColor()
        {
            trackBar.BackColor = m_controlColor;
        }

        #region Fire control events

        protected void fireValueChangedEvent()
        {
            if (OnValueChanged != null)
            {
                // Sends the committed m_value, which may lie outside the visible range when it
                // came from a typed value or percentage.
                OnValueChanged(m_value);
            }
        }
        
        private void fireInvalidDataEnteredEvent()
        {
            if (OnInvalidDataEntered != null)
            {
                OnInvalidDataEntered();
            }
        }

        #endregion

        #region Attach and Detach events

        protected void attachControls()
        {
            // Removing a delegate compares target and method, so the fresh instances built in
            // dettachControls remove these, and removing one that is not subscribed does nothing.
            // Every path that detaches must reach this method again, or all input handling stops.
            trackBar.ValueChanged += new EventHandler(trackBar_ValueChanged);
            textBoxValue.LostFocus += new EventHandler(textBoxValue_LostFocus);
            textBoxPercentage.TextChanged += new EventHandler(textBoxPercentage_TextChanged);
            textBoxValue.KeyPress += new KeyPressEventHandler(textBoxValue_KeyPress);
            textBoxPercentage.KeyPress += new KeyPressEventHandler(textBoxPercentage_KeyPress);
            textBoxPercentage.Enter += new EventHandler(textBoxPercentage_Enter);
            textBoxPercentage.Leave += new EventHandler(textBoxPercentage_Leave);
        }

        protected void dettachControls()
        {
            // Called at the start of each programmatic update, so the text and position writes
            // that follow raise no commits.
            trackBar.ValueChanged -= new EventHandler(trackBar_ValueChanged);
            textBoxValue.LostFocus -= new EventHandler(textBoxValue_LostFocus);
            textBoxPercentage.TextChanged -= new EventHandler(textBoxPercentage_TextChanged);
            textBoxValue.KeyPress -= new KeyPressEventHandler(textBoxValue_KeyPress);
            textBoxPercentage.KeyPress -= new KeyPressEventHandler(textBoxPercentage_KeyPress);
            textBoxPercentage.Enter -= new EventHandler(textBoxPercentage_Enter);
            textBoxPercentage.Leave -= new EventHandler(textBoxPercentage_Leave);
        }

        #endregion

        #region Event Callbacks

        private void trackBar_ValueChanged(object sender, EventArgs e)
        {
            updateTrackBarDependentControls();
        }

        private void textBoxPercentage_Enter(object sender, EventArgs e)
        {
            //Dettaching event because make sure "%" is not fired again.
            textBoxPercentage.TextChanged -= new EventHandler(textBoxPercentage_TextChanged);
            // Remove drops the "%" and anything after it, so "45%" becomes "45" for editing.
            // TextChanged is unhooked around this so the strip is not taken as user input.
            if (textBoxPercentage.Text.Contains("%") == true)
            {
                textBoxPercentage.Text = textBoxPercentage.Text.Remove(textBoxPercentage.Text.IndexOf("%"));
            }
            textBoxPercentage.TextChanged += new EventHandler(textBoxPercentage_TextChanged);
        }

        private void textBoxPercentage_Leave(object sender, EventArgs e)
        {
            //Dettaching event because make sure "%" is not fired again.
            textBoxPercentage.TextChanged -= new EventHandler(textBoxPercentage_TextChanged);
            int perVal = 0;
            // Invalid text is left without a "%", so it keeps its pink marking and stays visibly
            // different from a committed percentage.
            if (isValidPercentageValue(textBoxPercentage.Text, out perVal) == true && textBoxPercentage.Text.Contains("%") == false)
            {
                textBoxPercentage.Text = textBoxPercentage.Text + "%";
            }
            textBoxPercentage.TextChanged += new EventHandler(textBoxPercentage_TextChanged);
        }

        private void textBoxValue_KeyPress(object sender, KeyPressEventArgs e)
        {
            // '\r' is the Enter key; the value box otherwise commits only when it loses focus.
            if (e.KeyChar == '\r')
            {
                updateTextBoxValueDependentControls();
            }
        }
        
        private void textBoxPercentage_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (e.KeyChar == '\r')
            {
                // The percentage box already commits on each keystroke, so Enter commits the same
                // text again and raises OnValueChanged a second time.
                updateTextBoxPercentageDependentControls();
            }
        }

        #endregion

        #endregion
    }
}

/*
 * Presents a FloatCtrl as a units-aware view of a list of doubles. Values, units, quantity, offset
 * handling and format strings pass straight through to the control. StringValue converts the
 * values to and from comma-separated text using the configured NumberProvider. Ranges translates
 * bounds between the control's current units and the quantity's base units. constructControls
 * creates a FloatCtrl only when the base left m_control null and suspends its layout; DoLayout
 * then enables AutoSize and resumes it. Once events are attached, value edits notify the view
 * spec, and unit changes either notify it or convert the stored values, depending on
 * ConvertOnUnitsChange.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.UserControls;
using Welvoro.Comm.Gui.Utils;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui.ViewSpecs;
using System.Globalization;

namespace Welvoro.Comm.Gui.WinProxy
{
    public class FloatWinProxy : WinFormsProxy,
        IUnitsView, IValue<List<double>>, IValueRanges<double>
    {
        public string Quantity
        {
            get
            {
                return ((FloatCtrl)m_control).Quantity;
            }
            set
            {
                ((FloatCtrl)m_control).Quantity = value;
            }
        }
        public string Units
        {
            get
            {
                return ((FloatCtrl)m_control).Units;
            }
            set
            {
                ((FloatCtrl)m_control).Units = value;
            }
        }
        /// <summary>
        /// Exposed as a single comma-joined string over the control's list. When the control is not
        /// a FloatCtrl, the getter returns "" and the setter does nothing.
        /// </summary>
        public virtual string AcceptableUnits
        {
            get
            {
                if (m_control is FloatCtrl)
                {
                    return StringUtilities.JoinByComma(((FloatCtrl)m_control).AcceptableUnits);
                }
                return "";
            }
            set
            {
                if (m_control is FloatCtrl)
                {
                    ((FloatCtrl)m_control).AcceptableUnits = StringUtilities.SplitByComma(value);
                }
            }
        }
        public virtual bool CalculateWithoutOffset
        {
            get
            {
                return ((FloatCtrl)m_control).CalculateWithoutOffset;
            }
            set
            {
                ((FloatCtrl)m_control).CalculateWithoutOffset = value;
            }
        }

        public virtual List<double> Value
        {
            get
            {
                return ((FloatCtrl)m_control).Values;
            }
            set
            {
                ((FloatCtrl)m_control).Values = value;
            }
        }
        /// <summary>
        /// Untyped access to Value. The setter's cast throws InvalidCastException for anything
        /// other than a List&lt;double&gt; or null.
        /// </summary>
        public virtual object RawValue
        {
            get
            {
                return Value;
            }
            set
            {
                Value = (List<double>)value;
            }
        }
        public virtual string StringValue
        {
            get
            {
                // Each value is formatted with the "E" specifier: scientific notation with six
                // decimals by default, using the provider's separators. For example, 1500 becomes
                // "1.500000E+003" when the decimal separator is '.'. The entries are then joined
                // with ",".
                NumberFormatInfo nfi = Config.Instance.NumberProvider;
                List<string> vals = new List<string>();
                foreach (double v in Value)
                {
                    vals.Add( String.Format(nfi, "{0:E}", v ) );
                }
                return String.Join( ",", vals.ToArray() );
            }
            set
            {
                List<double> vals = new List<double>();
                NumberFormatInfo nfi = Config.Instance.NumberProvider;
                // Only FormatException is caught, so entries that do not parse are dropped
                // silently: with '.' as the decimal separator, "1.5,abc,2" yields [1.5, 2]. The
                // resulting list replaces the control's values.
                foreach (string s in StringUtilities.SplitByComma(value))
                {
                    double d = 0.0;
                    try
                    {
                        d = Double.Parse(s, nfi);
                        vals.Add(d);
                    }
                    catch (System.FormatException)
                    {
                    }
                }
                Value = vals;
            }
        }

        public FloatWinProxy()
        {
            m_forceAutoSizeOff = false;
        }

        /// <summary>
        /// This field is set only when this class creates the control itself. AttachEvents,
        /// DetachEvents and DoLayout act only through it, so they skip their control work when the
        /// base supplied m_control.
        /// </summary>
        protected FloatCtrl m_floatCtrl;
        protected override void constructControls()
        {
            base.constructControls();
            if (m_control == null)
            {
                m_floatCtrl = new FloatCtrl();
                m_suspendId = ControlUtilities.MonitoredSuspendLayout(m_floatCtrl);
                m_control = m_floatCtrl;
            }
        }

        protected override void initializeControls()
        {
            // ShowUnits is copied only when the spec is a FloatViewSpec and the control is a
            // FloatCtrl; otherwise nothing is configured here.
            FloatViewSpec vs = ViewSpec as FloatViewSpec;
            if (vs != null)
            {
                FloatCtrl ctrl = m_control as FloatCtrl;
                if (ctrl != null)
                {
                    ctrl.ShowUnits = vs.ShowUnits;
                }
            }
        }
        bool m_isFloatAttached;
        [Category("DEBUG")]
        [Description("Debugging information.")]
        public bool IsFloatAttached
        {
            get
            {
                return m_isFloatAttached;
            }
        }
        public override void AttachEvents(ControlProxyMethods attacher)
        {
            base.AttachEvents(attacher);
            // Guarded by m_isFloatAttached so the four handlers are added at most once, and only
            // when this class owns m_floatCtrl.
            if (this.CanAttach() && !m_isFloatAttached && m_floatCtrl != null)
            {
                m_isFloatAttached = true;
                m_isActive = true;
                m_floatCtrl.OnValueChanged += floatCtrl_OnValueChanged;
                m_floatCtrl.OnUnitsChanged += floatCtrl_OnUnitsChanged;
                m_floatCtrl.OnSliderOpened += floatCtrl_OnSliderOpened;
                m_floatCtrl.OnSliderClosed += floatCtrl_OnSliderClosed;
            }
        }

        private void floatCtrl_OnSliderClosed()
        {
        }

        private void floatCtrl_OnSliderOpened()
        {
        }

        private void floatCtrl_OnUnitsChanged()
        {
            // When the control does not convert on a unit change, the proxy does it itself. Each
            // value is converted from the units recorded in the view spec to the control's new
            // units, the spec adopts the new units, and the converted list is written back and
            // applied to the spec's current context. If the units already match, nothing happens,
            // including no value-changed notification.
            if (!((FloatCtrl)m_control).ConvertOnUnitsChange)
            {
                // vals is the list returned by the control. Its entries are overwritten in place
                // before being assigned back through Value.
                List<double> vals = Value;
                if (Units != ((IUnitsView)ViewSpec).Units)
                {
                    for (int i = 0; i < vals.Count; i++)
                    {
                        vals[i] = UnitsManager.Instance.ConvertDouble(vals[i], Quantity, ((IUnitsView)ViewSpec).Units, Units);
                    }
                    ((IUnitsView)ViewSpec).Units = Units;
                    // The converted values must be stored before ApplyValues runs, and the spec's
                    // units must be updated first, so that a later unit change converts from the
                    // correct starting units.
                    Value = vals;
                    ViewSpec.ApplyValues(ViewSpec.CurrentContext, false);
                }
            }
            else
            {
                ((IValueSpec)this.ViewSpec).FireValueChanged(true);
            }
        }

        private void floatCtrl_OnValueChanged()
        {

            ((IValueSpec)this.ViewSpec).FireValueChanged(true);
        }

        public override void DetachEvents(ControlProxyMethods detacher)
        {
            base.DetachEvents(detacher);
            // Mirrors AttachEvents: the handlers are removed only if they were added and the
            // control is owned.
            if (this.CanDetach() && m_isFloatAttached && m_floatCtrl != null)
            {
                m_isFloatAttached = false;
                m_isActive = false;
                m_floatCtrl.OnValueChanged -= floatCtrl_OnValueChanged;
                m_floatCtrl.OnUnitsChanged -= floatCtrl_OnUnitsChanged;
                m_floatCtrl.OnSliderOpened -= floatCtrl_OnSliderOpened;
                m_floatCtrl.OnSliderClosed -= floatCtrl_OnSliderClosed;
            }
        }
        public override void DoLayout()
        {
            base.DoLayout();
            if (m_floatCtrl != null)
            {
                // AutoSize is switched on just before layout resumes, so the control's size is
                // computed once, when layout resumes.
                m_floatCtrl.AutoSize = true;
                ControlUtilities.MonitoredResumeLayout(
                    m_floatCtrl, m_suspendId);
            }
        }

        public override bool CanHaveLabel { get { return true; } }
        public override bool HasDocking { get { return true; } }
        public override bool HasVisible { get { return true; } }
        public override bool HasEnabled { get { return true; } }
        public override bool HasExpanded { get { return false; } }
        public override bool HasChecked { get { return false; } }
        public override bool HasSelected { get { return false; } }
        public override bool HasTextFont { get { return true; } }
        public override bool HasTextColor { get { return true; } }
        public override bool HasMouseEvents { get { return false; } }
        public override bool HasMouseMoveEvents { get { return false; } }
        public override bool HasKeyStrokeEvents { get { return false; } }

        /// <summary>
        /// Callers see bounds in the quantity's base units while the control keeps them in its
        /// display units. The getter converts each bound from Units to the base units, and the
        /// setter converts from the base units to Units. No conversion happens when Units is empty
        /// or already equal to the base units.
        /// </summary>
        [Browsable(false)]
        public virtual List<CBPair<double, double>> Ranges
        {
            get
            {
                List<CBPair<double, double>> ranges = ((FloatCtrl)m_control).Ranges;
                if (!string.IsNullOrEmpty(this.Units))
                {
                    string baseUnits = UnitsManager.Instance.GetQuantityBaseUnits(Quantity);
                    if (this.Units != baseUnits)
                    {
                        List<CBPair<double, double>> converted_ranges = new List<CBPair<double, double>>();
                        foreach (CBPair<double, double> range in ranges)
                        {
                            converted_ranges.Add(new CBPair<double, double>(
                                UnitsManager.Instance.ConvertDouble(range.First, Quantity, Units, baseUnits),
                                UnitsManager.Instance.ConvertDouble(range.Second, Quantity, Units, baseUnits)));
                        }
                        return converted_ranges;
                    }
                }
                return ranges;
            }
            set
            {
                List<CBPair<double, double>> ranges = value;
                if (!string.IsNullOrEmpty(this.Units))
                {
                    string baseUnits = UnitsManager.Instance.GetQuantityBaseUnits(Quantity);
                    if (this.Units != baseUnits)
                    {
                        List<CBPair<double, double>> converted_ranges = new List<CBPair<double, double>>();
                        foreach (CBPair<double, double> range in ranges)
                        {
                            converted_ranges.Add(new CBPair<double, double>(
                                UnitsManager.Instance.ConvertDouble(range.First, Quantity, baseUnits, Units),
                                UnitsManager.Instance.ConvertDouble(range.Second, Quantity, baseUnits, Units)));
                        }
                        ranges = converted_ranges;
                    }
                }
                ((FloatCtrl)m_control).Ranges = ranges;
            }
        }
        /// <summary>
        /// Boxes each bound as an object. The setter unboxes with (double), so each bound must be a
        /// boxed double; a boxed int, for instance, throws InvalidCastException. The result goes
        /// through Ranges, so unit conversion still applies.
        /// </summary>
        public List<CBPair<object, object>> RawRanges
        {
            get
            {
                List<CBPair<object, object>> pairs = new List<CBPair<object, object>>();
                foreach (CBPair<double, double> pair in this.Ranges)
                {
                    pairs.Add(new CBPair<object, object>(pair.First, pair.Second));
                }
                return pairs;
            }
            set
            {
                List<CBPair<double, double>> pairs = new List<CBPair<double, double>>();
                foreach (CBPair<object, object> pair in value)
                {
                    pairs.Add(new CBPair<double, double>((double)pair.First, (double)pair.Second));
                }
                Ranges = pairs;
            }
        }

        public string FormatString
        {
            get
            {
                return ((FloatCtrl) m_control).FormatString;
            }
            set
            {
                ((FloatCtrl) m_control).FormatString = value;
            }
        }

        public string FormatStringSpecial
        {
            get
            {
                return ((FloatCtrl) m_control).FormatStringSpecial;
            }
            set
            {
                ((FloatCtrl) m_control).FormatStringSpecial = value;
            }
        }

        /// <summary>
        /// Always returns a new empty list and ignores assignments.
        /// </summary>
        [Browsable(false)]
        public List<CBPair<string, string>> StringRanges
        {
            get 
            { 
                return new List<CBPair<string, string>>(); 
            }
            set 
            {
            }
        }
    }
}

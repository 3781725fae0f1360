/*
 * Binds a units-aware choice control to the spec's first data item, which may be a single double
 * value or a triplet, each carrying a quantity, preferred units and a preferred value.
 * RefreshValues copies the item into the spec and the control. Along the way it may convert values
 * into the application's default units and build a format string from number-format preferences.
 * ApplyValues writes the control's units and values back into the item, and FireValueChanged
 * reports the control's string value and units.
 */
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Utils;
using System;
using System.Collections.Generic;
using System.ComponentModel;


namespace Welvoro.Comm.Gui.ViewSpecs
{
    public class UnitsViewSpec : ChoiceViewSpec, IUnitsView
    {
        protected string m_quantity;
        protected string m_units;
        /// <summary>
        /// Stored as a list but exposed through AcceptableUnits as one comma-joined string; setting
        /// that string replaces the whole list.
        /// </summary>
        protected List<string> m_acceptableUnits;
        protected string m_formatString;
        protected string m_formatStringSpecial;
        protected bool m_calculateWithoutOffset;

        /// <summary>
        /// Set to true the first time RefreshValues finds the 'Force Default Units' preference for
        /// a double item, and never cleared here. For double items, forcing is therefore tried on
        /// that first refresh only.
        /// </summary>
        protected bool m_dontUpdateUnits;

        [StateProperty(FieldTypes.Text)]
        [Category("FloatViewSpec")]
        [Description("The set quantity for the float value.")]
        public string Quantity
        { get { return m_quantity; } set { m_quantity = value; } }

        [StateProperty(FieldTypes.Text)]
        [Category("FloatViewSpec")]
        [Description("The chosen units for the quantity value.")]
        public string Units
        { get { return m_units; } set { m_units = value; } }

        [StateProperty(FieldTypes.Text)]
        [Category("FloatViewSpec")]
        [Description("The allowable units for the quantity value.")]
        public string AcceptableUnits
        {
            get { return StringUtilities.JoinByComma(m_acceptableUnits); }
            set { m_acceptableUnits = StringUtilities.SplitByComma(value); }
        }

        [StateProperty(FieldTypes.Text)]
        [Category("FloatViewSpec")]
        [Description("The allowable units for the quantity value.")]
        public string FormatStringSpecial
        {
            get { return m_formatStringSpecial; }
            set { m_formatStringSpecial = value; }
        }

        public bool CalculateWithoutOffset { get { return m_calculateWithoutOffset; } set { m_calculateWithoutOffset = value; } }

        public string FormatString { get { return m_formatString; } set { m_formatString = value; } }

        public UnitsViewSpec()
        {
            m_type = ControlTypes.Units;
            m_acceptableUnits = new List<string>();
            // Standard .NET formats giving 4 and 8 significant digits; RefreshValues may replace
            // FormatString from preferences.
            m_formatString = "g4";
            m_formatStringSpecial = "g8";
        }

        public override void InitializeControl(ICommContext context, bool recurse)
        {
            // Set units type
            if (m_control is IUnitsView && !string.IsNullOrEmpty(Quantity))
            {
                // Quantity and then Units are set while updates are suppressed, and AllowUpdates
                // follows. Without a Quantity, or when the control is not an IUnitsView, nothing
                // is set here and only the base initialisation runs.
                m_control.SuppressUpdates();
                ((IUnitsView)m_control).Quantity = Quantity;
                ((IUnitsView)m_control).Units = context.CurrentMainApplication.GetPreferredUnitsForQuantity(Quantity, context);
                m_control.AllowUpdates();
            }

            base.InitializeControl(context, recurse);
        }

        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            base.HandleCommandEvent(sender, args);
        }

        public override void ApplyValues(ICommContext context, bool recurse)
        {
            // Only a proxy holding a list of doubles is written back, and it is also cast to
            // IUnitsView, so it must implement both interfaces. Items of other types are left
            // untouched.
            if (ControlProxy is IValue<List<double>>)
            {
                context.CurrentNode = this;
                var datas = GetData(context);

                if (datas.Count > 0 && datas[0] is DoubleComm)
                {
                    DoubleComm d = (DoubleComm)datas[0];
                    d.PreferredUnits = ((IUnitsView)ControlProxy).Units;
                    // A double item takes only the first entry of the control's list; a triplet
                    // item receives the whole list.
                    d.PreferredValue = ((IValue<List<double>>)ControlProxy).Value[0];
                }
                else if (datas.Count > 0 && datas[0] is TripletComm)
                {
                    TripletComm t = (TripletComm)datas[0];
                    t.PreferredUnits = ((IUnitsView)ControlProxy).Units;
                    t.PreferredValue = ((IValue<List<double>>)ControlProxy).Value;
                }
            }
        }

        public override void RefreshValues(ICommContext context, bool recurse)
        {
            // CurrentNode is set before the null-proxy check, so the context is changed even when
            // nothing is refreshed.
            context.CurrentNode = this;

            // Copy data to spec
            if (ControlProxy == null)
            {
                return;
            }

            var datas = GetData(context);

            if (datas.Count > 0 && datas[0] is DoubleComm)
            {                
                DoubleComm item = (DoubleComm)datas[0];
                Quantity = item.Quantity;
                CalculateWithoutOffset = item.CalculateWithoutOffset;

                IPreferencesComm prefs = (IPreferencesComm)context.CurrentMainApplication["Preferences"];
                var values = new List<double>();
                // A one-entry list, so the same conversion loop and RawValue assignment serve the
                // single double.
                values.Add(item.PreferredValue);
                if (String.IsNullOrEmpty(Quantity))
                {
                    // With no quantity, units are cleared and no conversion is attempted.
                    Units = "";
                }
                else
                {
                    Units = item.PreferredUnits;
                    var u = Units;
                    // Forcing needs the preference to exist, its value to be true, and no earlier
                    // forcing by this spec. Example: item units 'in', preferred units for the
                    // quantity 'mm', force on: Units becomes 'mm', and the value goes to
                    // ConvertDouble with the quantity, 'in' and 'mm'. When both units match, the
                    // value is left as it is.
                    if (prefs != null && prefs.HasPreference(
                    "General/Units", "Force Default Units", context) &&
                    !m_dontUpdateUnits)
                    {
                        m_dontUpdateUnits = true;
                        if (prefs.GetPreferenceAsBool(
                            "General/Units", "Force Default Units", context))
                        {
                            Units = context.CurrentMainApplication.GetPreferredUnitsForQuantity(
                                Quantity, context);
                            if (Units != u)
                            {
                                for (var i = 0; i < values.Count; i++)
                                {
                                    values[i] = UnitsManager.Instance.ConvertDouble(
                                        values[i], Quantity,
                                        u, Units);
                                }
                            }
                        }
                    }
                }

                var format = item.FormatString;
                if (prefs != null &&
                    prefs.HasPreference("General/Number Format",
                    "Significant Digits", context))
                {
                    var upper = prefs.GetPreferenceAsBool("General/Number Format",
                        "Use Uppercase Letters", context);

                    var sigDigits = prefs.GetPreferenceAsInt("General/Number Format",
                        "Significant Digits", context);
                    // Example: uppercase on with 6 significant digits gives 'G6'; uppercase off
                    // with 4 gives 'g4'.
                    format = string.Format("{0}{1}", (upper ? "G" : "g"), sigDigits);
                }

                // An empty result keeps the previous FormatString, which starts as 'g4'.
                if (!string.IsNullOrEmpty(format))
                {
                    FormatString = format;
                }

                ((IUnitsView)ControlProxy).Quantity = Quantity;
                ((IUnitsView)ControlProxy).CalculateWithoutOffset = CalculateWithoutOffset;
                ((IUnitsView)ControlProxy).Units = Units;
                ((IUnitsView)ControlProxy).AcceptableUnits = AcceptableUnits;
                ((IUnitsView)ControlProxy).FormatString = FormatString;
                ((IValue<List<double>>)ControlProxy).RawValue = values;

                // The control gets one range pair built from the item's minimum and maximum, and
                // the proxy must implement IValueRanges<double> for the cast.
                var ranges = new List<CBPair<double, double>>();
                ranges.Add(new CBPair<double, double>(item.RangeMin, item.RangeMax));
                ((IValueRanges<double>)ControlProxy).Ranges = ranges;
            }
            else if(datas.Count > 0 && datas[0] is TripletComm)
            {

                TripletComm item = (TripletComm)datas[0];
                // This branch does not consult m_dontUpdateUnits, so forcing is checked on every
                // refresh. It also does not read CalculateWithoutOffset from the item, so the
                // control receives the spec's current value.
                Quantity = item.Quantity;

                Units = item.PreferredUnits;
                var u = Units;

                // The values in the item's units; the list is a copy, so converting it leaves the
                // item's own values unchanged.
                var values = item.PreferredValue;

                IPreferencesComm prefs = (IPreferencesComm)context.CurrentMainApplication["Preferences"];
                if (prefs != null && prefs.HasPreference("General/Units",
                    "Force Default Units", context) &&
                    prefs.GetPreferenceAsBool("General/Units", "Force Default Units",
                        context))
                {
                    Units = context.CurrentMainApplication.GetPreferredUnitsForQuantity(Quantity, context);
                    if (Units != u)
                    {
                        for (var i = 0; i < values.Count; i++)
                        {
                            values[i] = UnitsManager.Instance.ConvertDouble(values[i],
                                Quantity, u, Units);
                        }
                    }
                }

                ((IUnitsView)ControlProxy).Quantity = Quantity;
                ((IUnitsView)ControlProxy).Units = Units;
                ((IUnitsView)ControlProxy).AcceptableUnits = AcceptableUnits;
                ((IUnitsView)ControlProxy).CalculateWithoutOffset = CalculateWithoutOffset;
                ((IValue<List<double>>)ControlProxy).RawValue = values;
                ((IValueRanges<double>)ControlProxy).Ranges = item.Ranges;

            }
        }

        public override void FireValueChanged(bool fireEvent)
        {
            // args stays empty when the proxy does not hold a list of doubles, but the event is
            // still built and fired.
            var args = new Dictionary<string, object>();
            if (ControlProxy is IValue<List<double>>)
            {
                var v = (IValue<List<double>>)ControlProxy;
                args["ValueChanged"] = v.StringValue;
                args["Units"] = ((IUnitsView)ControlProxy).Units;
            }

            // Example: GUID 'a1' with BuddyId 'b2' gives the target 'a1,b2'; with no BuddyId the
            // target is just 'a1'.
            string target = GUID;                
            if(!string.IsNullOrEmpty(BuddyId))
            {
                target = target + "," + BuddyId;
            }
            var ev = new CommandEventArgs("ValueChanged", target, CurrentContext, args);
            FireEvent(ev, fireEvent);
        }
    }
}

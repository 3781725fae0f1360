/*
 * Binds a floating-point editor control to a DoubleComm or TripletComm data item, along with that
 * item's quantity, units and number format. RefreshValues reads the first item from GetData and
 * settles the units, once forcing the application's preferred units and converting the values to
 * match. It also picks a format string from the Preferences container, then pushes everything to
 * the control proxy while the proxy's updates are suppressed. ApplyValues runs the other way,
 * writing the proxy's units and value back to the same item. FireValueChanged raises a
 * ValueChanged command carrying the proxy's text and units to this spec and any buddy.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

using Welvoro.Comm.Base;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Specs;

using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Singletons;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    /// <summary>
    /// The List&lt;double&gt; value type lets one editor serve both a single number (DoubleComm,
    /// element 0 only) and several numbers (TripletComm, the whole list).
    /// </summary>
    public class FloatViewSpec : AtomViewSpec<List<double>>, IUnitsView
    {
        protected string m_quantity;
        protected string m_units;
        /// <summary>
        /// Kept as a list, but read and written through AcceptableUnits as one comma-joined string.
        /// </summary>
        protected List<string> m_acceptableUnits;
        protected string m_formatString;
        protected string m_formatStringSpecial;
        /// <summary>
        /// Set to true the first time RefreshValues consults the Force Default Units preference.
        /// Nothing in this class clears it, so the forced conversion runs at most once per spec.
        /// </summary>
        protected bool m_dontUpdateUnits;
        /// <summary>
        /// Copied from the DoubleComm during refresh; the TripletComm branch passes the proxy
        /// whatever value is already held here.
        /// </summary>
        protected bool m_calculateWithoutOffset;

        /// <summary>
        /// The set quantity for the float value.
        /// </summary>
		[StateProperty(FieldTypes.Text)]
        [Category("FloatViewSpec"), Description("The set quantity for the float value.")]
        public string Quantity
        {
            get { return m_quantity; }
            set { m_quantity = value; }
        }

        /// <summary>
        /// The chosen units for the quantity value.
        /// </summary>
		[StateProperty(FieldTypes.Text)]
        [Category("FloatViewSpec"), Description("The chosen units for the quantity value.")]
        public string Units
        {
            get { return m_units; }
            set { m_units = value; }
        }

        /// <summary>
        /// If true, then calculate offsets from 0.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        [Category("FloatViewSpec"), Description("If true, then calculate offsets from 0.")]
        public bool CalculateWithoutOffset
        {
            get { return m_calculateWithoutOffset; }
            set { m_calculateWithoutOffset = value; }
        }

        /// <summary>
        /// Format string sent to the control proxy.
        /// </summary>
		[StateProperty(FieldTypes.Text)]
        [Category("FloatViewSpec"), Description("The allowable units for the quantity value.")]
        public string FormatString
        {
            get { return m_formatString; }
            set { m_formatString = value; }
        }

        /// <summary>
        /// Special format string sent to the control proxy.
        /// </summary>
		[StateProperty(FieldTypes.Text)]
        [Category("FloatViewSpec"), Description("The allowable units for the quantity value.")]
        public string FormatStringSpecial
        {
            get { return m_formatStringSpecial; }
            set { m_formatStringSpecial = value; }
        }

        /// <summary>
        /// The allowable units for the quantity value.
        /// </summary>
		[StateProperty(FieldTypes.Text)]
        [Category("FloatViewSpec"), Description("The allowable units for the quantity value.")]
        public string AcceptableUnits
        {
            get { return StringUtilities.JoinByComma(m_acceptableUnits); }
            set { m_acceptableUnits = StringUtilities.SplitByComma(value); }
        }

        /// <summary>
        /// The flag to show units or not.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        [Category("FloatViewSpec"), Description("If false, the value is shown in Units with no units picker beside it.")]
        public bool ShowUnits
        {
            get { return m_showUnits; }
            set { m_showUnits = value; }
        }
		/// <summary>
		/// Defaults to true, so the picker shows unless state turns it off.
		/// </summary>
		protected bool m_showUnits = true;

        /// <summary>
        /// Defaults are the FloatEditor control type, an empty units list, and .NET general formats
        /// keeping 4 and 8 significant digits, so 3.14159265 shows as 3.142 with g4.
        /// </summary>
        public FloatViewSpec()
        {
            m_type = ControlTypes.FloatEditor;
            m_acceptableUnits = new List<string>();
            m_formatString = "g4";
            m_formatStringSpecial = "g8";
            Height = 30;
        }

        public override void InitializeControl(ICommContext context, bool recurse)
        {
            base.InitializeControl(context, recurse);
        }

        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
	  	{
            base.HandleCommandEvent(sender, args);
        }

        /// <summary>
        /// Writes back only when the proxy holds at least one number. A DoubleComm takes just
        /// Value[0], a TripletComm takes the whole list, and any other item type is left untouched.
        /// The proxy must also implement IUnitsView, since it is cast without a check.
        /// </summary>
        public override void ApplyValues(ICommContext context, bool recurse)
        {
            if (this.ControlProxy is IValue<List<double>> &&
				  ((IValue<List<double>>)ControlProxy).Value.Count > 0)
            {
                context.CurrentNode = this;
                List<ICommBase> list = GetData(context);
                if (list.Count > 0 && list[0] is DoubleComm)
                {
                    DoubleComm comm = (DoubleComm)list[0];

                    comm.PreferredUnits = ((IUnitsView)ControlProxy).Units;
                    comm.PreferredValue = ((IValue<List<double>>)ControlProxy).Value[0];
                }
                else if (list.Count > 0 && list[0] is TripletComm)
                {
                    TripletComm comm = (TripletComm)list[0];

                    comm.PreferredUnits = ((IUnitsView)ControlProxy).Units;
                    comm.PreferredValue = ((IValue<List<double>>)ControlProxy).Value;
                }
            }
        }

        /// <summary>
        /// Asks the main application for every unit known for Quantity and joins them with commas.
        /// The AcceptableUnits setter then splits that text back into m_acceptableUnits.
        /// </summary>
        protected void updateAcceptableUnits(ICommContext context)
        {
            AcceptableUnits = StringUtilities.JoinByComma(context.CurrentMainApplication.
                GetAllAvailableUnitsForQuanitity(Quantity, context));
        }

        /// <summary>
        /// Pushes quantity, acceptable units and the application's preferred units only when
        /// Quantity is set and differs from the control's own. A reset with an unchanged quantity
        /// therefore keeps the units the control already shows.
        /// </summary>
        protected void updateUnits(ICommContext context)
        {
            if (m_control is IUnitsView && !string.IsNullOrEmpty(Quantity) && 
                ((IUnitsView)m_control).Quantity != Quantity)
            {
                ((IUnitsView)m_control).Quantity = Quantity;
                ((IUnitsView)m_control).AcceptableUnits = AcceptableUnits;
                ((IUnitsView)m_control).Units = context.CurrentMainApplication.GetPreferredUnitsForQuantity(Quantity, context);
            }
        }

        /// <summary>
        /// After the base reset, re-syncs the control's units through updateUnits.
        /// </summary>
        protected override void reset(ICommContext context)
        {
            base.reset(context);
            updateUnits(context);
        }

        /// <summary>
        /// Returns at once without a proxy. Otherwise only the first GetData item is used; if it is
        /// neither a DoubleComm nor a TripletComm nothing is pushed, but the suppress/allow pair
        /// still runs.
        /// </summary>
        public override void RefreshValues(ICommContext context, bool recurse)
        {
            context.CurrentNode = this;
            if (ControlProxy == null) { return; }
            // Suppression spans every property and value assignment below and is lifted by
            // AllowUpdates after either branch.
            ControlProxy.SuppressUpdates();

            List<ICommBase> list = GetData(context);
            if (list.Count > 0 && list[0] is DoubleComm)
            {
                DoubleComm doubleComm = (DoubleComm)list[0];

                Quantity = doubleComm.Quantity;
                updateAcceptableUnits(context);
                CalculateWithoutOffset = doubleComm.CalculateWithoutOffset;

                // May be null; when it is, both the forced-units step and the format-preference
                // step are skipped.
                IPreferencesComm prefContainer = (IPreferencesComm)context.CurrentMainApplication["Preferences"];

                // A one-element list lets the single value go through the same List<double> proxy
                // interface as triplets.
                List<double> preferredValue = new List<double>();
                preferredValue.Add(doubleComm.PreferredValue);

                // A value with no quantity gets empty units and is never converted.
                if (string.IsNullOrEmpty(Quantity))
                {
                    Units = "";
                }
                else
                {
                    // initialUnits keeps the stored units, so that if forcing changes Units the
                    // value can be converted from the old units to the new.
                    string initialUnits = Units = doubleComm.PreferredUnits;
                    if (prefContainer != null && prefContainer.HasPreference(
                         "General/Units", "Force Default Units", context) && !m_dontUpdateUnits)
                    {
						m_dontUpdateUnits = true;

                        bool force = prefContainer.GetPreferenceAsBool(
                            "General/Units", "Force Default Units", context);
                        // Example: the item holds 2.0 in its stored units, the preference is on,
                        // and the application prefers different units, so UnitsManager converts
                        // 2.0 into them. If the two units match, 2.0 passes through unchanged.
                        if (force)
                        {
                            Units = context.CurrentMainApplication.
                                GetPreferredUnitsForQuantity(Quantity, context);
                            if (Units != initialUnits)
                            {
                                for (int i = 0; i < preferredValue.Count; i++)
                                {
                                    preferredValue[i] = UnitsManager.Instance.ConvertDouble(
                                        preferredValue[i], Quantity, initialUnits, Units);
                                }
                            }
                        }
                    }
                }

                // The item's own format string wins; the Significant Digits preference fills in
                // only when it is empty. With uppercase on and 6 digits, that gives "G6".
                string formatString = doubleComm.FormatString;
                if (prefContainer != null && prefContainer.HasPreference(
                    "General/Number Format", "Significant Digits", context) && string.IsNullOrEmpty(formatString))
                {
                    bool upper = prefContainer.GetPreferenceAsBool("General/Number Format", "Use Uppercase Letters", context);
                    int digits = prefContainer.GetPreferenceAsInt("General/Number Format", "Significant Digits", context);
                    formatString = string.Format("{0}{1}", upper ? "G" : "g", digits);
                }

                // An empty result leaves FormatString at its previous value, initially "g4".
                if (!string.IsNullOrEmpty(formatString))
                {
                    FormatString = formatString;
                }

				((IUnitsView)ControlProxy).Quantity = Quantity;
                ((IUnitsView)ControlProxy).CalculateWithoutOffset = CalculateWithoutOffset;
				((IUnitsView)ControlProxy).Units = Units;
				((IUnitsView)ControlProxy).AcceptableUnits = AcceptableUnits;
				((IUnitsView)ControlProxy).FormatString = FormatString;
				((IUnitsView)ControlProxy).FormatStringSpecial = FormatStringSpecial;

                ((IValue<List<double>>)ControlProxy).RawValue = preferredValue;

                // The single value gets one range, built from the item's RangeMin and RangeMax.
                List<CBPair<double, double>> pairs = new List<CBPair<double, double>>();
                pairs.Add(new CBPair<double, double>(doubleComm.RangeMin, doubleComm.RangeMax));
                ((IValueRanges<double>)ControlProxy).Ranges = pairs;
            }
            else if (list.Count > 0 && list[0] is TripletComm)
            {
                TripletComm triplet = (TripletComm)list[0];

                Quantity = triplet.Quantity;
                updateAcceptableUnits(context);

                string initialUnits = Units = triplet.PreferredUnits;
                // The values in the stored units, as the DoubleComm branch reads them; the list is
                // a copy, so forced unit conversion leaves the triplet's own values unchanged.
                List<double> preferredValue = triplet.PreferredValue;

                IPreferencesComm prefContainer = (IPreferencesComm)context.CurrentMainApplication["Preferences"];
                // Same one-time forced-units step as the DoubleComm branch, but it converts every
                // element and has no empty-Quantity guard.
                if (prefContainer != null && prefContainer.HasPreference(
                     "General/Units", "Force Default Units", context) && !m_dontUpdateUnits)
                {
                    m_dontUpdateUnits = true;
                   
                    bool force = prefContainer.GetPreferenceAsBool(
                        "General/Units", "Force Default Units", context);
                    if (force)
                    {
                        Units = context.CurrentMainApplication.
                            GetPreferredUnitsForQuantity(Quantity, context);
                        if (Units != initialUnits)
                        {
                            for (int i = 0; i < preferredValue.Count; i++)
                            {
                                preferredValue[i] = UnitsManager.Instance.ConvertDouble(
                                    preferredValue[i], Quantity, initialUnits, Units);
                            }
                        }
                    }
                }

                // Starts from the first atom's format string. Unlike the DoubleComm branch, the
                // Significant Digits preference replaces it whenever the preference exists, even
                // if the atom's string is non-empty.
                string formatString = triplet.Atoms[0].FormatString;
                if (prefContainer != null && prefContainer.HasPreference(
                    "General/Number Format", "Significant Digits", context))
                {
                    bool upper = prefContainer.GetPreferenceAsBool("General/Number Format", "Use Uppercase Letters", context);
                    int digits = prefContainer.GetPreferenceAsInt("General/Number Format", "Significant Digits", context);
                    formatString = string.Format("{0}{1}", upper ? "G" : "g", digits);
                }

                if (!string.IsNullOrEmpty(formatString))
                {
                    FormatString = formatString;
                }

                ((IUnitsView)ControlProxy).Quantity = Quantity;
                ((IUnitsView)ControlProxy).Units = Units;
                ((IUnitsView)ControlProxy).AcceptableUnits = AcceptableUnits;
                ((IUnitsView)ControlProxy).CalculateWithoutOffset = CalculateWithoutOffset;
                ((IUnitsView)ControlProxy).FormatString = FormatString;
                ((IUnitsView)ControlProxy).FormatStringSpecial = FormatStringSpecial;

                ((IValue<List<double>>)ControlProxy).RawValue = preferredValue;

                ((IValueRanges<double>)ControlProxy).Ranges = triplet.Ranges;
            }
            // Re-enables proxy updates after either branch, or straight away when the data matched
            // neither type.
            ControlProxy.AllowUpdates();
        }

        /// <summary>
        /// Returns true if the control has ranges set that don't reach the double limits.
        /// </summary>
        protected virtual bool getHasClosedRange(ICommContext context)
        {
            // Returns true for the first range whose minimum is below its maximum and whose ends
            // are not double.MinValue or double.MaxValue. For example, (0, 10) counts, while (0,
            // double.MaxValue) and (5, 5) do not. A proxy without ranges gives false.
            if (ControlProxy is IValueRanges<double>)
            {
                foreach (CBPair<double, double> pair in ((IValueRanges<double>)ControlProxy).Ranges)
                {
                    if (pair.First < pair.Second && pair.First != pair.Second &&
                        pair.First != double.MinValue && pair.Second != double.MaxValue)
                    {
                        return true;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Builds the payload from the proxy: the text form of its value under ValueChanged and its
        /// units under Units. A proxy without IValue&lt;List&lt;double&gt;&gt; sends an empty
        /// dictionary.
        /// </summary>
        public override void FireValueChanged(bool fireEvent)
        {
            Dictionary<string, object> values = new Dictionary<string, object>();
            if (ControlProxy is IValue<List<double>>)
            {
                IValue<List<double>> impl = (IValue<List<double>>)ControlProxy;
                values["ValueChanged"] = impl.StringValue;
                values["Units"] = ((IUnitsView)ControlProxy).Units;
            }

            string target = this.GUID;
            // With a buddy, the target becomes a comma list: GUID "a1" and BuddyId "b2" give
            // "a1,b2".
            if (!string.IsNullOrEmpty(BuddyId))
            {
                target = target + "," + BuddyId;
            }

            CommandEventArgs args = new CommandEventArgs
                    ("ValueChanged", target, this.CurrentContext, values);
            FireEvent(args, fireEvent);
        }
    }
}

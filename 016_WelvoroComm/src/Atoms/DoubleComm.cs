using System;
using System.ComponentModel;
using System.Linq;

using Welvoro.Comm.Base;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Specs;

namespace Welvoro.Comm.Atoms
{
    /// <summary>
    /// A DOUBLE COMM object that has basic functionality to calculate units attached to a value.
    /// </summary>
    public class DoubleComm : AtomComm<double>, IUnitsComm<double>
    {
        /// <summary>
        /// The quantity of the object.
        /// </summary>
        [StateProperty( FieldTypes.String50 )]
        [Category("DoubleComm")]
        [Description("The quantity of the object.")]
        public string Quantity
        {
            // Null or empty means no units handling: the preferred value, display and unit
            // conversions fall back to the raw Value.
            get { return m_quantity; }
            set
            {
                m_quantity = value;
            }
        }
        /// <summary>
        /// The units for the object.
        /// </summary>
        [Category("DoubleComm")]
        [Description("The units of the object.")]
        [StateProperty( FieldTypes.String50 )]
        public string PreferredUnits
        {
            // The fallback is computed on every read, not stored. Setting units to empty later
            // brings back the base units.
            get
            {
                // With no explicit units, the quantity's base units are used. If both are empty,
                // the result is m_units as stored, null or empty.
                if ( string.IsNullOrEmpty( m_units ) )
                {
                    if ( !string.IsNullOrEmpty( Quantity ) )
                        return Singletons.UnitsManager.Instance.GetQuantityBaseUnits( Quantity );
                }
                return m_units;
            }
            set
            {
                m_units = value;
            }
        }
        /// <summary>
        /// If true, then calculate offsets of units from 0.
        /// </summary>
        [StateProperty( FieldTypes.Boolean)]
        [Category("DoubleComm")]
        [Description("If true, then calculate offsets of units from 0.")]
        public bool CalculateWithoutOffset
        {
            get { return m_calculateWithoutOffset; }
            set
            {
                m_calculateWithoutOffset = value;
            }
        }
        /// <summary>
        /// If true, then calculate offsets of units from 0.
        /// </summary>
        [StateProperty( FieldTypes.Boolean )]
        [Category("DoubleComm")]
        [Description("If true, then calculate offsets of units from 0.")]
        public bool CalculateAutomatically
        {
            get { return m_calculateAutomatically; }
            set
            {
                m_calculateAutomatically = value;
            }
        }
        /// <summary>
        /// If true, attempt to find equivalency units if contained units returned no matches.
        /// </summary>
        [StateProperty( FieldTypes.Boolean )]
        [Category("DoubleComm")]
        [Description("If true, attempt to find equivalency units if contained units returned no matches.")]
        public bool AutoCorrectUnits
        {
            get { return m_autoCorrectUnits; }
            set
            {
                m_autoCorrectUnits = value;
            }
        }
        /// <summary>
        /// The preferred value of the object.
        /// </summary>
        [Category("DoubleComm")]
        [Description("The preferred value of the object.")]
        public double PreferredValue
        {
            // Value is always held in the quantity's base units; this getter converts base units
            // to the preferred units for display.
            get
            {
                // If we are waiting to update, then just return our base value.
                if ( m_isWaitingToUpdate )
                    return Value;

                // We are not waiting to update, just see if we can return a preferred value.
                if ( !( string.IsNullOrEmpty( PreferredUnits ) || string.IsNullOrEmpty( Quantity ) ) )
                    return Singletons.UnitsManager.Instance.ConvertDouble( Value, Quantity,
                        Singletons.UnitsManager.Instance.GetQuantityBaseUnits( Quantity ), PreferredUnits );

                // With no quantity or units, no conversion is possible and the base value is the
                // preferred value.
                return Value;
            }
            // The inverse of the getter: a value given in preferred units is stored in base units.
            set
            {
                // If we are waiting to update, then just save our base value.
                if ( m_isWaitingToUpdate )
                {
                    // While on hold, the incoming number is stored as given, without conversion,
                    // so it is treated as base units.
                    Value = value;
                    return;
                }

                // We are not waiting to update, just see if we can save a preferred value for "display" value.
                if ( !( string.IsNullOrEmpty( PreferredUnits ) || string.IsNullOrEmpty( Quantity ) ) )
                    Value = Singletons.UnitsManager.Instance.ConvertDouble( value, Quantity, PreferredUnits,
                        Singletons.UnitsManager.Instance.GetQuantityBaseUnits( Quantity ) );
                else
                    Value = value;
            }
        }
        /// <summary>
        /// The preferred default value of the object.
        /// </summary>
        [Category("DoubleComm")]
        [Description("The preferred default value of the object.")]
        public double PreferredDefaultValue
        {
            // Same conversion as PreferredValue but applied to Default, with the extra false
            // argument and no on-hold check.
            get
            {
                // Attempt to return a preferred value.
                if( !( string.IsNullOrEmpty( PreferredUnits ) || string.IsNullOrEmpty( Quantity ) ) )
                    return Singletons.UnitsManager.Instance.ConvertDouble( Default, Quantity,
                        Singletons.UnitsManager.Instance.GetQuantityBaseUnits( Quantity ), PreferredUnits, false );

                return Default;
            }
            // Converts a preferred-units default back to base units before storing.
            set
            {
                // See if we can save a preferred value for "display" value.
                if ( !( string.IsNullOrEmpty( PreferredUnits ) || string.IsNullOrEmpty( Quantity ) ) )
                    Default = Singletons.UnitsManager.Instance.ConvertDouble( value, Quantity, PreferredUnits,
                        Singletons.UnitsManager.Instance.GetQuantityBaseUnits( Quantity ), false );
                else
                    Default = value;
            }
        }
        /// <summary>
        /// The format to use in display.
        /// </summary>
        [StateProperty(FieldTypes.Text)]
        [Category("DoubleComm")]
        [Description("The format to use in display.")]
        public virtual string FormatString
        {
            get
            {
                // An empty string means DisplayValue asks the application for its units display
                // text first.
                return m_formatString;
            }
            set
            {
                m_formatString = value;
            }
        }
        /// <summary>
        /// The display value as string.
        /// </summary>
        [Category("DoubleComm")]
        [Description("The display value as string.")]
        public override string DisplayValue
        {
            get
            {
                // See if we have format string first.
                string fmtString = FormatString;
                // The application's display string is used only when no format string is set and a
                // context and main application both exist.
                if ( string.IsNullOrEmpty( fmtString ) )
                {
                    // Ask the applicaiton for a display string if we have one set.
                    if ( CurrentContext != null &&
                        CurrentContext.CurrentMainApplication != null )
                        return CurrentContext.CurrentMainApplication.GetDisplayStringForUnits( 
                                 Value, Quantity, PreferredUnits, CurrentContext );
                }
                // Reached with an empty format when no application is available; double.ToString
                // treats an empty format like "G".
                string val = PreferredValue.ToString( fmtString,
                    Singletons.Config.Instance.NumberProvider );

                // Units are appended only when a quantity is set. For example 12.5 with units psi
                // shows as "12.5 psi".
                if ( !string.IsNullOrEmpty( Quantity ) )
                {
                    val += " " + PreferredUnits;
                }
                return val;
            }
        }
        /// <summary>
        /// The type of the object.
        /// </summary>
        [Category("DoubleComm")]
        [Description("The type of the object.")]
        public override FieldTypes FieldType
        {
            // The field type is fixed at Double regardless of quantity or units.
            get { return FieldTypes.Double; }
        }
        /// <summary>
        /// If true, prevent get methods from performing calculations based on updating values.
        /// This is used to let user set many values at once, then turn off the flag to make
        /// all conversions.
        /// </summary>
        public bool IsUpdateOnHold
        {
            get
            {
                // Marks a hold during which PreferredValue reads and writes skip unit conversion.
                return m_isWaitingToUpdate;
            }
            set
            {
                m_isWaitingToUpdate = value;

                // Ending a hold converts the held number, taken as preferred units, into base
                // units. Clearing the flag while not on hold converts Value again.
                if ( !m_isWaitingToUpdate )
                {
                    // The setter converts in place, so setting this flag to false twice in a row
                    // converts the value twice.
                    PreferredValue = Value;
                }
            }
        }
        /// <summary>
        /// Basic construction constructor.
        /// </summary>
        public DoubleComm()
        {
            // Every constructor sets the same spec type and flags; a change to one needs the same
            // change in the others.
            IsDatabaseField = true;
            m_spec.AtomType = AtomSpecTypes.DoubleType;

            m_isWaitingToUpdate = false;
            m_formatString = "";
        }
        /// <summary>
        /// Valid construction constructor.
        /// </summary>
        /// <param name="val">The double value to set to.</param>
        public DoubleComm( double val )
        {
            // Value is assigned before quantity or units exist, so it is stored as given in base
            // units.
            Value = val;
            IsDatabaseField = true;
            m_spec.AtomType = AtomSpecTypes.DoubleType;
            m_isWaitingToUpdate = false;
            m_formatString = "";
        }
        /// <summary>
        /// Valid construction constructor.
        /// </summary>
        /// <param name="val">The value.</param>
        /// <param name="quantity">The quantity of the value.</param>
        public DoubleComm( double val, string quantity )
            : this( val, quantity, "" )
        {
        }
        /// <summary>
        /// Valid construction constructor.
        /// </summary>
        /// <param name="val">The value</param>
        /// <param name="quantity">The quantity</param>
        /// <param name="units">The units in which to display.</param>
        public DoubleComm( double val, string quantity, string units )
        {
            // Value is set first and taken as base units; setting quantity and units afterwards
            // does not convert it.
            Value = val;
            Quantity = quantity;
            // Passing "" leaves the preferred units to fall back to the quantity's base units.
            PreferredUnits = units;
            IsDatabaseField = true;
            m_spec.AtomType = AtomSpecTypes.DoubleType;
            m_isWaitingToUpdate = false;
            m_formatString = "";
        }
        /// <summary>
        /// Gets the value in alternate units if possible.
        /// </summary>
        /// <param name="units">The units to provide.</param>
        /// <returns>The newly converted value IF applicable.</returns>
        [LaunchableMethod("Double")]
        public virtual double GetValueInUnits( string units )
        {
            // With no quantity, the base value is returned unconverted whatever units are
            // requested.
            double val = Value;
            if ( !string.IsNullOrEmpty( Quantity ) )
            {
                val = Singletons.UnitsManager.Instance.ConvertDouble( val, Quantity,
                    Singletons.UnitsManager.Instance.GetQuantityBaseUnits( Quantity ), units );
            }
            return val;
        }
        /// <summary>
        /// Sets the value in a different unit.
        /// </summary>
        /// <param name="units">The units to set to.</param>
        /// <param name="value">The value in those units</param>
        [LaunchableMethod("Double")]
        public virtual void SetValueInUnits( string units, double value )
        {
            // With no quantity, the call is ignored and Value keeps its old number.
            if ( !string.IsNullOrEmpty( Quantity ) )
            {
                Value = Singletons.UnitsManager.Instance.ConvertDouble( value, Quantity,
                    units, Singletons.UnitsManager.Instance.GetQuantityBaseUnits( Quantity ) );
            }
        }
        /// <summary>
        /// Converts the raw double value to a string.
        /// </summary>
        /// <param name="value">The double value.</param>
        /// <returns>The string value.</returns>
        public override string StringFromRaw( double value )
        {
            // The "E" format gives six decimals of scientific notation, e.g. 1234.5 becomes
            // 1.234500E+003, so digits past the sixth are lost.
            return string.Format( Singletons.Config.Instance.NumberProvider, "{0:E}", value );
        }
        /// <summary>
        /// Converts the string value into its double form.
        /// </summary>
        /// <param name="value">The string value</param>
        /// <returns>The double form.</returns>
        /// <remarks>
        /// The string must be of the form...
        /// 
        /// "VALUE UNITS" such as 100.0 PSI
        /// 
        /// .. but then you must set the quantity / preferred units
        /// 
        /// or
        /// 
        /// "VALUE" where it is assumed to be in base units already.
        /// </remarks>
        public override double RawFromString( string value )
        {
            System.Globalization.NumberFormatInfo nfi = Singletons.Config.Instance.NumberProvider;
            double newValue = 0;
            // Null or empty input leaves Value unchanged and returns it.
            if ( !string.IsNullOrEmpty( value ) )
            {
                value = value.Trim();
                int split = value.IndexOf( " " );
                // Only the first space splits number from units. "100.0 PSI" gives number "100.0"
                // and units "PSI".
                if ( split > 0 )
                {
                    try
                    {
                        // A bad number is swallowed and newValue stays 0. That 0 is then stored
                        // when a quantity is set.
                        newValue = double.Parse( value.Substring( 0, split ), nfi );
                    }
                    catch ( System.FormatException )
                    {
                    }
                    // With units text but no quantity, the parsed number is discarded and Value is
                    // left unchanged.
                    if ( !string.IsNullOrEmpty( Quantity ) )
                    {
                        string baseunits = Singletons.UnitsManager.Instance.GetQuantityBaseUnits( Quantity );
                        string units = value.Substring( split + 1 );
                        // Units must match the base units exactly. Any other text, even an unknown
                        // name, becomes PreferredUnits and drives the conversion.
                        if ( baseunits != units )
                        {
                            // Units are set before the value so the PreferredValue setter converts
                            // from these units. This also changes PreferredUnits permanently.
                            PreferredUnits = units;
                            PreferredValue = newValue;
                        }
                        else Value = newValue;
                    }
                }
                else
                {
                    // A bare number is stored as base units; a parse failure leaves Value
                    // unchanged.
                    try
                    {
                        // Set the straight forward way if value does not have unit attached.
                        Value = double.Parse( value, nfi );
                    }
                    catch ( System.FormatException )
                    {
                    }
                }
            }
            // The result is always the current Value, so failed parses return the old value rather
            // than signalling an error.
            return Value;
        }

        private string m_quantity = null;
        private string m_units = null;
        private bool m_calculateAutomatically = true;
        private bool m_autoCorrectUnits = true;
        private bool m_calculateWithoutOffset = false;
        protected string m_formatString = "";
        /// <summary>
        /// False by default, so conversions run until IsUpdateOnHold is set to true.
        /// </summary>
        private bool m_isWaitingToUpdate = false;
    }
}

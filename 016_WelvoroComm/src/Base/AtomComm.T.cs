/*
 * A generic base for typed value holders. It keeps a value of type T together with a default, an
 * optional range and lists of acceptable and unacceptable values, and exposes each of these typed,
 * as untyped objects and as strings. Subclasses supply FieldType and the two conversions
 * StringFromRaw and RawFromString, and every string accessor and the comma-separated list
 * properties go through those two conversions. Setting Value checks it against whichever range
 * bounds are fixed and may replace it. It then reports the change through invokePropertyChange and
 * the OnAtomValueChanged event. Writes that arrive by property name pass through
 * SetPropertyOrAtomValue and setPropertyValue, which can parse string input for Value and the
 * range bounds.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Reflection;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;

namespace Welvoro.Comm.Base
{
    public abstract class AtomComm<T>:CommBase, IAtomComm<T>
    {
        #region Fields

        /// <summary>
        /// Raised at the end of every Value assignment, even when the value did not change or was
        /// corrected, and it carries the value held before the assignment.
        /// </summary>
        public event AtomValueChanged<T> OnAtomValueChanged;

        private bool m_isDatabaseField;
        private bool m_isIndexedField;
        private bool m_isPreviewableField;
        /// <summary>
        /// Changed only through IsDefaultSet, because assigning Default leaves it alone. When true,
        /// an out-of-range Value is replaced by Default instead of by the bound it violated.
        /// </summary>
        private bool m_isDefaultSet;
        /// <summary>
        /// Null or empty means FieldName falls back to Name with its spaces removed.
        /// </summary>
        private string m_fieldName;
        /// <summary>
        /// Starts true, so out-of-range values are corrected unless this is switched off.
        /// </summary>
        private bool m_resetIfOutOfRange = true;

        protected T m_value;
        protected T m_default;
        protected AtomSpec m_spec;

        /// <summary>
        /// Filled by the comma-separated string properties. The typed list properties can swap in
        /// another list, and the string setters later clear and refill whichever list is current.
        /// </summary>
        protected List<T> m_acceptableValues;
        protected List<T> m_unacceptableValues;
        protected T m_rangeMin;
        protected T m_rangeMax;
        /// <summary>
        /// The Value setter enforces a bound only while its matching flag is true, and both flags
        /// start false.
        /// </summary>
        protected bool m_rangeMinIsFixed;
        protected bool m_rangeMaxIsFixed;
        #endregion
        #region Constructors
        /// <summary>
        /// Starts with empty value lists, a new spec and no fixed range, while m_value, m_default
        /// and both bounds keep the default of T.
        /// </summary>
        public AtomComm():base()
        {
            m_spec = new AtomSpec();
            m_acceptableValues = new List<T>();
            m_unacceptableValues = new List<T>();
            m_rangeMinIsFixed = false;
            m_rangeMaxIsFixed = false;
        }

        #endregion


        #region IAtomComm Members

        #region Properties
        [StateProperty(FieldTypes.String50)]
        [Category("Atom")]
        [Description("Database field name of the object")]
        public string FieldName
        {
            get {
                // Example: with no FieldName set and Name "First Name", the getter returns
                // "FirstName".
                if (m_fieldName == null || m_fieldName.Length == 0)
                {
                    return this.Name.Replace(" ", "");
                }
                return m_fieldName; 
            }
            // Spaces are also stripped on write, so "Unit Price" is stored as "UnitPrice".
            set { m_fieldName = value.Replace(" ",""); }
        }
        
        [StateProperty(FieldTypes.Boolean)]
        [Category("Atom")]
        [Description("If true, store object in db.")]
        public virtual bool IsDatabaseField
        {
            get { return m_isDatabaseField; }
            set { m_isDatabaseField = value; }
        }
        [StateProperty(FieldTypes.Boolean)]
        [Category("Atom")]
        [Description("If true, store object in text index.")]
        public virtual bool IsIndexedField
        {
            get { return m_isIndexedField; }
            set { m_isIndexedField = value; }
        }
        [StateProperty(FieldTypes.Boolean)]
        [Category("Atom")]
        [Description("If true, object can be browsed without loading.")]
        public virtual bool IsPreviewableField
        {
            get { return m_isPreviewableField; }
            set { m_isPreviewableField = value; }
        }
        
        [StateProperty(FieldTypes.Boolean)]
        [Category("Atom")]
        [Description("")]
        public virtual bool IsDefaultSet
        {
            get { return m_isDefaultSet; }
            set { m_isDefaultSet = value; }
          }

        [StateProperty(FieldTypes.Boolean)]
        [Category("Atom")]
        [Description("")]
        public bool ResetIfOutOfRange
        {
            get { return m_resetIfOutOfRange; }
            set { m_resetIfOutOfRange = value; }
        }

        [Category("Atom")]
        [Description("The data type of this object.")]
        public abstract FieldTypes FieldType
        {
            get;
        }
        [StateProperty(FieldTypes.Text)]
        [Category("Atom")]
        [Description("The value of this object.")]
        public virtual T Value
        {
            get { return m_value; }
            set
            {
                // The old value is captured before any correction, so both the change notification
                // and the event report what was held before this assignment.
                T oldValue = m_value;
                m_value = value;
                // No range check runs when neither bound is fixed. None runs either when the value
                // is not IComparable, and a null reference counts as not IComparable.
                if (RangeMinIsFixed || RangeMaxIsFixed)
                {
                    if (value is IComparable)
                    {
                        IComparable actualValue = (IComparable)m_value;
                        bool valueCorrected = false;
                        // The max check runs first, and if it replaces the value the min check is
                        // skipped. Example: max fixed at 10, min fixed at 0, value 15,
                        // ResetIfOutOfRange true and no default set gives 10. With a default of 5
                        // set it gives 5, and that default is not itself checked against the
                        // range.
                        if (RangeMaxIsFixed)
                        {
                            IComparable max = (IComparable)RangeMax;
                            if (actualValue.CompareTo(max) > 0)
                            {
                                // With ResetIfOutOfRange false, an over-max value is kept as
                                // assigned and valueCorrected stays false, so the min check below
                                // still runs against it.
                                if (ResetIfOutOfRange)
                                {
                                    if (IsDefaultSet)
                                    {
                                        m_value = Default;
                                    }
                                    else
                                    {
                                        m_value = RangeMax;
                                    }
                                    valueCorrected = true;
                                }
                            }
                        }
                        if (!valueCorrected)
                        {
                            if (RangeMinIsFixed)
                            {
                                IComparable min = (IComparable)RangeMin;
                                // With ResetIfOutOfRange true, a value below a fixed min is
                                // replaced by Default or RangeMin; otherwise it is kept.
                                if (ResetIfOutOfRange && actualValue.CompareTo(min) < 0)
                                {
                                    if (IsDefaultSet)
                                    {
                                        m_value = Default;
                                    }
                                    else
                                    {
                                        m_value = RangeMin;
                                    }
                                }
                            }
                        }
                    }
                }
                // Reports the stored value, which may be the corrected one rather than the one
                // passed in.
                invokePropertyChange("Value", oldValue, m_value);
                if (OnAtomValueChanged != null)
                {
                    OnAtomValueChanged(oldValue);
                }
            }

        }
        [StateProperty(FieldTypes.Text)]
        [Category("Atom")]
        [Description("The range minimum of this object.")]
        public virtual T RangeMin
        {
            get
            {
                return m_rangeMin;
            }
            set
            {
                // Changing a bound does not re-check the current Value; only the next Value
                // assignment is compared against it.
                T oldValue = m_rangeMin;
                m_rangeMin = value;
                invokePropertyChange("RangeMin", oldValue, m_rangeMin);
            }
        }
        [StateProperty(FieldTypes.Text)]
        [Category("Atom")]
        [Description("The range minimum of this object.")]
        public virtual T RangeMax
        {
            get
            {
                return m_rangeMax;
            }
            set
            {
                T oldValue = m_rangeMax;
                m_rangeMax = value;
                invokePropertyChange("RangeMax", oldValue, m_rangeMax);
            }
        }
        [StateProperty(FieldTypes.Boolean)]
        [Category("Atom")]
        [Description("If true, value cannot be lower.")]
        public virtual bool RangeMinIsFixed
        {
            get
            {
                return m_rangeMinIsFixed;
            }
            set
            {
                m_rangeMinIsFixed = value;
            }
        }
        [StateProperty(FieldTypes.Boolean)]
        [Category("Atom")]
        [Description("If true, value cannot be higher.")]
        public virtual bool RangeMaxIsFixed
        {
            get
            {
                return m_rangeMaxIsFixed;
            }
            set
            {
                m_rangeMaxIsFixed = value;
            }
        }
        [StateProperty(FieldTypes.Text)]
        [Category("Atom")]
        [Description("The default value of this object.")]
        public virtual T Default
        {
            get
            {
                return m_default;
            }
            set
            {
                T oldValue = m_default;
                // Setting Default neither marks IsDefaultSet nor changes Value.
                m_default = value;
                invokePropertyChange("Default", oldValue, m_default);
            }
        }


        [Category("Atom")]
        [Description("The raw value of this object.")]
        public virtual object RawValue
        {
            get { return Value; }
            set
            {
                // Values not already of type T are ignored rather than converted. For example, a
                // boxed int assigned to an atom whose T is double leaves Value unchanged.
                if (value is T)
                {
                    this.Value = (T)value;
                }
            }
        }
        [Category("Atom")]
        [Description("The raw value of this object.")]
        public virtual object RawDefault
        {
            get { return Default; }
            set
            {
                // The same type rule as RawValue applies here and in the two range setters below:
                // values of any other type are dropped without notice.
                if (value is T)
                {
                    this.Default = (T)value;
                }
            }
        }
        [Category("Atom")]
        [Description("The raw value of this object.")]
        public virtual object RawRangeMin
        {
            get { return RangeMin; }
            set
            {
                if (value is T)
                {
                    this.RangeMin = (T)value;
                }
            }
        }
        [Category("Atom")]
        [Description("The raw value of this object.")]
        public virtual object RawRangeMax
        {
            get { return RangeMax; }
            set
            {
                if (value is T)
                {
                    this.RangeMax = (T)value;
                }
            }
        }

        [StateProperty(FieldTypes.Text)]
        [Category("Atom")]
        [Description("A list of acceptable values in comma-delim string.")]
        public virtual string AcceptableValuesAsString
        {
            get
            {
                // Each item is converted with StringFromRaw and the results are joined with
                // commas, so an empty list gives an empty string.
                List<string> values = new List<string>();
                foreach (T atom in m_acceptableValues)
                {
                    values.Add(StringFromRaw(atom));
                }
                return string.Join(",", values.ToArray());
            }
            set
            {
                // The list is cleared first, so a null or empty string leaves no acceptable
                // values.
                m_acceptableValues.Clear();
                if (!string.IsNullOrEmpty(value))
                {
                    // Splits on every comma and passes each part untrimmed to RawFromString. For
                    // example, "a,,b" yields three entries, and the middle one is parsed from an
                    // empty string.
                    string[] values = value.Split(',');
                    foreach (string str in values)
                    {

                        m_acceptableValues.Add(RawFromString(str));
                    }
                }
            }
        }


        [StateProperty(FieldTypes.Text)]
        [Category("Atom")]
        [Description("A list of unacceptable values in comma-delim string.")]
        public virtual string UnacceptableValuesAsString
        {
            get
            {
                List<string> values = new List<string>();
                foreach (T atom in m_unacceptableValues)
                {
                    values.Add(StringFromRaw(atom));
                }
                return string.Join(",", values.ToArray());
            }
            set
            {
                // Same parsing as AcceptableValuesAsString: the list is cleared, then one entry is
                // added per comma-separated part.
                m_unacceptableValues.Clear();
                if (!string.IsNullOrEmpty(value))
                {
                    string[] values = value.Split(',');
                    foreach (string str in values)
                    {
                        m_unacceptableValues.Add(RawFromString(str));
                    }
                }
            }
        }

        /// <summary>
        /// Returned and stored by reference, so a caller editing this list changes the atom's list
        /// directly, and the string setters clear a list the caller may still hold.
        /// </summary>
        public virtual List<T> AcceptableValues
        {
            get { return m_acceptableValues; }
            set
            {
                m_acceptableValues = value;
            }
        }

        public virtual List<T> UnacceptableValues
        {
            get { return m_unacceptableValues; }
            set
            {
                m_unacceptableValues = value;
            }
        }
        [Category("Atom")]
        [Description("The display value as string.")]
        public virtual string DisplayValue
        {
            get
            {
                // For a value-type T this test never succeeds, so the result is always
                // Value.ToString().
                if (Value == null)
                {
                    return string.Empty;
                }
                return Value.ToString();
            }
        }

        #endregion

        #region Methods
        [LaunchableMethod("AtomComm")]
        public virtual string ValueAsString()
        {
            return StringFromRaw(Value);
        }
        [LaunchableMethod("AtomComm")]
        public virtual void ValueFromString(string str)
        {
            // Unlike the range and default parsers below, this passes a null or empty string
            // straight to RawFromString.
            Value = RawFromString(str);
        }
        //Changes the T to a string
        public abstract string StringFromRaw(T value);

        //Changes the string to a T
        public abstract T RawFromString(string value);
        
        [LaunchableMethod("AtomComm")]
        public virtual string RangeMinAsString()
        {
            return StringFromRaw(RangeMin);
        }
        [LaunchableMethod("AtomComm")]
        public virtual void RangeMinFromString(string str)
        {
            // Null or empty input leaves the current bound unchanged, and the same holds for
            // RangeMaxFromString and DefaultFromString.
            if (!string.IsNullOrEmpty(str))
            {
                RangeMin = RawFromString(str);
            }
        }
        [LaunchableMethod("AtomComm")]
        public virtual string RangeMaxAsString()
        {
            return StringFromRaw(RangeMax);
        }
        [LaunchableMethod("AtomComm")]
        public virtual void RangeMaxFromString(string str)
        {
            if (!string.IsNullOrEmpty(str))
            {
                RangeMax = RawFromString(str);
            }
        }
        [LaunchableMethod("AtomComm")]
        public virtual string DefaultAsString()
        {
            return StringFromRaw(Default);
        }
        [LaunchableMethod("AtomComm")]
        public virtual void DefaultFromString(string str)
        {
            if (!string.IsNullOrEmpty(str))
            {
                Default = RawFromString(str);
            }
        }

        [LaunchableMethod("AtomComm")]
        public override string ToString()
        {
            // Example: Name "Width" with value 12 gives "Width = [12]".
            return this.Name + " = [" + DisplayValue  + "]";
        }
        public override string GetDebugTreeDisplay(Dictionary<string,object> data, Context.ICommContext context)
        {
            // FullValue takes precedence over ShortValue, and each key, when present, must hold a
            // bool. With neither flag set the text puts Name, then DisplayValue, then Type, as in
            // "Width = [12] is a" followed by the type.
            if(data.ContainsKey("FullValue") && (bool)data["FullValue"])
            {
                return ToString();
            }
            if (data.ContainsKey("ShortValue") && (bool)data["ShortValue"])
            {
                return base.GetDebugTreeDisplay(data,context);
            }
            return string.Format("{0} = [{2}] is a {1}", this.Name,this.Type, DisplayValue);
        }
        [LaunchableMethod("AtomComm")]
        public virtual int CompareTo(object obj)
        {
            return -1;
        }
        #endregion

        #endregion

        #region Overrides
        public override void SetPropertyOrAtomValue(string name, object value)
        {
            // The permission check sees the name as passed, before an empty name is mapped to
            // Value.
            if (this.CanUpdateProperty(name))
            {
                // An empty name addresses the atom's own value.
                if (string.IsNullOrEmpty(name))
                {
                    name = "Value";
                }
                base.SetPropertyOrAtomValue(name, value);
            }
        }

        protected override void setPropertyValue(System.Reflection.PropertyInfo info, object value)
        {
            // Only properties declared as object and named Value, RangeMin or RangeMax are
            // special-cased here; every other property goes to the base implementation.
            Type type = info.PropertyType;
            if (type == typeof(object) && info.Name == "Value")
            {
                // Strings are parsed through the FromString methods, where RangeMin and RangeMax
                // ignore empty strings but Value does not. Non-string values are written through
                // reflection as they are.
                if(value is string)
                {
                    //convert from string
                    ValueFromString((string)value);
                }
                else
                {
                    info.SetValue(this, value, null);
                }
                
            }
            else if (type == typeof(object) && info.Name == "RangeMin")
            {
                if (value is string)
                {
                    //convert from string
                    RangeMinFromString((string)value);
                }
                else
                {
                    info.SetValue(this, value, null);
                }
            }
            else if (type == typeof(object) && info.Name == "RangeMax")
            {
                if (value is string)
                {
                    //convert from string
                    RangeMaxFromString((string)value);
                }
                else
                {
                    info.SetValue(this, value, null);
                }
            }
            else
            {
                base.setPropertyValue(info, value);
            }
        }
        #endregion


      

    }
}

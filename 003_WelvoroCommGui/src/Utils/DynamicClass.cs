/*
 * Builds a runtime property set on a type descriptor that is bound to this instance when the
 * object is constructed. Document properties are read by name and sent, by their runtime type, to
 * typed helpers that pack a read-only flag, bounds, and quantity and units into an extras
 * dictionary. Every helper ends in the general AddDynamicPropertyValue, which turns those extras
 * into attributes and creates the property on m_dctd. Each created property is hooked to
 * OnDynamicPropertyChanged. The descriptor must exist before any Add call, and the constructor
 * sets it first.
 */
using Welvoro.Comm.Gui.Utils;
using DynamicTypeDescriptor;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Gui.Utils
{
	/// <summary>
	///  A class that dynamically creates properties based on configuration files.
	/// </summary>
	[ClassResourceAttribute(BaseName = "Welvoro.Comm.Gui.Utils", KeyPrefix = "DynamicClass_")]
	public class DynamicClass
	{
		#region Data Members
		/// <summary>
		/// Descriptor on which every property is created. GetCustomSite treats a null here as "no
		/// site".
		/// </summary>
		public DynamicCustomTypeDescriptor m_dctd = null;
		private List<CustomPropertyDescriptor> m_propDescriptors = null;

		private Dictionary<string, CustomPropertyDescriptor> m_propMap = null;
		private Dictionary<string, object> m_propValueMap = null;
		private Dictionary<string, object> m_propRangeMinMap = null;
		private Dictionary<string, object> m_propRangeMaxMap = null;
        private Dictionary<string,CBTriplet<IDocumentComm,string,object>> m_commData = null;

		#endregion Data Members

		#region Constructors
		public DynamicClass()
		{
			// Binds the descriptor before the maps are allocated, so the object is ready for Add
			// calls as soon as construction ends.
			m_dctd = ProviderInstaller.Install(this);
			m_propDescriptors = new List<CustomPropertyDescriptor>();

            m_propMap = new Dictionary<string, CustomPropertyDescriptor>();
           m_propValueMap = new Dictionary<string, object>();
            m_propRangeMinMap = new Dictionary<string, object>();
            m_propRangeMaxMap = new Dictionary<string, object>();
            m_commData = new Dictionary<string, CBTriplet<IDocumentComm, string, object>>();

        }
        #endregion Constructors
        #region Methods
        /// <summary>
        /// Adds each property of the group through the general path with empty extras. No entry is
        /// read-only, none has bounds, the display name and description are empty, and the
        /// IdAttribute gets the defaults (1, 2). The type and atom returned for each property are
        /// not used.
        /// </summary>
        public virtual void SetReferenceDocumentAndGroup(IDocumentComm doc, string group, ICommContext context)
        {
            List<string> names = doc.GetPropertiesByGroup(group, context);
            foreach (string name in names)
            {
                Type type = null;
                IAtomComm atom = null;
                object value = doc.GetPropertyOrAtomValue(name, false, out type, out atom);
                Dictionary<string, object> extras = new Dictionary<string, object>();
                AddDynamicPropertyValue(name, value, extras, context);
            }
        }

		/// <summary>
		/// Chooses a typed helper from the property's type as reported by the document. For int and
		/// double, only ReadOnly and the bounds (plus Quantity and Units for double) are passed on.
		/// The helpers build fresh extras, so keys such as DisplayName or Attributes from the
		/// caller do not reach the property on those paths.
		/// </summary>
		public virtual void AddDynamicPropertyObject(string name, IDocumentComm doc, Dictionary<string, object> extras, ICommContext context)
        {
            Type type = null;
            IAtomComm atom = null;
            object value = doc.GetPropertyOrAtomValue(name, false, out type, out atom);
            // If ReadOnly is present it must hold a bool, because the cast here is unchecked.
            bool readOnly = extras.ContainsKey("ReadOnly") && (bool)extras["ReadOnly"];
            object minimum = null;
            if (extras.ContainsKey("Minimum"))
            {
                minimum = extras["Minimum"];
            }
            object maximum = null;
            if (extras.ContainsKey("Maximum"))
            {
                maximum = extras["Maximum"];
            }
            // A missing bound falls back to the full range of int. For example, Minimum = 0 with
            // no Maximum gives [0, int.MaxValue]. The bounds must be boxed ints, since unboxing a
            // boxed double to int throws.
            if (type == typeof(int))
            {
                int min = int.MinValue;
                if (minimum != null)
                {
                    min = (int)minimum;
                }
                int max = int.MaxValue;
                if (maximum != null)
                {
                    max = (int)maximum;
                }
                AddDynamicPropertyIntegerValue(name, (int)value, min, max, readOnly, context);
            }
            else if (type == typeof(double))
            {
                // Same defaults for double: a missing bound becomes double.MinValue or
                // double.MaxValue. Boxed values must be doubles.
                double min = double.MinValue;
                if (minimum != null)
                {
                    min = (double)minimum;
                }
                double max = double.MaxValue;
                if (maximum != null)
                {
                    max = (double)maximum;
                }
                // The caller's "Units" key is what becomes "DefaultUnits" in the quantity
                // overload. A QuantityAttribute is added only when Quantity is non-empty.
                string quantity = "";
                if (extras.ContainsKey("Quantity"))
                {
                    quantity = (string)extras["Quantity"];
                }
                string units = "";
                if (extras.ContainsKey("Units"))
                {
                    units = (string)extras["Units"];
                }
                // An empty or missing Quantity picks the overload without quantity, so Units alone
                // has no effect.
                if (! string.IsNullOrEmpty(quantity))
                {
                    AddDynamicPropertyDoubleValue(name, (double)value, min, max, quantity, units, readOnly, context);
                }
                else
                {
                    AddDynamicPropertyDoubleValue(name, (double)value, min, max, readOnly, context);
                }
            }
            else if (type == typeof(string))
            {
                // Strings and bools keep only the ReadOnly flag from extras.
                AddDynamicPropertyStringValue(name, (string)value, readOnly, context);
            }
            else if (type == typeof(bool))
            {
                AddDynamicPropertyBooleanValue(name, (bool)value, readOnly, context);
            }
            else if (type.IsEnum)
            {
                // Enums, Color, DateTime and every other type go straight to the general path with
                // the caller's full extras, so DisplayName, bounds and Attributes apply to them.
                AddDynamicPropertyValue(name, value, extras, context);
            }
            else if (type == typeof(Color))
            {
                AddDynamicPropertyValue(name, value, extras, context);
            }
            else if (type == typeof(DateTime))
            {
                AddDynamicPropertyValue(name, value, extras, context);
            }
            else
            {
                AddDynamicPropertyValue(name, value, extras, context);
            }
		}

        /// <summary>
        /// The same extras dictionary is applied to every property in the group, so every property
        /// gets the same read-only flag and bounds.
        /// </summary>
        public virtual void AddDynamicPropertyObjects(string group, IDocumentComm comm, Dictionary<string, object> extras, ICommContext context)
        {
            List<string> props = comm.GetPropertiesByGroup(group, context);
            foreach (string name in props)
            {
                AddDynamicPropertyObject(name, comm, extras, context);
            }
        }
        /// <summary>
        /// Shortcut that applies one read-only flag to a whole group.
        /// </summary>
        public virtual void AddDynamicPropertyObjects(string group, IDocumentComm comm, bool readOnly, ICommContext context)
        {
            Dictionary<string, object> extras = new Dictionary<string, object>();
            extras["ReadOnly"] = readOnly;
            AddDynamicPropertyObjects(group, comm, extras, context);
        }

        /// <summary>
        /// Adds a property with all attribute defaults: browsable, writable, no bounds, empty
        /// display name.
        /// </summary>
        public virtual void AddDynamicPropertyValue(string name, object value, ICommContext context)
        {
            Dictionary<string, object> extras = new Dictionary<string, object>();
            AddDynamicPropertyValue(name, value, extras, context);
        }

        /// <summary>
        /// Turns the extras into property attributes: DisplayName, Description, IdAttribute1 and
        /// IdAttribute2 (default 1 and 2), ReadOnly (true gives ReadOnlyAttribute), typed Minimum
        /// and Maximum, Quantity with DefaultUnits, and any extra Attributes.
        /// </summary>
        public virtual void AddDynamicPropertyValue(string name, object value, Dictionary<string,object> extras, ICommContext context)
		{
            // A missing key gives an empty string here. A present key must hold a string, or the
            // cast throws.
            string displayName = extras.ContainsKey("DisplayName") ? (string)extras["DisplayName"] : string.Empty;
            string description = extras.ContainsKey("Description") ? (string)extras["Description"] : string.Empty;
            // The IdAttribute pair defaults to (1, 2). When present, each value must be a boxed
            // int.
            int idAttr1 = ! extras.ContainsKey("IdAttribute1") ? 1 : (int)extras["IdAttribute1"];
            int idAttr2 = extras.ContainsKey("IdAttribute2") ? (int)extras["IdAttribute2"] : 2;

            List<Attribute> attributes = new List<Attribute>();
            attributes.Add(new BrowsableAttribute(true));
            // The initial value is recorded as the property's default value.
            attributes.Add(new DefaultValueAttribute(value));
            attributes.Add(new DisplayNameAttribute(displayName));
            attributes.Add(new DescriptionAttribute(description));
            attributes.Add(new IdAttribute(idAttr1, idAttr2));
            // Unlike AddDynamicPropertyObject, a ReadOnly value that is not a bool is ignored here
            // instead of throwing.
            if (extras.ContainsKey("ReadOnly") && extras["ReadOnly"] is bool && (bool)extras["ReadOnly"])
            {
                attributes.Add(new ReadOnlyAttribute(true));
            }
            // Int is tested before double, so a boxed int Minimum gets the int attribute. For
            // example, 5 gives MinimumIntValueAttribute(5) and 5.0 gives
            // MinimumDoubleValueAttribute(5.0). Other types add no minimum.
            if (extras.ContainsKey("Minimum") && extras["Minimum"] is int)
            {
                attributes.Add(new MinimumIntValueAttribute((int)extras["Minimum"]));
            }
            else if (extras.ContainsKey("Minimum") && extras["Minimum"] is double)
            {
                attributes.Add(new MinimumDoubleValueAttribute((double)extras["Minimum"]));
            }
            // Same selection for Maximum, made independently, so a double minimum may be paired
            // with an int maximum.
            if (extras.ContainsKey("Maximum") && extras["Maximum"] is int)
            {
                attributes.Add(new MaximumIntValueAttribute((int)extras["Maximum"]));
            }
            else if (extras.ContainsKey("Maximum") && extras["Maximum"] is double)
            {
                attributes.Add(new MaximumDoubleValueAttribute((double)extras["Maximum"]));
            }
            // QuantityAttribute needs both Quantity and DefaultUnits.
            if (extras.ContainsKey("Quantity") && extras.ContainsKey("DefaultUnits"))
            {
                attributes.Add(new QuantityAttribute((string)extras["Quantity"], (string)extras["DefaultUnits"]));
            }
            if (extras.ContainsKey("Attributes"))
            {
                // The value must be an IEnumerable<Attribute>, and its items are appended after
                // the generated attributes.
                attributes.AddRange((IEnumerable<Attribute>)extras["Attributes"]);
            }
            // A null value gets type object; otherwise the property's type is the value's runtime
            // type, not the declared type.
            m_dctd.CreateProperty(name, value != null ? value.GetType() : typeof(object), value, -1, attributes.ToArray()).AddValueChanged(this, OnDynamicPropertyChanged);
		}

		private void OnDynamicPropertyChanged(object sender, EventArgs e)
		{
		}
		public virtual void AddDynamicPropertyStringValue(string name, string value, bool readOnly, ICommContext context)
		{
			Dictionary<string, object> extras = new Dictionary<string, object>();
			extras.Add("ReadOnly", readOnly);
			AddDynamicPropertyValue(name, value, extras, context);
		}

		/// <summary>
		/// Double property with no bounds attributes.
		/// </summary>
		public virtual void AddDynamicPropertyDoubleValue(string name, double value, bool readOnly, ICommContext context)
		{
			Dictionary<string, object> extras = new Dictionary<string, object>();
			extras.Add("ReadOnly", readOnly);
			AddDynamicPropertyValue(name, value, extras, context);
		}

        /// <summary>
        /// The bounds are always stored as doubles, so the double attributes are used.
        /// </summary>
        public virtual void AddDynamicPropertyDoubleValue(string name, double value, double minimum, double maximum, 
            bool readOnly, ICommContext context)
		{
			Dictionary<string, object> extras = new Dictionary<string, object>();
			extras.Add("ReadOnly", readOnly);
			extras.Add("Minimum", minimum);
			extras.Add("Maximum", maximum);
			AddDynamicPropertyValue(name, value, extras, context);
		}

        /// <summary>
        /// Stores units under "DefaultUnits" so the general path builds a QuantityAttribute from
        /// the quantity and units.
        /// </summary>
        public virtual void AddDynamicPropertyDoubleValue(string name, double value, double minimum, double maximum,
            string quantity, string units, bool readOnly, ICommContext context)
        {
			Dictionary<string, object> extras = new Dictionary<string, object>();
			extras.Add("ReadOnly", readOnly);
			extras.Add("Minimum", minimum);
			extras.Add("Maximum", maximum);
			extras.Add("Quantity", quantity);
            extras.Add("DefaultUnits", units);
			AddDynamicPropertyValue(name, value, extras, context);
        }

        /// <summary>
        /// Int property with no bounds attributes.
        /// </summary>
        public virtual void AddDynamicPropertyIntegerValue(string name, int value, bool readOnly, ICommContext context)
		{
			Dictionary<string, object> extras = new Dictionary<string, object>();
			extras.Add("ReadOnly", readOnly);
			AddDynamicPropertyValue(name, value, extras, context);
		}

        /// <summary>
        /// The bounds are stored as boxed ints, so the int bound attributes are chosen.
        /// </summary>
        public virtual void AddDynamicPropertyIntegerValue(string name, int value, int minimum, int maximum,
            bool readOnly, ICommContext context)
		{
			Dictionary<string, object> extras = new Dictionary<string, object>();
			extras.Add("ReadOnly", readOnly);
			extras.Add("Minimum", minimum);
			extras.Add("Maximum", maximum);
			AddDynamicPropertyValue(name, value, extras, context);
		}

        public virtual void AddDynamicPropertyBooleanValue(string name, bool value, bool readOnly, ICommContext context)
		{
			Dictionary<string, object> extras = new Dictionary<string, object>();
			extras.Add("ReadOnly", readOnly);
			AddDynamicPropertyValue(name, value, extras, context);
		}
        /// <summary>
        /// Returns null when no descriptor is bound. Otherwise the site comes from the descriptor.
        /// </summary>
        public ISite GetCustomSite()
        {
            if (m_dctd == null)
            {
                return null;
            }
            return m_dctd.GetSite();
        }

        #endregion Methods

    }
}

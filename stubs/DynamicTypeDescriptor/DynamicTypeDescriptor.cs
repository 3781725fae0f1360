// Stands for the outside DynamicTypeDescriptor library, which is not to be had: a type descriptor,
// installed for one object, that carries properties created at run time (used by
// Welvoro.Comm.Gui.Utils.DynamicClass). Only the members the suite calls.
using System;
using System.Collections.Generic;
using System.ComponentModel;

namespace DynamicTypeDescriptor
{
    /// <summary>Names the resources that hold the display texts of a class.</summary>
    [AttributeUsage(AttributeTargets.Class | AttributeTargets.Enum, AllowMultiple = false)]
    public class ClassResourceAttribute : Attribute
    {
        public string BaseName { get; set; }
        public string KeyPrefix { get; set; }
    }

    /// <summary>Two numbers that identify a property (e.g. its category and its order).</summary>
    [AttributeUsage(AttributeTargets.All, AllowMultiple = false)]
    public class IdAttribute : Attribute
    {
        public IdAttribute(int propertyId, int categoryId)
        {
            PropertyId = propertyId;
            CategoryId = categoryId;
        }
        public int PropertyId { get; private set; }
        public int CategoryId { get; private set; }
    }

    /// <summary>A property created at run time; it keeps its own value.</summary>
    public class CustomPropertyDescriptor : PropertyDescriptor
    {
        private readonly Type m_componentType;
        private readonly Type m_propertyType;
        private object m_value;

        public CustomPropertyDescriptor(Type componentType, string name, Type propertyType, object value, int sortOrder, Attribute[] attributes)
            : base(name, attributes)
        {
            m_componentType = componentType;
            m_propertyType = propertyType;
            m_value = value;
            SortOrder = sortOrder;
        }

        public int SortOrder { get; set; }
        public override Type ComponentType => m_componentType;
        public override Type PropertyType => m_propertyType;
        public override bool IsReadOnly
        {
            get
            {
                ReadOnlyAttribute ro = (ReadOnlyAttribute)Attributes[typeof(ReadOnlyAttribute)];
                return ro != null && ro.IsReadOnly;
            }
        }
        public override bool CanResetValue(object component)
        {
            DefaultValueAttribute dv = (DefaultValueAttribute)Attributes[typeof(DefaultValueAttribute)];
            return dv != null && !Equals(dv.Value, m_value);
        }
        public override object GetValue(object component) => m_value;
        public override void ResetValue(object component)
        {
            DefaultValueAttribute dv = (DefaultValueAttribute)Attributes[typeof(DefaultValueAttribute)];
            if (dv != null) SetValue(component, dv.Value);
        }
        public override void SetValue(object component, object value)
        {
            m_value = value;
            OnValueChanged(component, EventArgs.Empty);
        }
        public override bool ShouldSerializeValue(object component) => CanResetValue(component);
    }

    /// <summary>The type descriptor of one object: its own properties plus those created at run time.</summary>
    public class DynamicCustomTypeDescriptor : CustomTypeDescriptor
    {
        private readonly object m_instance;
        private readonly List<CustomPropertyDescriptor> m_properties = new List<CustomPropertyDescriptor>();
        private ISite m_site;

        public DynamicCustomTypeDescriptor(ICustomTypeDescriptor parent, object instance)
            : base(parent)
        {
            m_instance = instance;
        }

        public CustomPropertyDescriptor CreateProperty(string name, Type type, object value, int sortOrder, params Attribute[] attributes)
        {
            m_properties.RemoveAll(p => p.Name == name);
            CustomPropertyDescriptor pd = new CustomPropertyDescriptor(m_instance.GetType(), name, type, value, sortOrder, attributes);
            m_properties.Add(pd);
            return pd;
        }

        public bool RemoveProperty(string name) => m_properties.RemoveAll(p => p.Name == name) > 0;

        public override PropertyDescriptorCollection GetProperties() => GetProperties(null);

        public override PropertyDescriptorCollection GetProperties(Attribute[] attributes)
        {
            List<PropertyDescriptor> all = new List<PropertyDescriptor>();
            foreach (PropertyDescriptor pd in base.GetProperties(attributes))
                all.Add(pd);
            foreach (CustomPropertyDescriptor pd in m_properties)
            {
                if (attributes == null || pd.Attributes.Contains(attributes))
                    all.Add(pd);
            }
            all.Sort((a, b) =>
            {
                int sa = (a as CustomPropertyDescriptor)?.SortOrder ?? -1;
                int sb = (b as CustomPropertyDescriptor)?.SortOrder ?? -1;
                return sa != sb ? sa.CompareTo(sb) : string.CompareOrdinal(a.Name, b.Name);
            });
            return new PropertyDescriptorCollection(all.ToArray());
        }

        /// <summary>A site for the object, so that a property grid can host it.</summary>
        public ISite GetSite()
        {
            if (m_site == null) m_site = new SimpleSite(m_instance);
            return m_site;
        }

        private class SimpleSite : ISite
        {
            private readonly object m_component;
            public SimpleSite(object component) { m_component = component; }
            public IComponent Component => m_component as IComponent;
            public IContainer Container => null;
            public bool DesignMode => false;
            public string Name { get; set; }
            public object GetService(Type serviceType) => serviceType.IsInstanceOfType(m_component) ? m_component : null;
        }
    }

    /// <summary>Installs a DynamicCustomTypeDescriptor for one object through TypeDescriptor.</summary>
    public static class ProviderInstaller
    {
        public static DynamicCustomTypeDescriptor Install(object instance)
        {
            TypeDescriptionProvider parentProvider = TypeDescriptor.GetProvider(instance);
            ICustomTypeDescriptor parentDescriptor = parentProvider.GetTypeDescriptor(instance);
            DynamicCustomTypeDescriptor descriptor = new DynamicCustomTypeDescriptor(parentDescriptor, instance);
            TypeDescriptor.AddProvider(new Provider(parentProvider, descriptor), instance);
            return descriptor;
        }

        private class Provider : TypeDescriptionProvider
        {
            private readonly DynamicCustomTypeDescriptor m_descriptor;
            public Provider(TypeDescriptionProvider parent, DynamicCustomTypeDescriptor descriptor) : base(parent)
            {
                m_descriptor = descriptor;
            }
            public override ICustomTypeDescriptor GetTypeDescriptor(Type objectType, object instance) => m_descriptor;
        }
    }
}

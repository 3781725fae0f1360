using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.ComponentModel;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Extensions
{
    /// <summary>
    /// a document comm that proxies certain properties of
    /// another document, holding them under a name prefix.
    /// </summary>
    [CategoryOrder("Container", 3)]    
    [CategoryOrder("Identity", 2)]
    [CategoryOrder("DocumentPropertyProxy", 1)]
    [Serializable]
    public class DocumentPropertyProxy : DocumentComm, IDocumentPropertyProxy
    {
        protected Dictionary<string, ICommBase> m_currentlyKnown;
        protected List<String> m_propertyProxies;
        protected String m_proxiedDocument;
        protected String m_propertyProxyPrefix;

        public DocumentPropertyProxy()
        {
            // m_propertyProxies stays null until ProxiedPropertyNames is set, and the add, remove
            // and push methods use it without a null check.
            m_currentlyKnown = new Dictionary<string, ICommBase>();
            m_propertyProxyPrefix = "_";
        }

        [Category("DocumentPropertyProxy")]
        [Description("")]
        [StateProperty(FieldTypes.Text)]
        public virtual string ProxiedPropertyNames
        {
            get { return StringUtilities.JoinByComma(m_propertyProxies); }
            set { m_propertyProxies = StringUtilities.SplitByComma(value); }
        }

        [Category("DocumentPropertyProxy")]
        [Description("")]
        [StateProperty(FieldTypes.Text)]
        public virtual string ProxiedPropertyNamePrefix
        {
            get { return m_propertyProxyPrefix; }
            set { m_propertyProxyPrefix = value; }
        }

        /// <summary>
        /// path of the proxied document.
        /// </summary>
        [Category("Container")]
        [Description("")]
        [StateProperty(FieldTypes.Text)]
        public String DocumentId
        {
            get { return m_proxiedDocument; }
            set { m_proxiedDocument = value; }
        }

        [LaunchableMethod("PropertyProxy")]
        public virtual List<String> GetProxiedPropertyNames()
        {
            return m_propertyProxies;
        }

        /// <summary>
        /// returns the object at the document id if it is a
        /// IDocumentPropertyProxyHolder, otherwise null.
        /// </summary>
        /// <returns></returns>
        [LaunchableMethod("PropertyProxy")]
        public virtual IDocumentPropertyProxyHolder GetDocumentObject(ICommContext context)
        {
             ICommBase obj = PathComm.FindObject(m_proxiedDocument, context);
             if (obj is IDocumentPropertyProxyHolder)
             {
                 return (IDocumentPropertyProxyHolder)obj;
             }
             return null;
        }      

        [LaunchableMethod("PropertyProxy")]
        public virtual void RefreshPropertiesList(ICommContext context)
        {
            // Missing entries are added before unknown ones are removed; both passes read the same
            // m_currentlyKnown keys.
            AddMissingProperties(context);
            RemoveUnknownProperties(context);
        }

        /// <summary>
        /// iterates through the currently known property names.
        /// for those not held yet under the prefix, it requests
        /// their current value in the proxied document
        /// and copies it over, prefixing the name with the prefix
        /// </summary>
        [LaunchableMethod("PropertyProxy")]
        public virtual void AddMissingProperties(ICommContext context)
        {
            // two steps, first build list of missing ones:
            List<String> missingProperties = new List<String>();

            // The keys are only read here and the additions happen in a second loop, after this
            // enumeration ends.
            foreach (String name in m_currentlyKnown.Keys)
            {
                // Only names in the proxied list are added, with the prefix prepended; a
                // name "Width" with prefix "_" becomes "_Width".
                if (m_propertyProxies.Contains(name))
                {
                    if (!Contains(m_propertyProxyPrefix + name))
                    {
                        missingProperties.Add(name);
                    }
                }
            }
            IDocumentPropertyProxyHolder doc = GetDocumentObject(context);
            if (doc == null)
            {
                return;
            }
            foreach (String property in missingProperties)
            {
                // add them to self
                Type type;
                IAtomComm value;
                // grab this one from doc.
                Add(m_propertyProxyPrefix + property, CommFactory.ConvertToComm(doc.GetPropertyOrAtomValue(property, false, out type, out value)));
            }
        }

        /// <summary>
        /// iterates through the current proxy objects
        /// and for all objects that are in it but not in
        /// the proxied properties list, it will remove them
        /// </summary>
        [LaunchableMethod("PropertyProxy")]
        public virtual void RemoveUnknownProperties(ICommContext context)
        {
            // This loop removes children while enumerating m_currentlyKnown, not the children, so
            // the enumeration itself is not disturbed.
            foreach (String name in m_currentlyKnown.Keys)
            {
                if (!m_propertyProxies.Contains(name))
                {
                    // The indexer result is null-checked here instead of Contains, so an absent
                    // name is skipped.
                    if (this[m_propertyProxyPrefix + name] != null)
                    {                        
                        Remove(m_propertyProxyPrefix + name);
                    }
                }
            }
        }

        /// <summary>
        /// push self property values back in the orginal object.
        /// </summary>
        /// <param name="context"></param>
        public virtual void PushPropertyValuesBack(ICommContext context)
        {
            IDocumentPropertyProxyHolder doc = GetDocumentObject(context);
            // Without a holder at the document path nothing is pushed back.
            if (doc == null)
            {
                return;
            }
            foreach (String name in m_propertyProxies)
            {
                if (Contains(m_propertyProxyPrefix + name))
                {
                    // Values go back under the bare name, with the prefix stripped: "_Width" is
                    // written to "Width".
                    doc.SetPropertyOrAtomValue(name, GetPropertyOrAtomValue(m_propertyProxyPrefix + name));
                }
            }
           
        }

        public virtual void UpdatePropertyValues(ICommContext context)
        {
        }
    }
}

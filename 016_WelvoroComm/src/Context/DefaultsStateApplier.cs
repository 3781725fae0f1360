/*
 * Keeps default property values per type as named child containers of itself and writes them onto
 * new objects. Each entry is keyed by an id built from a type name and optional test property
 * values, so one type can have different defaults depending on those values. The Add methods build
 * a container of name/value properties under that id, the Has and Get methods look it up by the
 * same id, and ApplyDefaults writes the stored values onto a document object.
 * AddDefaultToPreferences builds the same kind of container but hands it to the main application's
 * preferences instead of storing it here.
 */
using Welvoro.Comm.Utils;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Base;
using System.Collections.Generic;
using System;

namespace Welvoro.Comm.Context
{
    public class DefaultsStateApplier : StateApplierContainer
    {
        /// <summary>
        /// Builds one property entry per key, with Name and PropertyName both set to the key, and
        /// stores the container under its id, replacing any earlier defaults for the same type and
        /// test values.
        /// </summary>
        [LaunchableMethod("DefaultsStateApplier")]
        public virtual void AddDefaultForTypeAndPropValues(string type, Dictionary<string, string> testProperties, Dictionary<string, string> properties)
        {
            IStateApplierContainer main = new StateApplierContainer();
            main.Name = GetIdForTypeProps(type, testProperties);
            foreach (string key in properties.Keys) {
                IStateApplierProperty prop = new StateApplierProperty();
                prop.Name = key;
                prop.PropertyName = key;
                prop.PropertyValue = properties[key];
                main.Add(prop);
            }

            this[main.Name] = main;
        }
        /// <summary>
        /// The id is the type alone when the formatted test properties are null or empty, otherwise
        /// type + "__PNV__" + formatted text. Every dot then becomes an underscore, including dots
        /// in the property text, so type "A.B" with no text gives "A_B".
        /// </summary>
        public static string GetIdForTypeProps(string type, Dictionary<string, string> testProperties)
        {
            string retValue = DataUtilities.ToFormattedString(testProperties);
            retValue = string.IsNullOrEmpty(retValue) ? type : type + "__PNV__" + retValue;
            return retValue.Replace('.', '_');
        }
        [LaunchableMethod("DefaultsStateApplier")]
        public virtual void AddDefaultForType(string type, Dictionary<string, string> properties)
        {
            AddDefaultForTypeAndPropValues(type, new Dictionary<string,string>(), properties);

        }
        [LaunchableMethod("DefaultsStateApplier")]
        public virtual bool HasDefaultForType(string fullType)
        {
           return HasDefaultForTypeAndPropValues(fullType, new Dictionary<string, string>());
        }
        [LaunchableMethod("DefaultsStateApplier")]
        public virtual bool HasDefaultForTypeAndPropValues(string fullType, Dictionary<string, string> props)
        {
            return Contains(GetIdForTypeProps(fullType, props));
        }
        [LaunchableMethod("DefaultsStateApplier")]
        public virtual ICommBase GetDefaultObject(string fullType)
        {
            return GetDefaultObject(fullType, new Dictionary<string, string>());

        }
        [LaunchableMethod("DefaultsStateApplier")]
        public virtual ICommBase GetDefaultObject(string fullType, Dictionary<string, string> props)
        {
            // A new object is created from the type even when no defaults exist; in that case a
            // warning is logged and the object is returned as the factory made it. The cast
            // requires the type to produce an IDocumentComm.
            string id = GetIdForTypeProps(fullType, props);
            IDocumentComm retValue = (IDocumentComm)CommFactory.GetComm(fullType);
            if (!ApplyDefaults(retValue, id))
            {
                CurrentContext.CurrentApplication.GetMessageLibrary().AddWarning("Apply Defaults", "fulltype=" + fullType + ", props=" + StringUtilities.ConvertObjectToString(props), CurrentContext);
            }
            return retValue;
        }
        [LaunchableMethod("DefaultsStateApplier")]
        public virtual Dictionary<string, string> GetDefaultProperties(string fullType, Dictionary<string, string> testProperties)
        {
            // Returns an empty dictionary when no entry matches; two entries with the same
            // PropertyName leave the later value.
            Dictionary<string, string> retValue = new Dictionary<string, string>();
            string id = GetIdForTypeProps(fullType, testProperties);
            if (Contains(id)) {
                foreach(IStateApplierProperty prop in  ((IStateApplierContainer)this[id]).GetCommChildren<IStateApplierProperty>(false)){
                    retValue[prop.PropertyName] = prop.PropertyValue;
                }
            }
            return retValue;
        }
        /// <summary>
        /// Builds the id from FullType alone, without any "__PNV__" part, so entries keyed with
        /// test property text are not matched.
        /// </summary>
        public virtual bool ApplyDefaults(IDocumentComm comm)
        {
            return ApplyDefaults(comm, comm.FullType.Replace('.', '_'));
        }
        /// <summary>
        /// Takes the text before "__PNV__" and turns underscores back into dots, so only type names
        /// without underscores come back as stored: "A.My_Type" is kept as "A_My_Type" and returns
        /// as "A.My.Type".
        /// </summary>
        public static string GetFullTypeFromId(string id)
        {
            return StringUtilities.SplitByString(id, "__PNV__")[0].Replace('_', '.');
        }
        [LaunchableMethod("DefaultsStateApplier")]
        public virtual void AddDefaultToPreferences(string type, Dictionary<string, string> testProperties, Dictionary<string, string> properties, string preferenceGroup, ICommContext context)
        {
            IStateApplierContainer main = new StateApplierContainer();
            main.Name = GetIdForTypeProps(type, testProperties);
            foreach (string key in properties.Keys)
            {
                IStateApplierProperty prop = new StateApplierProperty();
                prop.Name = key;
                prop.PropertyName = key;
                prop.PropertyValue = properties[key];
                main.Add(prop);
            }
            ((IPreferencesComm)context.CurrentMainApplication["Preferences"]).AddPreferenceObject(preferenceGroup,main,false, context);
        }
        [LaunchableMethod("DefaultsStateApplier")]
        public virtual bool ApplyDefaults(IDocumentComm comm, string id)
        {
            if (Contains(id))
            {
                IStateApplierContainer spec = (IStateApplierContainer)this[id];
                // AcceptAllPropertyChanges is raised only around the writes below and lowered
                // before returning true.
                comm.AcceptAllPropertyChanges = true;
                foreach (IStateApplierProperty prop in spec.GetCommChildren<IStateApplierProperty>(false))
                {
                    // GUID is skipped so the target keeps its own identity.
                    if (prop.PropertyName != "GUID") {
                        comm.SetPropertyOrAtomValue(prop.PropertyName, prop.PropertyValue);
                    }
                }
                // Inheriting or referencing objects with a ReferenceId are refreshed after the
                // values change, using the application manager's session context.
                if (comm.IsInheriting || comm.IsReference)
                {
                    if (!string.IsNullOrEmpty(comm.ReferenceId))
                    {
                        comm.UpdateReference(ApplicationManager.Instance.CurrentApplication.Session.CurrentContext);
                    }
                }
                comm.AcceptAllPropertyChanges = false;
                return true;
            }
            return false;
        }
    }
}

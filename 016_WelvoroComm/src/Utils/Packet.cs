using System;
using System.Collections.Generic;
using System.Text;
using System.Text.RegularExpressions;
using System.IO;
using System.IO.Compression;
using System.Runtime.Serialization;
using System.Globalization;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Base;
using Welvoro.Comm.Singletons;

namespace Welvoro.Comm.Utils
{
    /// <summary>
    /// Encapsulates a Packet of data and ICommBase communications objects.
    /// </summary>
    public class Packet : IPacket
    {
        #region classes and structs
        /// <summary>
        /// Manages a Map of paths and GUIDs for stored ICommBase object access.
        /// </summary>
        public class PathDictionary : Dictionary<string, string>
        {
            /// <summary>
            /// Constructor.
            /// </summary>
            public PathDictionary()
            {
            }
        }

        /// <summary>
        /// Manages a Map of primitive type data with string key names.
        /// </summary>
        public class DataDictionary : Dictionary<string, Object>
        {
            /// <summary>
            /// Construcor.
            /// </summary>
            public DataDictionary()
            {
            }
        }

        /// <summary>
        /// Manages a Map of ICommBase objects
        /// </summary>
        public class ObjectDictionary
        {
            /// <summary>
            /// Keys are GUIDs or GUID paths, not the caller's names. Those are mapped through the
            /// path dictionary.
            /// </summary>
            Dictionary<string, WeakCommReference<ICommBase>> m_items;

            /// <summary>
            /// Gets the keys currently in the map.
            /// </summary>
            public List<string> Keys
            {
                get
                {
                    // A copy, so callers can iterate while the map changes.
                    return new List<string>(m_items.Keys);
                }
            }

            /// <summary>
            /// Constructor.
            /// </summary>
            public ObjectDictionary()
            {
                m_items = new Dictionary<string, WeakCommReference<ICommBase>>();
            }

            /// <summary>
            /// Gets the given item via its string key.
            /// </summary>
            /// <param name="name">The String key by which the object is referenced.</param>
            /// <returns>The object if found, null otherwise.</returns>
            public ICommBase GetData(string name)
            {
                // The entry can exist while its target has been collected, and that case also
                // returns null.
                if (m_items.ContainsKey(name) && m_items[name].IsAlive)
                    return m_items[name].Target;
                return null;
            }

            /// <summary>
            /// Gets a weak reference of the object if found.
            /// </summary>
            /// <param name="name">The string key name for the referenced object.</param>
            /// <returns>A WeakCommReference if found, null if the referenced item does not exist.</returns>
            public WeakCommReference<ICommBase> GetWeak(string name)
            {
                // The returned reference may already be dead. Check IsAlive before using its
                // target.
                if (m_items.ContainsKey(name))
                    return m_items[name];
                return null;
            }

            /// <summary>
            /// Sets the given data object to the passed in, creating a Weak reference to it.
            /// </summary>
            /// <param name="name"></param>
            /// <param name="dat"></param>
            public void SetData(string name, ICommBase dat)
            {
                // Only a weak reference is kept, so the packet does not keep the object alive.
                m_items[name] = WeakCommReference<ICommBase>.Create(dat);
            }

            /// <summary>
            /// Does the map contain an object with the given name?
            /// </summary>
            /// <param name="name">String key used to reference a stored object.</param>
            /// <returns>True if there is a stored name for that object, False otherwise.</returns>
            public bool ContainsKey(string name)
            {
                return m_items.ContainsKey(name);
            }

            /// <summary>
            /// Removes all items from the map.
            /// </summary>
            public void Clear()
            {
                m_items.Clear();
            }

            /// <summary>
            /// Removes the item from the deictionary if found.
            /// </summary>
            /// <param name="name">The string key name of the item to remove.</param>
            public void Remove(string name)
            {
                m_items.Remove(name);
            }
        }

        /// <summary>
        /// Internal struct used to represent serializable items.
        /// </summary>
        protected struct ObjectItem
        {
            public string Type, Data, Name;
            public bool IsComm;
            public WeakCommReference<ICommBase> Comm;
        }
        #endregion
        #region variables
        /// <summary>
        /// Stores the paths and guids of ICommBase objects currently referenced.
        /// </summary>
        protected PathDictionary m_paths;

        /// <summary>
        /// Stores the ICommBase instances that are currently referenced.
        /// </summary>
        protected ObjectDictionary m_commObjects;

        /// <summary>
        /// Stores the primitive datatypes and their string key names.
        /// </summary>
        protected DataDictionary m_data;

        /// <summary>
        /// Stores the deserialized representation of objects for conversion from a string representation to the maps above.
        /// </summary>
        protected List<ObjectItem> m_strData;
        #endregion
        #region properties
        /// <summary>
        /// Gets a list of all keys currently in stored in this packet.
        /// </summary>
        public List<string> DataKeys
        {
            get
            {
                // A copy of the keys. Changing it does not affect the packet.
                return new List<string>(m_data.Keys);
            }
        }

        /// <summary>
        /// Gets an enumerable collection of the stored primitive data keys and values.
        /// </summary>
        public IDictionary<string, object> Data
        {
            get
            {
                // A copy. Edits to the returned dictionary do not reach the packet.
                return new Dictionary<string, object>(m_data);
            }
        }

        /// <summary>
        /// Gets an enumerable collection of the paths to the stored ICommBase objects.
        /// </summary>
        public IDictionary<string, string> Paths
        {
            get
            {
                // This is the live map, so changes made through it change which names resolve to
                // objects.
                return m_paths;
            }
        }
        #endregion

        #region constructors
        /// <summary>
        /// Default constructor for an empty Packet.
        /// </summary>
        public Packet()
        {
            m_paths = new PathDictionary();
            m_data = new DataDictionary();
            m_commObjects = new ObjectDictionary();
            m_strData = new List<ObjectItem>();
        }

        /// <summary>
        /// Constructor from a String representation of the packet content as output by implementations of ToString.
        /// </summary>
        /// <param name="data">The string containing a Packet.</param>
        public Packet(string data)
            : this()
        {
            FromString(data);
        }
        #endregion
        #region methods
        #region pubic methods
        /// <summary>
        /// Gets an ICommBase object by specified string key.
        /// </summary>
        /// <param name="name">String key representing the ICommBase object to retrieve.</param>
        /// <returns>The found object if it exists, null otherwise.</returns>
        public ICommBase GetComm(string name)
        {
            return m_commObjects.GetData(name);
        }

        /// <summary>
        /// Gets a primitive type data item by specified string key.
        /// </summary>
        /// <param name="name">String key representing the primitive type item to retrieve.</param>
        /// <returns>The found object if it exists, null otherwise.</returns>
        public object GetData(string name)
        {  
            if (m_data.ContainsKey(name))
                return m_data[name];
            return null; 
        }

        /// <summary>
        /// Gets the CommGUID path of a stored ICommBase object.
        /// </summary>
        /// <param name="name">The String key representing the ICommBase object to find the path for.</param>
        /// <returns>The path as a UCID string path, or null if it doesn;t exist.</returns>
        public string GetPath(string name)
        {
            if (m_paths.ContainsKey(name))
                return m_paths[name];
            return null;
        }

        /// <summary>
        /// Clears the currently stored ICommBase objects,paths and primitive data. 
        /// </summary>
        public void Clear()
        {
            // Unlike Detatch, this also drops the serialized items built by Refresh or FromString.
            m_paths.Clear();
            m_commObjects.Clear();
            m_data.Clear();
            m_strData.Clear();
        }
        #region IPacket Members

        /// <summary>
        /// Detaches all args from a packet.
        /// </summary>
        public virtual void Detatch()
        {
            // The serialized items in m_strData are left in place, so a later Rebuild can restore
            // them.
            m_commObjects.Clear();
            m_data.Clear();
            m_paths.Clear();
        }

        #endregion

        /// <summary>
        /// Checks a string key to see if it represents an ICommBase object.
        /// </summary>
        /// <param name="name">String key to test for ICommBase type.</param>
        /// <returns>True if the string key represents an ICommBase object, False otherwise.</returns>
        public bool IsObject(string name)
        {
            return m_paths.ContainsKey(name);
        }

        /// <summary>
        /// Gets an ICommBase Object by name, associated with a path.
        /// </summary>
        /// <param name="name">String key used to reference the object.</param>
        /// <returns>An ICommbase shared pointer if found, null otherwise.</returns>
        public virtual ICommBase GetObjectFromName(string name)
        {
            // Lookup goes from name to path and then from path to object. If either step is
            // missing, the result is null.
            if (m_paths.ContainsKey(name))
            {
                string path = m_paths[name];
                if (m_commObjects.ContainsKey(path))
                {
                    return m_commObjects.GetData(path);
                }
            }
            return null;
        }

        /// <summary>
        /// Sets an ICommBase object associated with a named reference name.
        /// </summary>
        /// <param name="name">The String key name to associate with the object inside of a map.</param>
        /// <param name="comm">The ICommBase object instance to store</param>
        public virtual void SetObjectFromName(string name, ICommBase comm)
        {
            // A null object means removal. A non-null object is stored under a key that other
            // names may share.
            if (comm != null)
            {
                string path;
                if (comm is IGuidComm)
                {
                    // Objects that carry a GUID are keyed by that GUID alone.
                    path = (comm as IGuidComm).GUID;
                    m_commObjects.SetData(path, comm);
                    m_paths[name] = path;
                }
                else
                {
                    // Other objects are keyed by a path built from the nearest GUID. Both maps end
                    // up pointing to the same key, so the order of the two assignments does not
                    // matter.
                    path = new GuidPath(comm).GetPathFromLastGuid();
                    m_paths[name] = path;
                    m_commObjects.SetData(path, comm);
                }
            }
            else
            {
                // Removing by name also drops the object entry under its path. This affects every
                // other name that maps to the same path.
                if (m_paths.ContainsKey(name))
                {
                    if (m_commObjects.ContainsKey(m_paths[name]))
                        m_commObjects.Remove(m_paths[name]);
                    m_paths.Remove(name);
                }
                // This also removes an object stored directly under the given name, in case the
                // name itself is a path key.
                if (m_commObjects.ContainsKey(name))
                    m_commObjects.Remove(name);
            }
        }

        /// <summary>
        /// Gets a primitive datatype argument by name.
        /// </summary>
        /// <param name="keyName">The String key associated with the primitive argument.</param>
        /// <returns>An Object type argument if found, null otherwise.</returns>
        public virtual object GetDataFromName(string keyName)
        {
            if (m_data.ContainsKey(keyName))
                return m_data[keyName]; 
            return null;
        }

        /// <summary>
        /// Sets a primitive datatype argument by name in the packet.
        /// </summary>
        /// <param name="name">The String key to use in the map to generate an association for the primitive datatype.</param>
        /// <param name="data">An object which can be safely cast by the consumer of this Packet.</param>
        public virtual void SetDataFromName(string name, object data)
        {
            // A null value removes the entry, so m_data never holds null values. Refresh relies on
            // this when it calls o.GetType().
            if (data == null)
            {
                if (m_data.ContainsKey(name))
                    m_data.Remove(name);
            }
            else
            {
                m_data[name] = data;
            }
        }

        /// <summary>
        /// Refreshes internal Map of primitive datatype arguments and path arguments to the string based vector and string maps.
        /// </summary>
        public virtual void Refresh()
        {
            // Cleared so that repeated Refresh calls do not pile up duplicate items.
            m_strData.Clear();

            foreach (string key in m_data.Keys)
            {
                object o = m_data[key];
                string str = string.Empty;
                // Strings pass through unchanged. Single and Double use exponent format and
                // integers use "{0:0}", both through the configured NumberProvider, so the text
                // does not depend on the machine culture.
                if (o is string)
                    str = (string)o;
                else if (o is Single || o is Double)
                    str = string.Format(Config.Instance.NumberProvider, "{0:E}",o);
                else if (o is short || o is int || o is long)
                    str = string.Format(Config.Instance.NumberProvider, "{0:0}", o);
                else if (o is ISerializable)
                    str = (o as ISerializable).ToString();
                else
                    str = o.ToString();
                ObjectItem oi = new ObjectItem();
                oi.Name = key;
                oi.Data = str;
                // The full type name is recorded so Rebuild can pick the parse routine for the
                // value.
                oi.Type = o.GetType().FullName;
                oi.IsComm = false;
                m_strData.Add(oi);
            }
            foreach (string key in m_paths.Keys)
            {
                // Object entries whose weak target has been collected return null here and are
                // left out of the output.
                ICommBase comm = m_commObjects.GetData(m_paths[key]);
                if (comm != null)
                {
                    ObjectItem oi = new ObjectItem();
                    oi.Name = key;
                    oi.Data = m_paths[key];
                    oi.Type = comm.FullType;
                    oi.IsComm = true;
                    // A fresh weak reference is kept so the ToString variants can reach the live
                    // object when writing name paths.
                    oi.Comm = WeakCommReference<ICommBase>.Create(comm);
                    m_strData.Add(oi);
                }
            }
        }

        /// <summary>
        /// Rebuilds the internal map of paths and primitive datatypes from the string serialization format.
        /// </summary>
        public virtual void Rebuild()
        {
            // All three maps are emptied before replaying m_strData, so the result holds only what
            // the string form describes.
            m_commObjects.Clear();
            m_data.Clear();
            m_paths.Clear();
            foreach (ObjectItem oi in m_strData)
            {
                // The type text written by Refresh is a full name such as System.Int32, which is
                // what this lookup expects.
                Type t = Type.GetType(oi.Type);
                if (oi.IsComm)
                {
                    // An object item is resolved by its stored path within the current session
                    // context. If nothing is found, the item is dropped and not kept as text.
                    ICommBase comm = ApplicationManager.Instance.CurrentApplication.FindObject<ICommBase>(
                        oi.Data,
                        ApplicationManager.Instance.CurrentApplication.Session.CurrentContext);
                    if (comm != null)
                    {
                        SetObjectFromName(oi.Name, comm);
                    }
                } 
                else if (t.IsPrimitive)
                {
                    // bool.ToString writes "True" or "False", so any text other than "True" reads
                    // back as false.
                    if (t == typeof(bool))
                        SetDataFromName(oi.Name, oi.Data == "True");
                    else if (t == typeof(double))
                        SetDataFromName(oi.Name, double.Parse(oi.Data, CultureInfo.InvariantCulture));
                    else if (t == typeof(float))
                        SetDataFromName(oi.Name, float.Parse(oi.Data));
                    else if (t == typeof(short))
                        SetDataFromName(oi.Name, short.Parse(oi.Data));
                    else if (t == typeof(int))
                        SetDataFromName(oi.Name, int.Parse(oi.Data));
                    else if (t == typeof(long))
                        SetDataFromName(oi.Name, long.Parse(oi.Data));
                    else
                        SetDataFromName(oi.Name, oi.Data);
                }
                else if (t == typeof(string))
                {
                    // String data is stored as the parsed text.
                    SetDataFromName(oi.Name, oi.Data);
                }
                else 
                {
                    // Non-primitive types are kept as text. The caller must convert them if
                    // needed.
                    SetDataFromName(oi.Name, oi.Data);
                }
            }
        }
        #region Object Methods
        /// <summary>
        /// Gets a string based representation of this Packet.
        /// </summary>
        /// <returns>The String containing this Packet.</returns>
        public override string ToString()
        {
            // Refresh first, so the text reflects the current maps and not an earlier snapshot.
            Refresh();
            StringBuilder sb = new StringBuilder();
            foreach (ObjectItem itm in m_strData)
            {
                // Arguments are written as name, type, marker, data, so "{3}" comes before "{2}".
                // For example, key "n" with int 5 gives "n<System.Int32>P=5;".
                sb.AppendFormat("{0}<{1}>{3}={2};\n", itm.Name, itm.Type, itm.Data.Replace("\\","\\\\"), itm.IsComm ? "C" : "P");
            }
            return sb.ToString();
        }

        /// <summary>
        /// Gets a string representation of this Packet with GUID paths appended to objects.
        /// </summary>
        /// <returns>A string representation of this packet.</returns>
        public virtual string ToStringAddGUIDPaths()
        {
            Refresh();
            StringBuilder sb = new StringBuilder();
            foreach (ObjectItem itm in m_strData)
            {
                if (itm.IsComm)
                {
                    // Object items carry their current name path after '@'. Data is XML-escaped
                    // here, unlike in ToString.
                    sb.AppendFormat("{0}<{1}@{2}>={3};\n", itm.Name, itm.Type, itm.Comm.Reference.GetCurrentNamePath(),
                        StringUtilities.EscapeXML(itm.Data));
                }
                else
                {
                    sb.AppendFormat("{0}<{1}>={2};\n", itm.Name, itm.Type, StringUtilities.EscapeXML(itm.Data));
                }
            }
            return sb.ToString();
        }

        /// <summary>
        /// Gets a string representation of this Packet using cached keys for objects.
        /// </summary>
        /// <returns>A string representation of this Packet.</returns>
        public virtual string ToStringUseCacheKeys()
        {
            Refresh();
            StringBuilder sb = new StringBuilder();
            foreach (ObjectItem itm in m_strData)
            {
                if (itm.IsComm)
                {
                    // GUID objects are written with their cache key for the current context
                    // instead of their path.
                    if (itm.Comm.Reference is IGuidComm)     
                    {
                        sb.AppendFormat("{0}<{1},{2}>={3}\n", itm.Name, itm.Type, 
                            itm.Comm.Reference.GetCurrentNamePath(),
                            StringUtilities.EscapeXML(((IGuidComm)itm.Comm.Reference).GetCacheKey(itm.Comm.Reference.CurrentContext)));
                    }
                    else
                    {
                        string suffix ="";
                        // Atom values and atom lists append their current value as "=value". Other
                        // objects get no value part.
                        if (itm.Comm.Reference is IAtomComm)
                            suffix = "=" + (itm.Comm.Reference as IAtomComm).ValueAsString();
                        else if (itm.Comm.Reference is IAtomList)
                            suffix = "=" + StringUtilities.ConvertObjectToString((itm.Comm.Reference as IAtomList).RawValues);
                        

                        // These object lines end without ';', unlike the data lines.
                        sb.AppendFormat("{0}<{1},{2}>{3}\n", itm.Name, itm.Type, 
                            itm.Comm.Reference.GetCurrentNamePath(),
                            StringUtilities.EscapeXML(suffix));
                    }
                }
                else
                {
                    sb.AppendFormat("{0}<{1}>={2};\n", itm.Name, itm.Type, StringUtilities.EscapeXML(itm.Data));
                }
            }
            return sb.ToString();
        }

        /// <summary>
        /// Parses a string formatted with {name}<{type}>{C|P}={data};\n ... to load a Packet with objects
        /// </summary>
        /// <param name="data">A string containing a packet representation.</param>
        public virtual void FromString(string data)
        {
            m_strData.Clear();
            // A line is read only if it has the form name<type>C=data; or name<type>P=data;,
            // ending in ';'. The type part may hold only letters and dots. Lines that do not fit
            // are skipped without error.
            Regex rx = new Regex(@"^(.+)\<([.A-Za-z]+)\>(C|P)=(.+);$", RegexOptions.Compiled);
            // ToString ends each item with "\n", so splitting on it gives one item per piece. The
            // empty piece after the last newline does not match and is dropped.
            string[] splits = data.Split('\n');
            foreach (string line in splits)
            {
                MatchCollection matches = rx.Matches(line);
                // The ^ and $ anchors allow at most one match per line, so a count of one means
                // the line parsed.
                if (matches.Count == 1)
                {
                    Match match = matches[0];
                    ObjectItem oi = new ObjectItem();
                    oi.Name = match.Groups[1].Value;
                    oi.Type = match.Groups[2].Value;
                    // Only "C" marks an object reference. Everything else is plain data resolved
                    // by type in Rebuild.
                    oi.IsComm = match.Groups[3].Value == "C";
                    oi.Data = match.Groups[4].Value;
                    m_strData.Add(oi);
                }
            }
            // Rebuild replaces all current maps with the parsed items, so whatever the packet held
            // before is discarded.
            Rebuild();
        }
        #endregion
        #endregion
        #region protected methods
        string getCacheString(IGuidComm guid)
        {
            StringBuilder sb = new StringBuilder();
            string cacheKey = guid.GetCacheKey(guid.CurrentContext);
            // The output has the form <cacheKey@object>, where the second part is the object's
            // ToString text.
            sb.AppendFormat("<{0}@{1}>", cacheKey, guid);
            return sb.ToString();
        }
        #endregion
        #endregion
    }
}

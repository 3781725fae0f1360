/*
 * Resolves comm objects from path strings against a context through one lazily created shared
 * instance. UnscriptedPathSearch splits a path on '/' and walks it segment by segment, moving a
 * current container through GUIDs, index ranges, child names, Name=Value filters and navigation
 * tokens, then keeps only results that pass CanBeUsedInSearchResult. Paths starting with "X" go
 * instead to HybridXPathSearch, which resolves the first segment with GetComponent and runs an
 * XPath built over nested Comm elements on a document. A separate reflection group pairs parent
 * and children properties by the names on SideParent and SideChildren attributes, and
 * GetSideHierarchies uses those pairs to find the top-level members of each hierarchy.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Base;
using System.Text.RegularExpressions;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using System.Reflection;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Atoms;
using System.Linq;

namespace Welvoro.Comm.Singletons
{
    public class SearchManager
    {
        /// <summary>
        /// Marked volatile so that a thread reading the field outside the lock in Instance sees
        /// either null or a fully constructed object.
        /// </summary>
        private static volatile SearchManager m_instance;
        private static object syncRoot = new Object();

        public static SearchManager Instance
        {
            get
            {
                if (m_instance == null)
                {
                    lock (syncRoot)
                    {
                        // Checked again inside the lock because two threads can both pass the
                        // outer null test; only the first to enter creates the instance.
                        if (m_instance == null)
                        {
                            m_instance = new SearchManager();
                        }
                    }
                }
                return m_instance;
            }
        }

        private SearchManager()
        {
        }

        public IGuidComm GetGuidById(String guid, ICommContext context)
        {
            return GetGuidById<IGuidComm>(guid, context);
        }

        public T GetGuidById<T>(String guid, ICommContext context)
            where T : IGuidComm
        {
            // A GUID that is not found or a comm of another type both yield default(T), which is
            // null for reference types.
            IGuidComm comm = GuidComm.GetComm(guid, context);
            if (comm != null && comm is T)
                return (T)comm;
            return default(T);
        }

        public IGuidComm GetGuidByNameValues(List<string> names, List<string> values, ICommContext context)
        {
            return GetGuidByNameValues<IGuidComm>(names, values, context);
        }

        public T GetGuidByNameValues<T>(List<string> names, List<string> values, ICommContext context)
            where T : IGuidComm
        {
            return default(T);
        }

        public T GetCommByXPath<T>(string path, ICommContext context)
            where T : ICommBase
        {
            return default(T);
        }

        public ICommBase GetCommByGuidPath(string path, ICommContext context)
        {
            return GetCommByGuidPath<ICommBase>(path, context);
        }

        /// <summary>
        /// GUID/{"UI/A3536671-56A6-49D7-BB0B-657D3EBF17D4[*ValueNames:ButtonText][ButtonText=ActiveCustom]"}/Values/Value
        /// </summary>
        public T GetCommByGuidPath<T>(string path, ICommContext context)
            where T : ICommBase
        {
            // get the item
            List<ICommBase> comms = UnscriptedPathSearch(path, context);
            // Only the first match is returned, and the cast throws InvalidCastException if that
            // match is not a T.
            if (comms.Count > 0)
                return (T)comms[0];

            // default setting is null
            return default(T);
        }

        public T GetObjectByXPath<T>(string path, ICommContext context)
        {
            return default(T);
        }

        public List<T> GetGuidsByNameValues<T>(List<string> names, List<string> values, ICommContext context)
            where T : IGuidComm
        {
            return new List<T>();
        }

        public List<T> GetCommsByXPath<T>(string path, ICommContext context)
            where T : ICommBase
        {
            return new List<T>();
        }

        public List<T> GetObjectsByXPath<T>(string path, ICommContext context)
        {
            return new List<T>();
        }

        /// <summary>
        /// For each public property, a SideChildren attribute stores it as Second and a SideParent
        /// attribute stores it as First, both keyed by the attribute's Name. For example, Owner
        /// with SideParent("Menu") and Items with SideChildren("Menu") give "Menu" -&gt; (Owner,
        /// Items). A side with no property stays null. Only the first attribute of each kind is
        /// read, inherited attributes are ignored, and a property carrying both kinds counts only
        /// as children because of the continue.
        /// </summary>
        public Dictionary<string, CBPair<PropertyInfo, PropertyInfo>> GetSideProperties(Type type)
        {
            PropertyInfo[] infos = type.GetProperties();
            Dictionary<string, CBPair<PropertyInfo, PropertyInfo>> result = new Dictionary<string, CBPair<PropertyInfo, PropertyInfo>>();
            for (int i = 0; i < infos.Length; i++)
            {
                SideChildrenAttribute[] child_attr = infos[i].GetCustomAttributes(typeof(SideChildrenAttribute), false) as SideChildrenAttribute[];
                if (child_attr.Length > 0)
                {
                    SideChildrenAttribute attr = child_attr[0];
                    // The first property seen for a name creates the pair; a later one for the
                    // same name fills in the other side, and a second property of the same side
                    // overwrites the earlier one.
                    if (!result.ContainsKey(attr.Name))
                    {
                        CBPair<PropertyInfo, PropertyInfo> info = new CBPair<PropertyInfo, PropertyInfo>(null, infos[i]);
                        result[attr.Name] = info;
                    }
                    else
                    {
                        CBPair<PropertyInfo, PropertyInfo> info = result[attr.Name];
                        info.Second = infos[i];
                        result[attr.Name] = info;
                    }
                    continue;
                }
                SideParentAttribute[] parent_attr = infos[i].GetCustomAttributes(typeof(SideParentAttribute), false) as SideParentAttribute[];
                if (parent_attr.Length > 0)
                {
                    SideParentAttribute attr = parent_attr[0];
                    if (!result.ContainsKey(attr.Name))
                    {
                        CBPair<PropertyInfo, PropertyInfo> info = new CBPair<PropertyInfo, PropertyInfo>(infos[i], null);
                        result[attr.Name] = info;
                    }
                    else
                    {
                        CBPair<PropertyInfo, PropertyInfo> info = result[attr.Name];
                        info.First = infos[i];
                        result[attr.Name] = info;
                    }
                    continue;
                }
            }
            return result;
        }

        /// <summary>
        /// Reads the parent property of the named pair from comm. Returns an empty string when the
        /// name is absent or the value is not a string, null included. The pair's First must be
        /// set, since GetValue is called on it directly.
        /// </summary>
        public string GetParentSideHierarchy<T>(Dictionary<string, CBPair<PropertyInfo, PropertyInfo>> info, T comm, string name)
            where T : IGuidComm, ISideHierarchy
        {
            if (info.ContainsKey(name))
            {
                object value = info[name].First.GetValue(comm, null);
                if (value is string)
                    return (string)value;
            }
            return string.Empty;
        }

        /// <summary>
        /// A List&lt;string&gt; value is returned as the same list object, so changes to it reach
        /// the comm's property. A string value is split by StringUtilities.SplitByComma, and any
        /// other value gives a new empty list.
        /// </summary>
        public List<string> GetChildrenSideHierarchy<T>(Dictionary<string, CBPair<PropertyInfo, PropertyInfo>> info, T comm, string name)
            where T : IGuidComm, ISideHierarchy
        {
            if (info.ContainsKey(name))
            {
                object value = info[name].Second.GetValue(comm, null);
                if (value is List<string>)
                    return (List<string>)value;
                if (value is string)
                    return StringUtilities.SplitByComma((string)value);
            }
            return new List<string>();
        }

        public Dictionary<CBPair<string, T>, CBPair<PropertyInfo, PropertyInfo>> GetSideHierarchies<T>(IContainerComm root, ICommContext context)
            where T : IGuidComm, ISideHierarchy
        {
            return GetSideHierarchies<T>(root, true, context);
        }

        /// <summary>
        /// With recurse, every descendant of type T is scanned, and each (hierarchy name, comm) key
        /// whose parent property is empty is kept as a top-level entry. Without recurse, root
        /// itself is used if it is a T and all its hierarchy names are returned unfiltered.
        /// Otherwise the result is empty.
        /// </summary>
        public Dictionary<CBPair<string, T>, CBPair<PropertyInfo, PropertyInfo>> GetSideHierarchies<T>(IContainerComm root, bool recurse, ICommContext context)
            where T : IGuidComm, ISideHierarchy
        {
            Dictionary<CBPair<string, T>, bool> top_level = new Dictionary<CBPair<string, T>, bool>();
            Dictionary<CBPair<string, T>, Dictionary<string, CBPair<PropertyInfo, PropertyInfo>>> temp = new Dictionary<CBPair<string, T>, Dictionary<string, CBPair<PropertyInfo, PropertyInfo>>>();
            Dictionary<CBPair<string, T>, CBPair<PropertyInfo, PropertyInfo>> result = new Dictionary<CBPair<string, T>, CBPair<PropertyInfo, PropertyInfo>>();

            if (recurse)
            {
                List<T> comms = root.GetCommChildren<T>(true);
                for (int i = 0; i < comms.Count; i++)
                {
                    T comm = comms[i];
                    Dictionary<string, CBPair<PropertyInfo, PropertyInfo>> prop_info = GetSideProperties(comm.GetType());
                    foreach (string name in prop_info.Keys)
                    {
                        CBPair<string, T> hent_item = new CBPair<string, T>(name, comm);
                        // temp keeps the full property map per key so that the second pass can
                        // pick out the pair for the key's own name.
                        temp[hent_item] = prop_info;
                        if (!top_level.ContainsKey(hent_item))
                        {
                            top_level[hent_item] = false;
                        }
                        // An empty or non-string parent value marks this comm as the root of that
                        // named hierarchy.
                        if (string.IsNullOrEmpty(GetParentSideHierarchy<T>(prop_info, comm, name)))
                        {
                            top_level[hent_item] = true;
                        }
                    }
                }
                foreach (CBPair<string, T> hent_item in top_level.Keys)
                {
                    if (top_level[hent_item])
                    {
                        // hent_item.First is the hierarchy name, so this selects that name's
                        // property pair from the map stored for the comm.
                        result[hent_item] = temp[hent_item][hent_item.First];
                    }
                }
            }
            else if (root is T)
            {
                T comm = (T)root;
                Dictionary<string, CBPair<PropertyInfo, PropertyInfo>> prop_info = GetSideProperties(comm.GetType());
                foreach (string name in prop_info.Keys)
                {
                    CBPair<string, T> hent_item = new CBPair<string, T>(name, comm);
                    result[hent_item] = prop_info[name];
                }
            }

            return result;
        }

        /// <summary>
        /// An empty component walks Parent links to the topmost ancestor, ".." gives the direct
        /// parent (null at the root) and "." the comm itself. Any other text returns null, which
        /// callers take as "not a navigation token" and then try a child lookup.
        /// </summary>
        public virtual ICommBase GetFromNavigationComponent(ICommBase comm, string component)
        {
            if (string.IsNullOrEmpty(component))
            {
                ICommBase cur = comm;
                IContainerComm parent = comm.Parent;
                while (parent != null)
                {
                    cur = parent;
                    parent = parent.Parent;
                }
                return cur; // root/application
            }
            else if (component == "..")
            {
                return comm.Parent;
            }
            else if (component == ".")
            {
                return comm;
            }
            return null;
        }

        public virtual List<ICommBase> SpliceContainer(IContainerComm container, string splice)
        {
            // The slice text is the part between the brackets, e.g. "1:3", ":-2", "2:" or "4".
            // With more than one colon none of the branches match, and the whole container is
            // taken.
            string[] split = splice.Split(':');
            int num_comms = container.Count;

            int low_end = 0, high_end = num_comms; // splice index

            // An empty string also splits into one empty element, skips this branch and keeps the
            // full range 0..count.
            if (split.Length == 1 && split[0].Length > 0)
            {
                int low_value = Int32.Parse(split[0]);
                // A single negative index counts from the end, so with 5 children "-1" gives 4;
                // the lookup at that position is not range-checked here.
                low_end = low_value >= 0 ? low_value : num_comms + low_value;
                high_end = low_end;
            }
            else if (split.Length == 2)
            {
                if (String.IsNullOrEmpty(split[0]))
                {
                    int high_value = String.IsNullOrEmpty(split[1]) ? num_comms : Int32.Parse(split[1]);
                    // A negative bound here counts from the end: with 10 children, ":-2"
                    // gives a high end of 10 + (-2) = 8.
                    high_end = high_value >= 0 ? high_value : num_comms + high_value;

                }
                else if (String.IsNullOrEmpty(split[1]))
                {
                    int low_value = Int32.Parse(split[0]);
                    low_end = low_value >= 0 ? low_value : num_comms + low_value;
                }
                else
                {
                    int low_value = Int32.Parse(split[0]);
                    // With both bounds given, a negative value also counts from the end: with 10
                    // children, "-2:" and "-2:10" both start at 8.
                    low_end = low_value >= 0 ? low_value : num_comms + low_value;
                    int high_value = Int32.Parse(split[1]);
                    high_end = high_value >= 0 ? high_value : num_comms + high_value;
                }
            }
            List<ICommBase> comms = new List<ICommBase>();
            // Equal bounds return exactly one child: "2" or "2:2" on five children both give
            // container[2], not an empty list.
            if (low_end == high_end)
            {
                comms.Add(container[low_end]);
            }
            else if (low_end < high_end && low_end <= num_comms - 1)
            {
                for (int i = low_end; i < num_comms && i < high_end; i++)
                {
                    comms.Add(container[i]);
                }
            }
            return comms;
        }

        public virtual List<ICommBase> PathSearch(string path, ICommContext context, bool debug)
        {
            return PathSearch(path, context);
        }

        public virtual List<ICommBase> PathSearch(string path, ICommContext context)
        {
            return PathComm.FindObjects(path, context);
        }

        public virtual List<ICommBase> UnscriptedPathSearch(string path, ICommContext context)
        {
            // Any path whose first character is an uppercase X is treated as a hybrid XPath, with
            // the X removed before passing it on.
            if (path.StartsWith("X"))
            {
                return SearchManager.Instance.HybridXPathSearch(path.Substring(1), context);
            }

            List<ICommBase> result = new List<ICommBase>();

            // A leading '/' produces an empty first segment, which the empty-part check below
            // skips.
            string[] subs = path.Split(new char[] { '/' });
            // The container reached so far. It stays null until a GUID, a known name or a
            // navigation step supplies one.
            IContainerComm parent = null;

            for (int i = 0; i < subs.Length; i++)
            {
                string part = subs[i];
                // A leading "Name=Value" filter applies to the children of the current node.
                if (parent == null && i < 2 && context.CurrentNode is IContainerComm && Regex.IsMatch(part, "^[-A-Za-z0-9_ ]+=.*$"))
                {
                    parent = (IContainerComm)context.CurrentNode;
                }
                // Empty segments from "//" or a trailing '/' are skipped without changing the
                // current container.
                if (String.IsNullOrEmpty(part))
                {
                    continue;
                }
                // known GUID
                else if (GuidPath.IsValidGuid(part))
                {
                    // A GUID segment jumps straight to that comm wherever it appears in the path,
                    // replacing the container reached so far.
                    parent = GuidComm.GetComm(part, context);
                }
                // index range [##:##]
                else if (Regex.IsMatch(part, "^\\[(\\-?[0-9]+)?:?(\\-?[0-9]+)?\\]$") && parent != null)
                {
                    // The brackets are stripped before slicing. Only a single-element result that
                    // is an IGuidComm becomes the new container, so a multi-element range such as
                    // "[0:3]" changes nothing and adds nothing to the result.
                    List<ICommBase> rollUp = SpliceContainer(parent, part.Substring(1, part.Length - 2));
                    if (rollUp.Count == 1 && rollUp[0] is IGuidComm)
                        parent = (IGuidComm)rollUp[0];
                }
                // Children of Unknown GUIDS
                else if (parent != null && Regex.IsMatch(part, "^[-A-Za-z0-9_ ]+$") && parent[part] != null)
                {
                    ICommBase item = parent[part];
                    if (item is IContainerComm && i != subs.Length - 1)
                    {
                        parent = (IContainerComm)item;
                    }
                    else if (item != null)
                    {
                        result.Add(item);
                    }
                }
                // "Value=Batch GSX04"
                else if (parent != null && Regex.IsMatch(part, "^[-A-Za-z0-9_ ]+=.*$"))
                {
                    string prop_name = part.Substring(0, part.IndexOf('='));
                    // The value may be written in quotes, as in Name='MyInt'.
                    string prop_value = part.Substring(part.IndexOf('=') + 1).Trim('\'', '"');

                    // Each child is matched on the string form of the named property. When more
                    // segments follow, the first matching container becomes the new parent and the
                    // scan stops. Otherwise every match is collected, e.g. "Value=Batch GSX04" as
                    // the last segment returns all children whose Value reads "Batch GSX04".
                    foreach (ICommBase child in parent)
                    {
                        if (child.GetNames().Contains(prop_name) && child.GetProperty(prop_name).ToString() == prop_value)
                        {
                            if (child is IContainerComm && i + 1 < subs.Length)
                            {
                                parent = (IContainerComm)child;
                                break;
                            }
                            else
                            {
                                result.Add(child);
                            }
                        }
                    }
                }
                else if (parent == null && i < 2)
                {
                    if (part == context.CurrentApplication.Name)
                    {
                        parent = context.CurrentApplication;
                    }
                    else if (context.CurrentPackage != null && part == context.CurrentPackage.Name)
                    {
                        parent = context.CurrentPackage;
                    }
                    else if (context.CurrentDocument != null && part == context.CurrentDocument.Name)
                    {
                        parent = context.CurrentDocument;
                    }
                    else if (context.CurrentNode != null)
                    {
                        ICommBase navigation = GetFromNavigationComponent(context.CurrentNode, part);
                        if (navigation == null && context.CurrentNode is IContainerComm)
                        {
                            navigation = ((IContainerComm)context.CurrentNode)[part];
                        }

                        if (navigation != null)
                        {
                            if (navigation is IContainerComm)
                                parent = (IContainerComm)navigation;
                            else
                                result.Add(navigation);
                        }
                    }
                }
                else
                {
                    // Once a container is known, ".", ".." and "" are honoured before a child
                    // lookup. A name with no matching child clears parent, so the final fallback
                    // cannot return a container reached earlier.
                    ICommBase navigation = GetFromNavigationComponent(parent, part);
                    if (navigation == null)
                    {
                        if (parent != null)
                        {
                            ICommBase item = parent[part];
                            if (item is IContainerComm)
                            {
                                parent = (IContainerComm)item;
                            }
                            else if (item != null)
                            {
                                result.Add(item);

                            }
                            else
                            {
                                parent = null;
                            }
                        }
                    }
                    else if (navigation is IContainerComm)
                        parent = (IContainerComm)navigation;
                    else
                        result.Add(navigation);
                }
            }
            // When nothing was collected, the last container reached is itself the answer.
            // Otherwise the collected items are filtered, and if the container also fails its
            // check the result stays empty.
            if (result.Count == 0 && parent != null && parent.CanBeUsedInSearchResult(context))
            {
                result.Add(parent);
            }
            else
            {
                List<ICommBase> temp = new List<ICommBase>();
                for (int i = 0; i < result.Count; i++)
                {
                    if (result[i].CanBeUsedInSearchResult(context))
                    {
                        temp.Add(result[i]);
                    }
                }
                result = temp;
            }
            return result;
        }

        /// <summary>
        /// Special Object Context with GUID Comm which resolves Application, Package, Document, Node
        /// </summary>
        public virtual ICommBase GetComponent(string component, ICommContext context)
        {
            if (String.IsNullOrEmpty(component))
            {
                return context.CurrentDocument;
            }
            else if (component == "P")
            {
                return context.CurrentPackage;
            }
            else if (component == "A")
            {
                return context.CurrentApplication;
            }
            else if (GuidPath.IsValidGuid(component))
            {
                return GuidComm.GetComm(component, context);
            }
            else if( context.GetObject( component ) != null )
            {
                return context.GetObject(component);
            }
            return GetFromNavigationComponent(context.CurrentNode, component);
        }

        public virtual List<ICommBase> HybridXPathSearch( string path, ICommContext context )
        {
            List<ICommBase> result = new List<ICommBase>();
            // The "X" has already been removed, so "X/Values/2" arrives as "/Values/2" and the
            // empty first part selects the current document.
            List<string> parts = path.Split('/').ToList();

            /*  0: Document/Application/Restricted/A3536671-56A6-49D7-BB0B-657D3EBF17D4
             *  1: Values
             *  2: Value                
             * X/C1/A3536671-56A6-49D7-BB0B-657D3EBF17D4/Values/Value[@Name="IsVisible"]
             */
            if (parts.Count == 0 ) return result;
            ICommBase start = this.GetComponent( parts[0], context );
            if (start == null) return result;

            // Only a document can run the query; any other starting comm gives an empty list.
            if( !( start is IDocumentComm ) ) return result;
            IDocumentComm doc = (IDocumentComm)start;

            string xpath = "/Comm";
            // Each later segment adds one nested "/Comms/Comm" step with the segment as its
            // predicate. For example, "/Values/2" becomes
            // "/Comm/Comms/Comm[Values]/Comms/Comm[position()=2]". An empty segment adds the step
            // without a predicate.
            for( int i = 1; i < parts.Count; i++ )            
            {
                string part = parts[i];
                if (i > 0)
                    xpath += "/Comms/Comm";

                if (!String.IsNullOrEmpty(part))
                {
                    int index = 0;
                    // A purely numeric segment is turned into a position() test, so "2" selects
                    // the second Comm at that level rather than being read as an element name.
                    if (int.TryParse(part, out index))
                        part = String.Format("position()={0}", index);
                    xpath += "[" + part + "]";
                }
            }

            if (!String.IsNullOrEmpty(xpath))
                result = doc.GetChildrenByPath( xpath );
            
            return result;
        }
    }
}

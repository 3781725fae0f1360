/*
 * Loads unit conversion tables from an XML document and answers queries about quantities, unit
 * systems, unit names, per-user unit spellings and numeric conversions. The shared instance starts
 * with empty tables, and no lookup finds data until one of the Reload methods has run. Each reload
 * rewrites the per-quantity tables under syncRoot. Conversion uses a factor and an offset per
 * value entry, relative to its unit element's Name, and retries once through the alias map that
 * SameAs equivalences fill. When nothing matches, most queries return the input unchanged or an
 * empty result.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml;
using System.IO;
using Welvoro.Comm.Base;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Singletons
{
    public sealed class UnitsManager
    {
        #region member variables

        /// <summary>
        /// Per quantity Name, keyed by a triplet of the unit element's Name, System and Categories
        /// attributes, maps each value entry's Units text to the factor that multiplies it into the
        /// unit element's Name unit. Factor defaults to 1.0.
        /// </summary>
        private Dictionary<string, Dictionary<CBTriplet<string, string, string>, Dictionary<string, double>>> m_unitFactor;
        /// <summary>
        /// Same shape as m_unitFactor. The offset is added to a value before its factor is applied,
        /// and defaults to 0.0.
        /// </summary>
        private Dictionary<string, Dictionary<CBTriplet<string, string, string>, Dictionary<string, double>>> m_unitOffset;
        /// <summary>
        /// Same shape. Maps each entry's units to its System child text, or to the empty string
        /// when there is none. GetQuantityUnits matches against it.
        /// </summary>
        private Dictionary<string, Dictionary<CBTriplet<string, string, string>, Dictionary<string, string>>> m_unitSystem;
        /// <summary>
        /// Same shape. Maps each entry's units to the entry's own Categories attribute, or to the
        /// empty string, and GetUnits filters inner units by it.
        /// </summary>
        private Dictionary<string, Dictionary<CBTriplet<string, string, string>, Dictionary<string, string>>> m_unitCategories;
        /// <summary>
        /// Maps quantity to a triplet of unit Name, unit System and the value entry's category (not
        /// the unit element's), then to a units string, then to user name and UnitUser. Each
        /// equivalence is stored twice: a forward entry under the entry's units and a reversed one
        /// under the equivalent units.
        /// </summary>
        private Dictionary<string, Dictionary<CBTriplet<string, string, string>, Dictionary<string, Dictionary<string, UnitUser>>>> m_unitUsers;
        /// <summary>
        /// Maps quantity Name to DisplayName. Its keys are the list GetQuantities returns.
        /// </summary>
        private Dictionary<string, string> m_quantityNames;
        /// <summary>
        /// Maps quantity Name to its Categories attribute split on commas.
        /// GetQuantityDisplayNames(category) matches whole list items.
        /// </summary>
        private Dictionary<string, List<string>> m_quantityCategories;
        /// <summary>
        /// Systems entries as (element text, DisplayName, Categories), in document order.
        /// </summary>
        private List<CBTriplet<string, string, string>> m_unitSystems;
        /// <summary>
        /// Maps quantity Name to whether it is relative. The four-argument ConvertDouble passes
        /// this as noOffset.
        /// </summary>
        private Dictionary<string, bool> m_quantityRelative;
        private Dictionary<string, string> m_unitSystemNames;
        /// <summary>
        /// Used as a set of named User entries, and its values are only ever the empty string.
        /// Anonymous equivalences are not added, so GetUnitsRepresentation can only match named
        /// users.
        /// </summary>
        private Dictionary<string, string> m_availableUnitUserNames;
        /// <summary>
        /// Maps (quantity, equivalent units) to the local units of the entry that declared the
        /// equivalence. GetLocalUnits reads it during the conversion fallback.
        /// </summary>
        private Dictionary<CBPair<string, string>, string> m_localUnits;
        private List<string> m_categories;

        /// <summary>
        /// Volatile, so a thread that sees a non-null reference in the unlocked check also sees the
        /// constructed tables.
        /// </summary>
        private static volatile UnitsManager m_instance;
        /// <summary>
        /// Guards instance creation and ReloadUnitsFromXmlDoc, so two reloads never interleave.
        /// </summary>
        private static object syncRoot = new object();

        #endregion

        #region properties

        public static UnitsManager Instance
        {
            get
            {
                // Double-checked locking. The outer test skips the lock once the instance exists,
                // and the inner one stops two threads that both saw null from building two
                // instances.
                if (m_instance == null)
                {
                    lock (syncRoot)
                    {
                        if (m_instance == null)
                            m_instance = new UnitsManager();
                    }
                }
                return m_instance;
            }
        }

        #endregion

        #region constructors

        /// <summary>
        /// Only allocates empty tables. Nothing is loaded until ReloadUnitsFromResource,
        /// ReloadUnitsFromStream or ReloadUnitsFromXmlDoc is called.
        /// </summary>
        private UnitsManager()
        {
            m_unitFactor = new Dictionary<string, Dictionary<CBTriplet<string, string, string>, Dictionary<string, double>>>();
            m_unitOffset = new Dictionary<string, Dictionary<CBTriplet<string, string, string>, Dictionary<string, double>>>();
            m_unitSystem = new Dictionary<string, Dictionary<CBTriplet<string, string, string>, Dictionary<string, string>>>();
            m_unitCategories = new Dictionary<string, Dictionary<CBTriplet<string, string, string>, Dictionary<string, string>>>();
            m_quantityNames = new Dictionary<string, string>();
            m_unitSystemNames = new Dictionary<string, string>();
            m_unitSystems = new List<CBTriplet<string, string, string>>();
            m_categories = new List<string>();
            m_quantityCategories = new Dictionary<string, List<string>>();
            m_quantityRelative = new Dictionary<string, bool>();
            m_availableUnitUserNames = new Dictionary<string, string>();
            m_unitUsers = new Dictionary<string, Dictionary<CBTriplet<string, string, string>, Dictionary<string, Dictionary<string, UnitUser>>>>();
            m_localUnits = new Dictionary<CBPair<string, string>, string>();
        }

        #endregion

        #region methods

        /// <summary>
        /// Rebuilds the tables from a document whose root children are either a "Systems" element
        /// or quantity elements with Name and DisplayName. Only some tables are cleared here.
        /// Relative flags, aliases and local units keep entries from earlier loads, and later values
        /// overwrite them.
        /// </summary>
        public void ReloadUnitsFromXmlDoc(XmlDocument doc)
        {
            // Factors and offsets are parsed with this provider rather than the current culture,
            // so the decimal separator in the XML must match it.
            NumberFormatInfo numberProvider = Config.Instance.NumberProvider;
            lock (syncRoot)
            {
                // m_unitCategories is not among these. Its entries are replaced only for
                // quantities present in the new document.
                m_unitFactor.Clear();
                m_unitOffset.Clear();
                m_quantityNames.Clear();
                m_quantityCategories.Clear();
                m_unitSystem.Clear();
                m_unitSystems.Clear();
                foreach (XmlNode quantityNode in doc.DocumentElement.ChildNodes)
                {
                    // A Systems element is consumed whole. Each child must carry DisplayName and
                    // Categories attributes, or reading .Value throws NullReferenceException, and
                    // its text becomes the system name.
                    if (quantityNode.Name == "Systems")
                    {
                        foreach (XmlNode child in quantityNode.ChildNodes)
                        {
                            string displayName = child.Attributes["DisplayName"].Value;
                            string cat = child.Attributes["Categories"].Value;
                            m_unitSystems.Add(new CBTriplet<string, string, string>(child.InnerText, displayName, cat));
                        }

                        // Skips the quantity handling below, so the Systems element is never read
                        // as a quantity.
                        continue;
                    }

                    var displayNameAttribute = quantityNode.Attributes["DisplayName"];
                    var nameAttribute = quantityNode.Attributes["Name"];

                    // Root children lacking Name or DisplayName are ignored without error.
                    if (nameAttribute != null && displayNameAttribute != null)
                    {
                        // Fresh per-quantity tables are assigned under the quantity Name. A
                        // repeated Name later in the same document therefore replaces the earlier
                        // one's factors, offsets, systems and categories.
                        Dictionary<CBTriplet<string, string, string>, Dictionary<string, double>> unitFactory =
                            new Dictionary<CBTriplet<string, string, string>, Dictionary<string, double>>();
                        Dictionary<CBTriplet<string, string, string>, Dictionary<string, double>> unitOffset =
                            new Dictionary<CBTriplet<string, string, string>, Dictionary<string, double>>();
                        Dictionary<CBTriplet<string, string, string>, Dictionary<string, string>> unitSystem =
                            new Dictionary<CBTriplet<string, string, string>, Dictionary<string, string>>();
                        Dictionary<CBTriplet<string, string, string>, Dictionary<string, string>> unitCategory =
                            new Dictionary<CBTriplet<string, string, string>, Dictionary<string, string>>();

                        // Categories is required on a quantity, since its Value is read directly.
                        // IsRelative is optional.
                        var catAttrib = quantityNode.Attributes["Categories"];
                        var relAttrib = quantityNode.Attributes["IsRelative"];
                        var newDictKey = nameAttribute.Value;
                        m_quantityNames[newDictKey] = displayNameAttribute.Value;
                        m_quantityCategories[newDictKey] = StringUtilities.SplitByComma(catAttrib.Value);
                        m_unitFactor[newDictKey] = unitFactory;
                        m_unitOffset[newDictKey] = unitOffset;
                        m_unitSystem[newDictKey] = unitSystem;
                        m_unitCategories[newDictKey] = unitCategory;
                        // Only the attribute's presence counts: IsRelative="false" still marks the
                        // quantity relative.
                        m_quantityRelative[newDictKey] = relAttrib != null;
                        // Children with a Name attribute are unit elements. Their Name is the base
                        // unit of the key, and they must also carry System and Categories.
                        foreach (XmlNode unitNode in quantityNode.ChildNodes)
                        {
                            var unitAttrib = unitNode.Attributes["Name"];
                            if (unitAttrib != null)
                            {
                                var cat2Attrib = unitNode.Attributes["Categories"];
                                var sysAttrib = unitNode.Attributes["System"];
                                Dictionary<string, double> unitFactors = new Dictionary<string, double>();
                                // Each table gets its own triplet with identical parts.
                                // ConvertDoubleAndValidate and GetQuantityUnits index the offset,
                                // system and category tables with keys enumerated from
                                // m_unitFactor, so all four must be filled in step.
                                unitFactory[new CBTriplet<string, string, string>(unitAttrib.Value, sysAttrib.Value, cat2Attrib.Value)] = unitFactors;

                                Dictionary<string, double> unitOffsets = new Dictionary<string, double>();
                                unitOffset[new CBTriplet<string, string, string>(unitAttrib.Value, sysAttrib.Value, cat2Attrib.Value)] = unitOffsets;

                                Dictionary<string, string> unitsSystems = new Dictionary<string, string>();
                                unitSystem[new CBTriplet<string, string, string>(unitAttrib.Value, sysAttrib.Value, cat2Attrib.Value)] = unitsSystems;

                                Dictionary<string, string> unitsCategories = new Dictionary<string, string>();
                                unitCategory[new CBTriplet<string, string, string>(unitAttrib.Value, sysAttrib.Value, cat2Attrib.Value)] = unitsCategories;

                                // Every child of a unit element is a value entry describing one
                                // unit in terms of the unit element's unit. Missing parts default
                                // to factor 1.0, offset 0.0, and empty units, system and category.
                                foreach (XmlNode valueNode in unitNode.ChildNodes)
                                {
                                    double newFactValue = 1.0;
                                    double newOffValue = 0.0;
                                    string un = string.Empty;
                                    string sys = string.Empty;
                                    string cat_ = string.Empty;
                                    if (valueNode.Attributes["Categories"] != null)
                                    {
                                        cat_ = valueNode.Attributes["Categories"].Value;
                                    }

                                    // A bare name in SelectSingleNode selects the first direct
                                    // child element with that name.
                                    XmlNode offsetNode = valueNode.SelectSingleNode("Offset");
                                    if (offsetNode != null)
                                    {
                                        // Double.Parse throws FormatException on text the provider
                                        // cannot read. That aborts the reload part way, after the
                                        // tables above were already cleared.
                                        newOffValue = Double.Parse(offsetNode.InnerText, numberProvider);
                                    }

                                    XmlNode systemNode = valueNode.SelectSingleNode("System");
                                    if (systemNode != null)
                                    {
                                        sys = systemNode.InnerText;
                                    }

                                    // Units must be read before SameAs below, because un keys both
                                    // the forward user entry and the alias map.
                                    XmlNode unitkNode = valueNode.SelectSingleNode("Units");
                                    if (unitkNode != null)
                                    {
                                        un = unitkNode.InnerText;
                                    }

                                    XmlNode factorNode = valueNode.SelectSingleNode("Factor");
                                    if (factorNode != null)
                                    {
                                        newFactValue = Double.Parse(factorNode.InnerText, numberProvider);
                                    }

                                    // A SameAs block declares other spellings of this entry's
                                    // units, either anonymously or for named users.
                                    XmlNode sameAsNode = valueNode.SelectSingleNode("SameAs");
                                    if (sameAsNode != null)
                                    {
                                        // Anonymous names restart for each SameAs block: in one
                                        // block the first childless UnitEquivalence gets Anon0 and
                                        // the second gets Anon1.
                                        int anonCounter = 0;
                                        foreach (XmlNode subNode in sameAsNode.ChildNodes)
                                        {
                                            if (subNode.Name == "UnitEquivalence")
                                            {
                                                var caseSensitiveAttrib = false;
                                                if (subNode.Attributes["CaseSensitive"] != null)
                                                {
                                                    // Boolean.Parse accepts True or False in any letter
                                                    // case and throws FormatException on anything else.
                                                    caseSensitiveAttrib = Boolean.Parse(subNode.Attributes["CaseSensitive"].Value);
                                                }

                                                var equivalentUnitsAttrib = "";
                                                if (subNode.Attributes["EquivalentUnits"] != null)
                                                {
                                                    equivalentUnitsAttrib = subNode.Attributes["EquivalentUnits"].Value;
                                                }

                                                // An equivalence without EquivalentUnits is skipped
                                                // entirely, including its User children.
                                                if (!string.IsNullOrEmpty(equivalentUnitsAttrib))
                                                {
                                                    // With no children, it creates one anonymous
                                                    // equivalence applying to everyone. With children,
                                                    // it creates one forward and reverse pair per User
                                                    // child.
                                                    if (subNode.ChildNodes.Count == 0)
                                                    {
                                                        string unitName = "Anon" + anonCounter.ToString();
                                                        if (!m_unitUsers.ContainsKey(newDictKey))
                                                        {
                                                            m_unitUsers[newDictKey] = new Dictionary<CBTriplet<string, string, string>, Dictionary<string, Dictionary<string, UnitUser>>>();
                                                        }
                                                        var est = new CBTriplet<string, string, string>(unitAttrib.Value, sysAttrib.Value, cat_);
                                                        if (!m_unitUsers[newDictKey].ContainsKey(est))
                                                        {
                                                            m_unitUsers[newDictKey][est] = new Dictionary<string, Dictionary<string, UnitUser>>();
                                                        }

                                                        // Both directions need a bucket. Entries filed under
                                                        // un map to the equivalent units, and entries under
                                                        // the equivalent units map back to un.
                                                        if (!m_unitUsers[newDictKey][est].ContainsKey(un))
                                                        {
                                                            m_unitUsers[newDictKey][est][un] = new Dictionary<string, UnitUser>();
                                                        }

                                                        if (!m_unitUsers[newDictKey][est].ContainsKey(equivalentUnitsAttrib))
                                                        {
                                                            m_unitUsers[newDictKey][est][equivalentUnitsAttrib] = new Dictionary<string, UnitUser>();
                                                        }

                                                        // For Units C with EquivalentUnits degC and no
                                                        // users, this stores Anon0 under C with Units degC,
                                                        // and Anon0 under degC with Units C.
                                                        var forwardUser = new UnitUser
                                                        {
                                                            LocalUnits = un,
                                                            Name = unitName,
                                                            Units = equivalentUnitsAttrib,
                                                            Reversed = false,
                                                            CaseSensitive = caseSensitiveAttrib
                                                        };
                                                        m_unitUsers[newDictKey][est][un][unitName] = forwardUser;

                                                        var reverseUser = new UnitUser
                                                        {
                                                            LocalUnits = equivalentUnitsAttrib,
                                                            Name = unitName,
                                                            Units = un,
                                                            Reversed = true,
                                                            CaseSensitive = caseSensitiveAttrib
                                                        };
                                                        m_unitUsers[newDictKey][est][equivalentUnitsAttrib][unitName] = reverseUser;

                                                        // Lets conversions that name the equivalent units
                                                        // fall back to the local ones. When the same
                                                        // quantity and alias are declared again, the last
                                                        // one loaded wins.
                                                        m_localUnits[new CBPair<string, string>(newDictKey, equivalentUnitsAttrib)] = un;
                                                        anonCounter++;
                                                    }
                                                    else
                                                    {
                                                        foreach (XmlNode uNode in subNode.ChildNodes)
                                                        {
                                                            if (uNode.Name == "User")
                                                            {
                                                                // A User's CaseSensitive overrides the equivalence's
                                                                // value only for its forward entry. The reverse
                                                                // entry keeps the equivalence value, and the
                                                                // variable is restored before the next User.
                                                                var oldCaseSensitiveAttrib = caseSensitiveAttrib;
                                                                if (uNode.Attributes["CaseSensitive"] != null)
                                                                {
                                                                    caseSensitiveAttrib =
                                                                        Boolean.Parse(uNode.Attributes["CaseSensitive"].Value);
                                                                }
                                                                // The element text is the user id later passed to
                                                                // GetUnitsRepresentation.
                                                                string userName = uNode.InnerText;

                                                                if (!m_availableUnitUserNames.ContainsKey(userName))
                                                                {
                                                                    m_availableUnitUserNames[userName] = "";
                                                                }

                                                                if (!m_unitUsers.ContainsKey(newDictKey))
                                                                {
                                                                    m_unitUsers[newDictKey] = new Dictionary<CBTriplet<string, string, string>, Dictionary<string, Dictionary<string, UnitUser>>>();
                                                                }
                                                                var sst = new CBTriplet<string, string, string>(unitAttrib.Value, sysAttrib.Value, cat_);

                                                                if (!m_unitUsers[newDictKey].ContainsKey(sst))
                                                                {
                                                                    m_unitUsers[newDictKey][sst] = new Dictionary<string, Dictionary<string, UnitUser>>();
                                                                }

                                                                if (!m_unitUsers[newDictKey][sst].ContainsKey(un))
                                                                {
                                                                    m_unitUsers[newDictKey][sst][un] = new Dictionary<string, UnitUser>();
                                                                }

                                                                if (!m_unitUsers[newDictKey][sst].ContainsKey(equivalentUnitsAttrib))
                                                                {
                                                                    m_unitUsers[newDictKey][sst][equivalentUnitsAttrib] = new Dictionary<string, UnitUser>();
                                                                }

                                                                var forwardUser = new UnitUser
                                                                {
                                                                    LocalUnits = un,
                                                                    Name = userName,
                                                                    Units = equivalentUnitsAttrib,
                                                                    CaseSensitive = caseSensitiveAttrib,
                                                                    Reversed = false
                                                                };

                                                                m_unitUsers[newDictKey][sst][un][userName] = forwardUser;

                                                                var reverseUser = new UnitUser
                                                                {
                                                                    LocalUnits = equivalentUnitsAttrib,
                                                                    Name = userName,
                                                                    Units = un,
                                                                    Reversed = true,
                                                                    CaseSensitive = oldCaseSensitiveAttrib
                                                                };

                                                                m_unitUsers[newDictKey][sst][equivalentUnitsAttrib][userName] = reverseUser;

                                                                m_localUnits[new CBPair<string, string>(newDictKey, equivalentUnitsAttrib)] = un;
                                                                caseSensitiveAttrib = oldCaseSensitiveAttrib;
                                                            }
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                    }

                                    // Written after any SameAs handling, under the entry's units.
                                    // A later entry with the same units overwrites these values;
                                    // so do two entries lacking a Units child, since both are
                                    // keyed by the empty string.
                                    unitFactors[un] = newFactValue;
                                    unitsCategories[un] = cat_;
                                    unitOffsets[un] = newOffValue;
                                    unitsSystems[un] = sys;
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// A null stream leaves every table as it was. XmlDocument.Load throws on malformed XML
        /// before any table is cleared.
        /// </summary>
        public void ReloadUnitsFromStream(Stream stream)
        {
            if (stream != null)
            {
                XmlDocument document = new XmlDocument();
                document.Load(stream);
                ReloadUnitsFromXmlDoc(document);
            }
        }

        public void ReloadUnitsFromResource()
        {
            // The current application's resource takes precedence. This assembly's embedded copy
            // is only a fallback.
            Stream stream = ApplicationManager.Instance.CurrentApplication.GetResource("UnitsConversions.xml");

            if (stream == null)
            {
                var assembly = System.Reflection.Assembly.GetExecutingAssembly();
                var resNames = assembly.GetManifestResourceNames();
                foreach (var resName in resNames)
                {
                    // Manifest resource names carry a namespace prefix, so the match is on the
                    // name's ending. The first match in GetManifestResourceNames order is used.
                    if (resName.EndsWith("UnitsConversions.xml"))
                    {
                        stream = assembly.GetManifestResourceStream(resName);
                        break;
                    }
                }
            }

            // When neither source is found, nothing is reloaded and the earlier tables stay in
            // place.
            if (stream != null)
            {
                ReloadUnitsFromStream(stream);
            }
        }

        public List<String> GetQuantities()
        {
            // Returns a new list of quantity Names, in the dictionary's enumeration order.
            return m_quantityNames.Keys.ToList();
        }

        public List<CBTriplet<string, string, string>> GetSystems()
        {
            // Returns the internal list itself, so a caller holding it sees it emptied and
            // refilled by the next reload.
            return m_unitSystems;
        }

        public List<CBPair<string, string>> GetFilteredSystems(string category)
        {
            List<CBPair<string, string>> ret = new List<CBPair<string, string>>();

            foreach (var triplet in m_unitSystems)
            {
                // An empty category keeps every system. Otherwise the system's whole Categories
                // attribute must equal category, with none of the comma splitting that quantities
                // get.
                if (string.IsNullOrEmpty(category) || triplet.Third == category)
                {
                    ret.Add(new CBPair<String, String>(triplet.First, triplet.Second));
                }
            }

            return ret;
        }

        public Dictionary<string, string> GetQuantityDisplayNames()
        {
            return GetQuantityDisplayNames("");
        }

        public Dictionary<string, string> GetQuantityDisplayNames(string category)
        {
            if (string.IsNullOrEmpty(category))
            {
                // Without a category the internal dictionary itself is returned, so the caller
                // shares it with later reloads.
                return m_quantityNames;
            }
            else
            {
                Dictionary<string, string> ret = new Dictionary<string, string>();
                foreach (string key in m_quantityCategories.Keys)
                {
                    // m_quantityCategories and m_quantityNames are filled and cleared together for
                    // each quantity, so the display-name lookup finds every key found here.
                    if (m_quantityCategories[key].Contains(category))
                    {
                        ret[key] = m_quantityNames[key];
                    }
                }

                return ret;
            }
        }

        public String GetQuantityBaseUnits(string quantity)
        {
            // GetQuantityUnits also falls back to unit elements with an empty System when asked
            // for SI.
            return GetQuantityUnits(quantity, "SI");
        }

        public string GetQuantityUnits(string quantity, string system)
        {
            return GetQuantityUnits(quantity, system, "");
        }

        public bool GetQuantityIsRelative(string quantity)
        {
            // True only when the quantity has been loaded and flagged relative. Unknown quantities
            // count as not relative.
            return !(!m_quantityRelative.ContainsKey(quantity) || m_quantityRelative[quantity] != true);
        }

        public string GetUnitsRepresentation(string userId, string units, string quantity, string system, string category)
        {
            // Only named User ids qualify, since anonymous names never enter
            // m_availableUnitUserNames.
            if (m_availableUnitUserNames.ContainsKey(userId) && m_unitUsers.ContainsKey(quantity))
            {
                foreach (var st in m_unitUsers[quantity].Keys)
                {
                    string sys = st.Second;
                    string cat = st.Third;
                    // A key with an empty System matches any requested system, and an empty
                    // requested system matches every key. The category must equal the key's
                    // value-entry category unless none is given.
                    if (string.IsNullOrEmpty(system) || string.IsNullOrEmpty(sys) || sys == system)
                    {
                        if (string.IsNullOrEmpty(category) || cat == category)
                        {
                            // The C bucket's entry for a user gives the forward entry's equivalent
                            // units, and the equivalent's bucket gives back C, so the mapping
                            // works both ways. The first matching key in enumeration order wins.
                            if (m_unitUsers[quantity][st].ContainsKey(units) && m_unitUsers[quantity][st][units].ContainsKey(userId))
                            {
                                return m_unitUsers[quantity][st][units][userId].Units;     
                            }
                        }
                    }
                }
            }

            // Falls back to the given units unchanged when no user, quantity, key or entry
            // matches.
            return units;
        }

        /// <summary>
        /// Collects, across matching keys, each user or anonymous name filed under units with the
        /// units it maps to. The same filters as GetUnitsRepresentation apply, and a name found
        /// under several keys keeps the last key's value.
        /// </summary>
        public Dictionary<string, string> GetAllEquivalenceUnits(String quantity, string units, string system, string category)
        {
            Dictionary<string, string> retDict = new Dictionary<string, string>();
            if (m_unitUsers.ContainsKey(quantity))
            {
                foreach (var st in m_unitUsers[quantity].Keys)
                {
                    string sys = st.Second;
                    string cat = st.Third;
                    if (string.IsNullOrEmpty(system) || string.IsNullOrEmpty(sys) || sys == system)
                    {
                        if (string.IsNullOrEmpty(category) || cat == category)
                        {
                            if (m_unitUsers[quantity][st].ContainsKey(units))
                            {
                                foreach (var un in m_unitUsers[quantity][st][units].Keys)
                                {
                                    retDict[un] = m_unitUsers[quantity][st][units][un].Units;
                                }
                            }
                        }
                    }
                }
            }

            return retDict;
        }

        public string GetQuantityUnits(string quantity, string system, string category)
        {
            // An empty system means SI.
            if (string.IsNullOrEmpty(system))
            {
                system = "SI";
            }

            if (m_unitFactor.ContainsKey(quantity))
            {
                foreach (CBTriplet<string, string, string> key in m_unitFactor[quantity].Keys)
                {
                    // The first choice for each key is a unit element whose System equals the
                    // requested system and whose category matches, and it returns that element's
                    // Name.
                    if (key.Second == system)
                    {
                        if (key.Third == category || string.IsNullOrEmpty(category))
                        {
                            return key.First;
                        }                        
                    }

                    // Failing that, any value entry of that key whose System child equals the
                    // system is returned, without checking its category. The first match in
                    // enumeration order ends the search.
                    foreach (var innerUnit in m_unitFactor[quantity][key].Keys)
                    {
                        if (m_unitSystem[quantity][key][innerUnit] == system)
                        {
                            return innerUnit;
                        }
                    }
                }

                // Only for SI, unit elements declared with an empty System attribute count as base
                // units. They are tried after every system-specific match has failed.
                if (system == "SI")
                {
                    foreach (CBTriplet<string, string, string> key in m_unitFactor[quantity].Keys)
                    {
                        if (key.Second == "")
                        {
                            if (key.Third == category || string.IsNullOrEmpty(category))
                            {
                                return key.First;
                            }
                        }
                    }
                }
            }

            // An unknown quantity or no match yields the empty string.
            return string.Empty;
        }

        public string GetQuantityDisplayName(string name)
        {
            if (m_quantityNames.Keys.Contains(name))
            {
                return m_quantityNames[name];
            }
            else
            {
                // Unknown names are returned as they are, so callers can display raw Names.
                return name;
            }
        }

        public List<string> GetUnits(string quantity)
        {
            return GetUnits(quantity, "");
        }

        public List<string> GetUnits(string quantity, string category)
        {
            List<string> ret = new List<string>();

            // A null, empty or unknown quantity gives an empty list.
            if (!string.IsNullOrEmpty(quantity) && m_unitFactor.ContainsKey(quantity))
            {                
                foreach (CBTriplet<string, string, string> key in m_unitFactor[quantity].Keys)
                {
                    // A key's own Name is included when the unit element's category matches, and
                    // its inner units must also match their value-entry category. Duplicates are
                    // dropped, and first-seen order is kept.
                    if (string.IsNullOrEmpty(category) || key.Third == category)
                    {
                        if (!ret.Contains(key.First))
                        {
                            ret.Add(key.First);
                        }
                        foreach (string innerUnit in m_unitFactor[quantity][key].Keys)
                        {
                            if (!ret.Contains(innerUnit))
                            {
                                if (string.IsNullOrEmpty(category) || category == m_unitCategories[quantity][key][innerUnit])
                                {
                                    ret.Add(innerUnit);
                                }
                            }
                        }
                    }
                }
            }

            return ret;
        }

        public double ConvertDouble(double value, string quantity, string fromUnit, string toUnit)
        {
            // Relative quantities convert by factor only. With base K and an entry C of factor 1
            // and offset 273.15, a relative 10 C gives 10 K, not 283.15. The indexer throws
            // KeyNotFoundException for a quantity that was never loaded.
            return ConvertDouble(value, quantity, fromUnit, toUnit, m_quantityRelative[quantity]);
        }

        public string GetLocalUnits(string quantity, string unit)
        {
            if (m_localUnits.ContainsKey(new CBPair<string, string>(quantity, unit)))
            {
                return m_localUnits[new CBPair<string, string>(quantity, unit)];
            }
            else
            {
                return unit;
            }
        }

        public double ConvertDouble(double value, string quantity, string fromUnit, string toUnit, bool noOffset)
        {
            // Discards the validity flag, so a failed conversion returns value unchanged.
            return ConvertDoubleAndValidate(value, quantity, fromUnit, toUnit, noOffset, true).Second;
        }

        public CBPair<bool, double> ConvertDoubleAndValidate(double value, string quantity, string fromUnit, string toUnit, bool noOffset, bool recurse)
        {            
            // First reports success. Second starts as the input, so a failed attempt returns it
            // unchanged, and it is only overwritten together with setting First to true.
            var ret = new CBPair<bool, double>(false, value);
            // Any empty argument skips the table search and goes straight to the alias fallback.
            if (!(string.IsNullOrEmpty(quantity) || string.IsNullOrEmpty(fromUnit) || string.IsNullOrEmpty(toUnit)))
            {
                // Both units must sit in the same key: either one is that key's Name, or both are
                // its value entries. Units under different unit elements of one quantity are not
                // converted to each other.
                if (fromUnit != toUnit && m_unitFactor.ContainsKey(quantity))
                {
                    // The loop does not stop at a match. A later key that also matches recomputes
                    // from the original value and overwrites the result.
                    foreach (var key in m_unitFactor[quantity].Keys)
                    {
                        var toUnitIsBase = false;
                        var fromUnitIsBase = false;
                        
                        if (key.First == toUnit)
                        {
                            toUnitIsBase = true;
                        }
                        else if (key.First == fromUnit)
                        {
                            fromUnitIsBase = true;
                        }

                        if (m_unitFactor[quantity][key].ContainsKey(toUnit) || toUnitIsBase)
                        {
                            if (toUnitIsBase && m_unitOffset[quantity][key].ContainsKey(fromUnit))
                            {
                                // From fromUnit to baseUnit
                                double fromUnitOffset = 0;
                                if (!noOffset)
                                {
                                    fromUnitOffset = m_unitOffset[quantity][key][fromUnit];
                                }
                                // Value entry to base adds the entry's offset, then multiplies.
                                // With base K and entry C of factor 1 and offset 273.15, 20 C
                                // gives (20 + 273.15) * 1 = 293.15 K.
                                ret.Second = (value + fromUnitOffset) * m_unitFactor[quantity][key][fromUnit];
                                ret.First = true;
                            }
                            else if (fromUnitIsBase && m_unitOffset[quantity][key].ContainsKey(toUnit))
                            {
                                // From baseUnit to toUnit
                                double toUnitOffset = 0;
                                if (!noOffset)
                                {
                                    toUnitOffset = m_unitOffset[quantity][key][toUnit];
                                }

                                // Base to value entry reverses that step: 293.15 K gives 293.15 /
                                // 1 - 273.15 = 20 C.
                                ret.Second = value / m_unitFactor[quantity][key][toUnit]  - toUnitOffset;
                                ret.First = true;
                            }
                            else if (m_unitFactor[quantity][key].ContainsKey(fromUnit))
                            {
                                // From fromUnit to toUnit
                                double fromUnitOffset = 0;
                                double toUnitOffset = 0;
                                if (!noOffset)
                                {
                                    fromUnitOffset = m_unitOffset[quantity][key][fromUnit];
                                    toUnitOffset = m_unitOffset[quantity][key][toUnit];
                                }

                                // Between two entries of one key the value goes through the base.
                                // With F at factor 5/9 and offset 459.67, 68 F gives (68 + 459.67)
                                // * 5/9 = 293.15, then 293.15 / 1 - 273.15 = 20 C.
                                ret.Second = ((value + fromUnitOffset) * m_unitFactor[quantity][key][fromUnit]) / m_unitFactor[quantity][key][toUnit] - toUnitOffset;
                                ret.First = true;
                            }
                        }
                    }
                } 
                else if (fromUnit == toUnit)
                {
                    // Identical unit names succeed even for an unknown quantity, and the value is
                    // returned unchanged.
                    ret.First = true;
                }
            }

            // The fallback through aliases is one level deep, because the recursive calls pass
            // recurse false. ret.Second still equals value here, so each retry starts from the
            // original value.
            if (!ret.First & recurse)
            {
                // If toUnit was declared as EquivalentUnits, the conversion is retried into the
                // local units it stands for; for example, degC declared for C retries into C.
                var toLocalUnit = this.GetLocalUnits(quantity, toUnit);
                var toLocalResult = this.ConvertDoubleAndValidate(ret.Second, quantity, fromUnit, toLocalUnit, noOffset, false);
                if (toLocalResult.First)
                {
                    return toLocalResult;
                }

                // Then the same substitution is tried on the source side only.
                var fromLocalUnit = this.GetLocalUnits(quantity, fromUnit);
                var fromLocalResult = this.ConvertDoubleAndValidate(ret.Second, quantity, fromLocalUnit, toUnit, noOffset, false);
                if (fromLocalResult.First)
                {
                    return fromLocalResult;
                }
                
                // Both sides are replaced only when each actually has a local unit. Otherwise this
                // attempt would repeat one of the two above.
                if (toLocalUnit != toUnit && fromLocalUnit != fromUnit)
                {
                    var bothLocalResult = this.ConvertDoubleAndValidate(ret.Second, quantity, fromLocalUnit, toLocalUnit, noOffset, false);
                    if (bothLocalResult.First)
                    {
                        return bothLocalResult;
                    }
                }
            }

            // First is still false when no table or alias route was found, and Second equals the
            // input.
            return ret;
        }

        public float ConvertFloat(float value, string quantity, string fromUnit, string toUnit)
        {
            // Computed in double and narrowed back, so the result carries float precision.
            return (float)ConvertDouble(value, quantity, fromUnit, toUnit);
        }

        public string ConvertString(string value, string quantity, string fromUnit, string toUnit)
        {
            return String.Empty;
        }

        #endregion
    }
}

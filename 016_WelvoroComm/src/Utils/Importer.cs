/*
 * Turns a comma-delimited file or an XML file into comm objects, then places them under a parent
 * container or into a library table. The CSV path parses each data row into a dictionary keyed by
 * the header row. When the file starts with "#!welvoro", it also collects key=value settings; the
 * XML path just loads the file into the parent. The settings then drive each later step in a fixed
 * order: early scripts and templates, creating new comms, an optional DataParent redirect, then
 * either removal and addition under an ordinary container or merge-and-insert into a library
 * table, and finally publishing when the parent is a library table. Each hook setting lists other
 * setting keys whose values are the scripts to run, and the context carries the objects those
 * scripts act on.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Data;
using System.Windows.Forms;
using System.Drawing.Printing;
using System.Linq;

using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Utils {
    public class Importer {

        /// <summary>
        /// When true, empty cell values are not set as properties on the created comms.
        /// </summary>
        bool m_doNotIncludeNull = true;
        /// <summary>
        /// Selects which parsing branch PerformImport takes.
        /// </summary>
        ImportType m_iType;
        /// <summary>
        /// When true, every comm imported into a library table is first checked against existing
        /// rows and merged, whatever the "Merge" setting says.
        /// </summary>
        bool m_mergeProperties = true;
        /// <summary>
        /// Passed to LoadCommAsChild on the XML path.
        /// </summary>
        bool m_ignoreRootInXML = true;

        private List<ICommBase> m_comms;
        private string m_inputPath;
        private string m_xslResId;
        private string m_typeName;
        /// <summary>
        /// Name pattern in which "{n}" is replaced by the value of column n. The constructor's
        /// default "{0}" names each item after its first column.
        /// </summary>
        private string m_autoName;
        private bool m_determineListableProperties;

        private List<string> m_ignoreAllButTheseFields;

        /// <summary>
        /// The four marker texts are compared with lines that have been lower-cased first, so they
        /// only match while they stay lower-case.
        /// </summary>
        public string c_DataEndedBeforeLine = "data ended before this line";
        public string c_DataFollowsThisLine = "data follows this line";
        public string c_MultilineProptertyStarts = "multiline property starts";
        public string c_MultilinePropertyEnds = "multiline property ends";
        /// <summary>
        /// On the XML path, true calls LoadComm on the parent instead of loading the file as a
        /// child.
        /// </summary>
        private bool m_overwrite;

        //
        //  Constructor
        //
        public Importer() {
            m_comms = new List<ICommBase>();
            m_autoName = "{0}";

            m_ignoreAllButTheseFields = new List<string>();
        }

        public bool MergeProperties {
            get { return m_mergeProperties; }
            set { m_mergeProperties = value; }
        }
        public bool DoNotIncludeNull {
            get { return m_doNotIncludeNull; }
            set { m_doNotIncludeNull = value; }
        }
        public bool DetermineListableProperties {
            get { return m_determineListableProperties; }
            set { m_determineListableProperties = value; }
        }
        public bool Overwrite {
            get { return m_overwrite; }
            set { m_overwrite = value; }
        }

        public bool IgnoreRootInXML {
            get { return m_ignoreRootInXML; }
            set { m_ignoreRootInXML = value; }
        }
        public ImportType Type {
            get { return m_iType; }
            set { m_iType = value; }
        }
        public string ObjectTypeName {
            get { return m_typeName; }
            set { m_typeName = value; }
        }
        public string InputPath {
            get { return m_inputPath; }
            set { m_inputPath = value; }
        }
        public string AutoName {
            get { return m_autoName; }
            set { m_autoName = value; }
        }
        public string XSLResourceId {
            get { return m_xslResId; }
            set { m_xslResId = value; }
        }
        public List<string> IgnoreAllButTheseFields {
            get { return m_ignoreAllButTheseFields; }
            set { m_ignoreAllButTheseFields = value; }
        }
        /// <summary>
        /// Filled by each run with the comms created from rows. Only the CSV path clears it first.
        /// </summary>
        public List<ICommBase> Comms {
            get { return m_comms; }
        }

        /// <summary>
        /// Always returns true; a missing setting key, a failed cast or a bad file surfaces as an
        /// exception instead.
        /// </summary>
        public bool PerformImport(IContainerComm parent, ICommContext context) {

            IContainerComm internalParent = parent;

            // withGuids maps a row's GUID to its row index. missingGuids holds the row indexes to
            // create, items holds one header-keyed dictionary per data row, and items_index maps a
            // header name to its column.
            Dictionary<string, int> withGuids = new Dictionary<string, int>();
            List<List<string>> itemLines = new List<List<string>>();
            List<Dictionary<string, string>> items = new List<Dictionary<string, string>>();
            List<int> missingGuids = new List<int>();
            Dictionary<string, int> items_index = new Dictionary<string, int>();
            Dictionary<string, string> importSettings = new Dictionary<string, string>();

            // Puts this importer into the context so that the scripts run below can reach its
            // settings and Comms.
            context.AddDataItem("Importer", this);

            switch (Type) {
                case ImportType.CommaDelimList: {

                    // Comms from an earlier run are dropped only on this path.
                    m_comms.Clear();
                    string[] lines = File.ReadAllLines(InputPath);
                    List<string> headers = new List<string>();

                    bool skippingLines = false;
                    bool multilineIgnore = false;
                    bool internCSV = false;
                    for (int i = 0; i < lines.Length; i++) {
                        string line = lines[i];
                        List<string> fields = StringUtilities.SplitByComma(line, true);

                        // Only the first line can switch the file into the settings layout;
                        // otherwise that line holds the object type name.
                        if (i == 0 && line.StartsWith("#!welvoro")) {
                            internCSV = true;
                            continue;
                        }
                        else if (i == 0) {
                            if (fields.Count > 0) ObjectTypeName = fields[0]; else ObjectTypeName = line;
                            continue;
                        }

                        // Inside a data block, a line containing the end marker returns to
                        // settings parsing, so a file can hold several data blocks between
                        // settings.
                        if (internCSV && skippingLines && line.ToLower().Contains(c_DataEndedBeforeLine)) {
                            skippingLines = false;
                            continue;
                        }

                        else if (internCSV && !skippingLines) {
                            // multilineIgnore persists across lines, while multilineStarts is
                            // reset for each line.
                            bool multilineStarts = false;
                            bool handled = false;
                            // After this marker, the next line is the header row and the lines
                            // after it are data.
                            if (line.ToLower().Contains(c_DataFollowsThisLine)) {
                                skippingLines = true;
                                handled = true;
                            }
                            else if (!line.ToLower().Contains(c_DataEndedBeforeLine)) {
                                // Between the start and end marker lines, a key that already has a
                                // value gets the new text appended with no separator; outside
                                // them, a repeated key overwrites. For example, "Note=abc" then
                                // "Note=def" inside the block gives "abcdef".
                                if (line.ToLower().Contains(c_MultilineProptertyStarts)) {
                                    multilineStarts = multilineIgnore = true;
                                    handled = true;
                                }
                                else if (line.ToLower().Contains(c_MultilinePropertyEnds)) {
                                    multilineIgnore = false;
                                    handled = true;
                                }
                            }
                            if (!handled) {
                                // For example, "AutoName = {0}_{1}" gives the key "AutoName" and
                                // the value "{0}_{1}", both trimmed.
                                List<string> components = StringUtilities.SplitByString(line, "=");
                                string value = "";
                                if (components.Count > 1 && !string.IsNullOrEmpty(components[1])) {
                                    value = components[1];
                                    if (!multilineStarts) value = value.Trim();
                                }
                                string key = components[0].Trim();
                                if (!multilineIgnore || !importSettings.ContainsKey(key))
                                    importSettings[key] = value;
                                else
                                    importSettings[key] += value;
                            }
                        }
                        else if (i == 1 && !internCSV) {
                            // In the plain layout the second line is the name pattern and the
                            // third is the header row.
                            if (fields.Count > 0) AutoName = fields[0]; else AutoName = line;
                        }
                        else if (i == 2 && !internCSV) {
                            headers = fields;
                            // If a header name repeats, items_index keeps the last column with
                            // that name.
                            for (int j = 0; j < fields.Count; j++) items_index[fields[j]] = j;
                        }
                        else if ((internCSV && skippingLines && headers.Count == 0)) {
                            headers = fields;
                            for (int j = 0; j < fields.Count; j++) items_index[fields[j]] = j;
                        }
                        else {
                            // itemLines and items grow together, so itemLines.Count - 1 is also
                            // this row's index in items.
                            itemLines.Add(fields);

                            Dictionary<string, string> item = new Dictionary<string, string>();

                            // The AutoName property wins over the "AutoName" setting. The
                            // constructor sets it to "{0}", so the setting only applies once the
                            // property has been cleared.
                            string autoName = (!string.IsNullOrEmpty(AutoName) ? AutoName : ((!importSettings.ContainsKey("AutoName") || string.IsNullOrEmpty(importSettings["AutoName"])) ? "" : importSettings["AutoName"]));
                            // Only columns present in both the header and the row are used: extra
                            // cells are ignored, and missing cells are absent from the item.
                            for (int j = 0; j < Math.Min(headers.Count, fields.Count); j++) {
                                item[headers[j]] = fields[j];
                                if (headers[j] == "GUID" && string.IsNullOrEmpty(fields[j])) { }
                                else {
                                    // For example, the pattern "{0}-{2}" with the row "Pump,7,A"
                                    // gives "Pump-A". An empty GUID cell leaves its placeholder in
                                    // the name unreplaced.
                                    autoName = autoName.Replace(string.Format("{{{0}}}", j), fields[j]);
                                }
                            }
                            // The generated name replaces any "Name" column value, both in the
                            // item and in the raw row.
                            item["Name"] = autoName;
                            if (items_index.ContainsKey("Name") && items_index["Name"] < fields.Count) fields[items_index["Name"]] = autoName;

                            items.Add(item);

                            // A row with a GUID is queued through withGuids; if two rows share a
                            // GUID, only the later one is kept and the earlier row is never
                            // created. Rows without a GUID are always queued for creation.
                            if (item.ContainsKey("GUID") && !string.IsNullOrEmpty(item["GUID"])) {
                                withGuids[item["GUID"]] = itemLines.Count - 1;
                            }
                            else {
                                missingGuids.Add(itemLines.Count - 1);
                            }
                        }
                    }
                    break;
                }
                case ImportType.XML:
                case ImportType.XMLDocComm: {

                    // This path produces no rows and no settings, so none of the setting-driven
                    // steps below do anything for it.
                    if (Overwrite) {
                        parent.LoadComm(InputPath);
                    }
                    else parent.LoadCommAsChild(InputPath, IgnoreRootInXML, context);
                    break;
                }
            }

            // The setting value is a comma list of other setting keys whose values are script
            // text. For example, "EarlyScripts=S1,S2" runs importSettings["S1"] and then
            // importSettings["S2"]; a listed key that is absent throws KeyNotFoundException.
            if (importSettings.ContainsKey("EarlyScripts")) {
                List<string> split = StringUtilities.SplitByComma(importSettings["EarlyScripts"], false);
                foreach (string key in split) {
                    ScriptComm.RunScript(importSettings[key], context);
                }
            }
            // Templates run after all early scripts and use the same key-list form.
            if (importSettings.ContainsKey("EarlyTemplates")) {
                List<string> split = StringUtilities.SplitByComma(importSettings["EarlyTemplates"], false);
                foreach (string key in split) {
                    TemplateComm.RunTemplate(importSettings[key], context);
                }
            }

            // Object paths to delete; when any are given, no new comms are created from the rows.
            List<string> RemoveItems = ((importSettings.ContainsKey("RemoveItems") ?
                StringUtilities.SplitByComma(importSettings["RemoveItems"]) :
                new List<string>()));

            List<IGuidComm> guidComms = new List<IGuidComm>();

            if (RemoveItems.Count == 0) {
                // For an ordinary parent, a row whose GUID GuidComm already knows is skipped. For
                // a library or library-table parent, every GUID row is created so it can be
                // matched and merged later. This test uses the original parent, not the
                // DataParent.
                if (!(parent is ILibraryComm || parent is ILibraryTableComm)) {

                    foreach (string key in withGuids.Keys) {
                        if (!GuidComm.HasGuid(key))
                            missingGuids.Add(withGuids[key]);
                    }
                }
                else {
                    foreach (string key in withGuids.Keys)
                        missingGuids.Add(withGuids[key]);
                }

                // Rows without a GUID are created first, in file order, followed by the GUID rows.
                foreach (int index in missingGuids) {

                    Dictionary<string, string> item = items[index];

                    // A per-row "ObjectType" column overrides the file-level type name. A factory
                    // result that is not an IDocumentComm throws InvalidCastException.
                    IDocumentComm newComm = (IDocumentComm)CommFactory.GetComm(
                        (item.ContainsKey("ObjectType") ? item["ObjectType"] : ObjectTypeName));
                    // Containers are initialized before any property is set on them.
                    if (newComm is IContainerOfDocuments) {
                        ((IContainerOfDocuments)newComm).InitializeContainer(context);
                    }
                    // The GUID column is set like any other property; only Name and ObjectType are
                    // handled separately.
                    newComm.Name = item["Name"];
                    foreach (string itemkey in item.Keys) {
                        if (itemkey == "Name" || itemkey == "ObjectType") continue;
                        if (DoNotIncludeNull && string.IsNullOrEmpty(item[itemkey])) continue;
                        newComm.SetPropertyOrAtomValue(itemkey, item[itemkey]);
                    }
                    // m_comms is exposed through Comms and drives the library branch, while
                    // guidComms drives the container branch.
                    m_comms.Add(newComm);
                    guidComms.Add(newComm);

                    // PostContruct runs only after every property has been set.
                    newComm.PostContruct(context);

                    if (importSettings.ContainsKey("ScriptsToRunPostConstruction")) {
                        // "RecentlyCreated" is overwritten for each comm just before its hook
                        // scripts run.
                        context.AddObjectItem("RecentlyCreated", newComm);
                        List<string> split = StringUtilities.SplitByComma(importSettings["ScriptsToRunPostConstruction"], false);
                        foreach (string key in split) {
                            ScriptComm.RunScript(importSettings[key], context);
                        }
                    }
                }

            }

            // DataParent redirects where the comms go and which branch below runs. A path that
            // finds nothing keeps the original parent, and a found object that is not a container
            // throws on the cast.
            if (importSettings.ContainsKey("DataParent")) {
                ICommBase o_parent = PathComm.FindObject(importSettings["DataParent"], context);
                if (o_parent != null) {
                    internalParent = (IContainerComm)o_parent;
                }
            }

            // A plain ILibraryComm target matches neither this branch nor the library-table
            // branch, so nothing is added or removed for it.
            if (!(internalParent is ILibraryComm || internalParent is ILibraryTableComm)) {
                // Removals run before additions, and paths that resolve to nothing are skipped.
                foreach (string key in RemoveItems) {
                    ICommBase toRemove = PathComm.FindObject(key, context);
                    if (toRemove != null) {
                        if (importSettings.ContainsKey("ScriptsToRunPreDeleteObject")) {
                            context.AddObjectItem("ToBeDeleted", toRemove);
                            List<string> split = StringUtilities.SplitByComma(importSettings["ScriptsToRunPreDeleteObject"], false);
                            foreach (string i_key in split) {
                                ScriptComm.RunScript(importSettings[i_key], context);
                            }
                        }

                        // CloseOut runs between the pre-delete hooks, which see "ToBeDeleted", and
                        // the post-delete hooks, which see "RecentlyDeleted".
                        toRemove.CloseOut(context);

                        if (importSettings.ContainsKey("ScriptsToRunPostDeleteObject")) {
                            context.AddObjectItem("RecentlyDeleted", toRemove);
                            List<string> split = StringUtilities.SplitByComma(importSettings["ScriptsToRunPostDeleteObject"], false);
                            foreach (string i_key in split) {
                                ScriptComm.RunScript(importSettings[i_key], context);
                            }
                        }
                    }
                }

                if (internalParent != null) {
                    foreach (IGuidComm guidComm in guidComms) {
                        // Comms are added in creation order, with the post-add hooks run after
                        // each one.
                        internalParent.Add(guidComm);
                        if (importSettings.ContainsKey("ScriptsToRunPostAddToParent")) {
                            context.AddObjectItem("RecentlyAdded", guidComm);
                            List<string> split = StringUtilities.SplitByComma(importSettings["ScriptsToRunPostAddToParent"], false);
                            foreach (string i_key in split) {
                                ScriptComm.RunScript(importSettings[i_key], context);
                            }
                        }
                    }
                }
            }
            else if (internalParent is ILibraryTableComm) {

                // The library is taken from the table's Parent; the cast throws if that parent is
                // not an ILibraryComm.
                ILibraryTableComm libraryTable = (ILibraryTableComm)internalParent;
                ILibraryComm library = (ILibraryComm)libraryTable.Parent;

                foreach (IGuidComm comm in m_comms) {
                    // Match columns come from the comm's own MatchablePropertyNames, else from the
                    // "MatchablePropertyNames" setting, else from nothing.
                    string names = !string.IsNullOrEmpty(comm.MatchablePropertyNames)
                        ? comm.MatchablePropertyNames
                        : ((!importSettings.ContainsKey("MatchablePropertyNames") || string.IsNullOrEmpty(importSettings["MatchablePropertyNames"]))
                            ? ""
                            : importSettings["MatchablePropertyNames"])
                    ;

                    // Because && binds tighter than ||, this reads as MergeProperties OR ("Merge"
                    // is present, non-empty and parses as true). bool.Parse throws for any text
                    // other than true or false.
                    if (m_mergeProperties || (importSettings.ContainsKey("Merge") && !string.IsNullOrEmpty(importSettings["Merge"])) && bool.Parse(importSettings["Merge"])) {

                        #region "VerifyDatabaseIsReady"

                        if (comm is IDocumentComm)
                            library.VerifyDatabaseIsReadyForComm(libraryTable.Name, (IDocumentComm)comm, context);

                        #endregion
                        // Counts existing table rows whose match columns equal this comm's values
                        // for those columns.
                        long matchCount = library.GetCommCountMatch(
                            libraryTable.Name,
                            StringUtilities.SplitByComma(names, true),
                            StringUtilities.SplitByComma(comm.GetValuesString(names, context), true),
                            context);
                        if (matchCount > 0) {
                            List<string> aliases = new List<string>(StringUtilities.SplitByComma(names, true));
                            aliases.Add("Name"); aliases.Add("GUID");
                            // Reads the first page of up to 10 matches, sorted by Name, with the
                            // Name and GUID columns added so the GUID can be read.
                            DataTable dataTable = library.GetPagedCommListMatch(
                                libraryTable.Name, 0, 10, "Name", true,
                                StringUtilities.SplitByComma(names, true),
                                StringUtilities.SplitByComma(comm.GetValuesString(names, context), true),
                                aliases,
                                context);
                            if (dataTable.Rows.Count > 0) {
                                string guid = (string)dataTable.Rows[0]["GUID"];
                                // The stored object is merged with the new comm using
                                // DoOnlyRequired, and then its row is deleted before the new comm
                                // is inserted below.
                                library.GetCommFromGuid(libraryTable.Name, guid, context).MergeWith(comm, MergeTypes.DoOnlyRequired, new List<string>(), new List<string>(), parent, context);
                                library.DeleteGuidFromLibrary(libraryTable.Name, guid, context);
                            }
                        }
                    }

                    // INSERT THE NEW COMMS INTO THE LIBRARY

                    #region "TryInsert"

                    if (importSettings.ContainsKey("ScriptsToRunBeforeAddToLibrary")) {
                        context.AddObjectItem("ToBeAddedToLib", comm);
                        context.AddObjectItem("UsingLibrary", library);
                        context.AddObjectItem("UsingTable", libraryTable);
                        List<string> split = StringUtilities.SplitByComma(importSettings["ScriptsToRunBeforeAddToLibrary"], false);
                        foreach (string key in split) {
                            ScriptComm.RunScript(importSettings[key], context);
                        }
                    }

                    // Every comm is inserted, matched or not, with ReplaceIfExists; the cast
                    // requires an IDocumentComm.
                    library.InsertInLibrary(libraryTable.Name, (IDocumentComm)comm, false, InsertIntoLibraryAction.ReplaceIfExists, context);

                    if (importSettings.ContainsKey("ScriptsToRunAfterAddToLibrary")) {
                        context.AddObjectItem("AddedToLib", comm);
                        context.AddObjectItem("UsingLibrary", library);
                        context.AddObjectItem("UsingTable", libraryTable);
                        List<string> split = StringUtilities.SplitByComma(importSettings["ScriptsToRunAfterAddToLibrary"], false);
                        foreach (string key in split) {
                            ScriptComm.RunScript(importSettings[key], context);
                        }
                    }

                    #endregion
                }
            }

            // Publishing checks the original parent, not the DataParent, and also runs after XML
            // imports.
            if (parent is ILibraryTableComm) {

                ILibraryTableComm libraryTable = (ILibraryTableComm)parent;
                ILibraryComm library = (ILibraryComm)libraryTable.Parent;

                if (importSettings.ContainsKey("ScriptsToRunBeforePublish")) {
                    context.AddObjectItem("UsingLibrary", library);
                    context.AddObjectItem("UsingTable", libraryTable);
                    List<string> split = StringUtilities.SplitByComma(importSettings["ScriptsToRunBeforePublish"], false);
                    foreach (string key in split) {
                        ScriptComm.RunScript(importSettings[key], context);
                    }
                }

                library.Publish(context);

                if (importSettings.ContainsKey("ScriptsToRunAfterPublish")) {
                    context.AddObjectItem("UsingLibrary", library);
                    context.AddObjectItem("UsingTable", libraryTable);
                    List<string> split = StringUtilities.SplitByComma(importSettings["ScriptsToRunAfterPublish"], false);
                    foreach (string key in split) {
                        ScriptComm.RunScript(importSettings[key], context);
                    }
                }
            }

            return true;

        }

    }

    class ImportProvider {

    }

}

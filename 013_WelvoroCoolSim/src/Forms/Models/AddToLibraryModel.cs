using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Forms.Controllers;

namespace Welvoro.CoolSim.Forms.Models
{
    /// <summary>
    /// The model that drives the Add to Library dialog.
    /// 
    /// It keeps a reference to the selected object.
    /// </summary>
    public class AddToLibraryModel : ModelBase
    {
        #region Member Variables

        /// <summary>
        /// Queries the library tables for the entries already there.
        /// </summary>
        private readonly SqlConnect m_sqlConnect;

        /// <summary>
        /// This is set only in populateData and stays null until Load runs, so add and
        /// getCatalogNames check it first.
        /// </summary>
        private IGeometryComm m_object;

        #endregion

        #region ModelBase Methods

        /// <summary>
        /// Constructor for the model.
        /// </summary>
        /// <param name="context">The context</param>
        public AddToLibraryModel(ICommContext context) : base(context)
        {
            // Each model creates its own connection, and entryGuid, Add and Remove all use it.
            m_sqlConnect = new SqlConnect();
        }

        /// <summary>
        /// The handler of the SendCommand methods called by the controller. Overrides the one in
        /// the base class.  Handles the commands that involve some actions.
        /// </summary>
        /// <param name="sender">The object that called SendCommand.</param>
        /// <param name="args">The event arguments.</param>
        public override void HandleCommandEvent(IView sender, CommandEventArgs args)
        {
            if (args.CommandName == "AddObject")
            {
                // The long-operation events wrap the work, and ObjectAdded fires afterwards with
                // the result, even when it is false.
                FireStartLongOperationEvent(args.Context);
                bool result = addObjectsToLibrary(args.Data);
                FireEndLongOperationEvent(args.Context);
                CommandEventArgs cea = CreateCommandEventArgs("ObjectAdded", new Dictionary<string, object>() { { "Result", result } });
                FireModelPropertyChanged(this, cea);
            }
            else if (args.CommandName == "RemoveObject")
            {
                FireStartLongOperationEvent(args.Context);
                bool result = removeObjectsFromLibrary(args.Data);
                FireEndLongOperationEvent(args.Context);
                CommandEventArgs cea = CreateCommandEventArgs("ObjectRemoved", new Dictionary<string, object>() { { "Result", result } });
                FireModelPropertyChanged(this, cea);
            }
            else if (args.CommandName == "LibraryChanged")
            {
                libraryChanged(args.Data);
            }
            else if (args.CommandName == "CheckEntry")
            {
                // "Exists" = this name+maker already has an entry in the chosen catalog, so Add
                // will replace it and Remove has something to remove.
                Dictionary<string, object> libraryData = args.Data;
                // isDataValid runs first because entryGuid indexes the four keys directly and
                // would throw on a missing one.
                bool exists = isDataValid(libraryData) && entryGuid(libraryData) != null;
                FireModelPropertyChanged(this, CreateCommandEventArgs("EntryState", new Dictionary<string, object>() { { "Exists", exists } }));
            }
        }

        /// <summary>
        /// Overrides the Load method.  Populates the data for the dialog.
        /// </summary>
        public override void Load()
        {
            populateData();
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Fills the dialog from the selection (runs on Load).
        /// </summary>
        private void populateData()
        {
            List<ILibraryComm> libraries = CoolSimApplication.GetLibraries();
            List<string> libNames = new List<string>();
            // The loop starts at 1, so the first library GetLibraries returns is never offered.
            // With a single library, libNames stays empty and the dialog is not shown.
            for (int i = 1; i < libraries.Count; i++)
            {
                libNames.Add(libraries[i].Name);
            }

            // This is null when the context holds no "Object" item or that item isn't an
            // IGeometryComm. Both cases stop here with a warning.
            m_object = Context.GetDataItem("Object") as IGeometryComm;

            if (m_object == null)
            {
                DaylightMessageBox.Show("There's no object to add to the library.", "Add to Library",
                    MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }

            // This count excludes the first library, so it reaches zero when GetLibraries returns
            // at most one entry.
            if (libNames.Count == 0)
            {
                DaylightMessageBox.Show("There's no library to add to.\nCoolSim keeps your own parts in the User library, and it's missing from this installation.",
                    "Add to Library", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }

            // The catalog list starts with the first offered library, matching the first entry of
            // LibraryNames.
            List<string> catalogNames = getCatalogNames(libNames[0]);

            // The dialog always receives a non-null ObjectName, even for an unnamed object.
            Dictionary<string, object> data = new Dictionary<string, object>()
            {
                { "ObjectName", m_object.Name ?? string.Empty },
                { "LibraryNames", libNames },
                { "CatalogNames", catalogNames },
                // Suggested metadata for the dialog's fields.
                { "ModelName", LibraryEntry.DefaultModelName(m_object.GetFieldValue<string>("ModelName"), m_object.Name) },
                { "MakerName", LibraryEntry.DefaultMakerName(m_object.GetFieldValue<string>("MakerName")) }
            };

            CommandEventArgs cea = CreateCommandEventArgs("UpdateAndShowDialog", data);
            FireModelPropertyChanged(this, cea);
        }

        /// <summary>
        /// The GUID of the entry that Add would write over, or null when none (so Add writes a
        /// new entry).
        /// </summary>
        private string entryGuid(Dictionary<string, object> libraryData)
        {
            ILibraryComm lib = CoolSimApplication.GetLibrary(libraryData["Library"].ToString());
            if (lib == null)
            {
                return null;
            }

            // The name and maker are trimmed here exactly as in addObjectsToLibrary, so a lookup
            // matches what Add wrote.
            string modelName = libraryData["ModelName"].ToString().Trim();
            string makerName = libraryData["MakerName"].ToString().Trim();
            string catalog = libraryData["Catalog"].ToString();

            // A catalog without ModelName or MakerName columns can never hold a match, so it
            // counts as "no entry". The count check comes before the GUID lookup.
            if (!m_sqlConnect.HasColumns(lib, catalog, Context, "ModelName", "MakerName") ||
                m_sqlConnect.GetCommCountWhere(lib, LibraryEntry.NameAndMakerWhere(modelName, makerName), catalog, Context) == 0)
            {
                return null;
            }

            return m_sqlConnect.GetCommGUIDWhere(lib, modelName, makerName, catalog, Context);
        }

        /// <summary>
        /// Writes the selected object into the chosen catalog, taking the name and maker from the
        /// fields in the dialog. An object with the same name and maker in that catalog is
        /// replaced.
        /// </summary>
        private bool addObjectsToLibrary(Dictionary<string, object> libraryData)
        {
            if (!isDataValid(libraryData) || m_object == null)
            {
                return false;
            }

            string libName = libraryData["Library"].ToString();
            string catalog = libraryData["Catalog"].ToString();
            string modelName = libraryData["ModelName"].ToString().Trim();
            string makerName = libraryData["MakerName"].ToString().Trim();

            ILibraryComm lib = CoolSimApplication.GetLibrary(libName);
            LibraryComm libComm = (LibraryComm)lib.GetTable(catalog, Context).Parent;

            // The flag is true when GetLibraries returns two or fewer entries, which means at most
            // one library is offered, because the first is skipped.
            string placeDisplay = LibraryEntry.Place(libName, catalog,
                CoolSimApplication.GetLibraries().Count <= 2);

            // The existing entry is looked up before anything is inserted and deleted only once the
            // new one is confirmed, so the catalog keeps at most one entry per name and maker.
            string existingGuid = entryGuid(libraryData);

            // This check also sees the existing entry. If that entry has the selection's own GUID,
            // a copy with its own GUID goes into the library and the old entry is deleted after.
            bool selectionInLibrary = m_sqlConnect.GetCommCountWhere(lib,
                LibraryEntry.GuidWhere(m_object.GUID), catalog, Context) > 0;

            // Both fields are written onto the selection, so the scene object carries the name and
            // maker chosen in the dialog.
            m_object.SetFieldValue<string>("ModelName", modelName);
            m_object.SetFieldValue<string>("MakerName", makerName);

            // The GUID of the entry that got written, to find out afterwards that it's really
            // there.
            string addedGuid = m_object.GUID;

            // A group is handled first, whether or not it's already in the library, because it
            // always goes in as its exported copy.
            GeometryGroup group = m_object as GeometryGroup;
            if (group != null)
            {
                // A group exports as a single GroupComm, whose ModelName/MakerName the library
                // reads.
                IGeometryComm copy = group.GetGroupForExport(group, Context);
                copy.SetFieldValue<string>("ModelName", modelName);
                copy.SetFieldValue<string>("MakerName", makerName);
                addedGuid = copy.GUID;

                libComm.InsertInLibrary(catalog, copy, false, InsertIntoLibraryAction.InsertOrFail, Context);
            }
            else if (selectionInLibrary)
            {
                // Duplicated so the library entry has its own GUID.
                IGeometryComm copy = (IGeometryComm)m_object.Duplicate(m_object.Name);
                addedGuid = copy.GUID;

                libComm.InsertInLibrary(catalog, copy, false, InsertIntoLibraryAction.InsertOrFail, Context);
            }
            else
            {
                // The selection itself goes into the library, and the scene gets a copy of it
                // whose children have fresh GUIDs.
                IGeometryComm copy = (IGeometryComm)m_object.Duplicate(m_object.Name);
                // The children are collected once, then all detached under their old GUIDs before
                // any GUID changes. Removing after reassigning would look up GUIDs the copy
                // doesn't know.
                List<IGeometryComm> children = copy.GetAllGeometryChildren(Context);
                foreach (IGeometryComm child in children)
                {
                    copy.RemoveChildGeometry(child.GUID);
                }

                foreach (IGeometryComm child in children)
                {
                    // Fresh GUIDs keep the scene copy's children apart from the ones now stored
                    // with the selection in the library.
                    child.GUID = Guid.NewGuid().ToString();
                    copy.AddChildGeometry(child.GUID);
                }

                // Here the selection itself is inserted, so addedGuid stays m_object.GUID for the
                // check after Publish.
                libComm.InsertInLibrary(catalog, m_object, false, InsertIntoLibraryAction.InsertOrFail, Context);

                // The selection is replaced in the scene by the copy.
                GeometryDocument.RemoveObject(m_object, Context);
                GeometryDocument.AddGeometryObject(copy, true, true, Context);

                // The copy's children were rebuilt after it was duplicated, so its cached child
                // geometry is invalidated before it is redrawn.
                copy.InvalidateLocalChildGeometry(Context);
                copy.RefreshObject(Context);
            }

            // Publish runs before the verification count below, so the check reads the library
            // after the write.
            lib.Publish(Context);

            // The library can refuse a part without raising anything, so look for the entry that
            // was written.
            if (m_sqlConnect.GetCommCountWhere(lib, LibraryEntry.GuidWhere(addedGuid), catalog, Context) == 0)
            {
                DaylightMessageBox.Show("Couldn't add “" + modelName + "” to " + placeDisplay + ".\nThe library didn't take it. The Messages panel has the details.",
                    "Add to Library", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return false;
            }

            if (existingGuid != null && existingGuid != addedGuid)
            {
                libComm.DeleteGuidFromLibrary(catalog, existingGuid, Context);
                lib.Publish(Context);
            }

            // Add reports "Replaced" only when an entry with this name and maker existed before
            // the write.
            DaylightMessageBox.Show((existingGuid != null ? "Replaced “" : "Added “") + modelName + "” " +
                (existingGuid != null ? "in " : "to ") + placeDisplay + ".\nIt's ready to place from the Library panel in any model.",
                "Add to Library", MessageBoxButtons.OK, MessageBoxIcon.Information);
            return true;
        }

        /// <summary>
        /// Removes the object with this name and maker from the chosen catalog. A model that
        /// already placed this part keeps its copy.
        /// </summary>
        private bool removeObjectsFromLibrary(Dictionary<string, object> libraryData)
        {
            if (!isDataValid(libraryData))
            {
                return false;
            }

            string libName = libraryData["Library"].ToString();
            string catalog = libraryData["Catalog"].ToString();
            string modelName = libraryData["ModelName"].ToString().Trim();

            ILibraryComm lib = CoolSimApplication.GetLibrary(libName);

            string placeDisplay = LibraryEntry.Place(libName, catalog,
                CoolSimApplication.GetLibraries().Count <= 2);

            // The lookup uses the same trimmed name and maker as Add, so Remove finds exactly what
            // Add would replace.
            string guid = entryGuid(libraryData);
            if (guid == null)
            {
                DaylightMessageBox.Show("“" + modelName + "” isn't in " + placeDisplay + ".\nCheck the model name and maker, or pick another catalog.",
                    "Remove from Library", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }

            LibraryComm libComm = (LibraryComm)lib.GetTable(catalog, Context).Parent;
            // Only the library entry is deleted. Objects already placed in models are not touched
            // here.
            libComm.DeleteGuidFromLibrary(catalog, guid, Context);

            lib.Publish(Context);

            DaylightMessageBox.Show("Removed “" + modelName + "” from " + placeDisplay + ".\nModels that use it keep their copy.",
                "Remove from Library", MessageBoxButtons.OK, MessageBoxIcon.Information);
            return true;
        }

        /// <summary>
        /// Called when the chosen library changes — repopulates the catalog list.
        /// </summary>
        private void libraryChanged(Dictionary<string, object> libData)
        {
            // A missing or non-string selection is ignored, and the catalog list keeps its current
            // contents.
            if (libData.ContainsKey("SelectedLibraryName") && (libData["SelectedLibraryName"] is string))
            {
                string libName = libData["SelectedLibraryName"] as string;
                List<string> catalogNames = getCatalogNames(libName);

                Dictionary<string, object> reloadData = new Dictionary<string, object>() { { "CatalogNames", catalogNames } };
                CommandEventArgs cea = CreateCommandEventArgs("ReloadData", reloadData);
                FireModelPropertyChanged(this, cea);
            }
        }

        /// <summary>
        /// The catalogs (simple tables) of a library that can hold this kind of object.
        /// </summary>
        private List<string> getCatalogNames(string libName)
        {
            ILibraryComm lib = CoolSimApplication.GetLibrary(libName);

            // With no selection or an unknown library, the list comes back empty rather than null.
            if (m_object == null || lib == null)
            {
                return new List<string>();
            }

            // FindAll(lib.Contains) keeps only the table names the library reports it contains,
            // before filtering by the object's type.
            return LibraryEntry.CatalogsFor(m_object.Type, lib.GetTableNamesList(Context).FindAll(lib.Contains));
        }

        /// <summary>
        /// Are the library and catalog names given, and do the model name and maker pass the checks.
        /// </summary>
        private static bool isDataValid(Dictionary<string, object> libraryData)
        {
            object libObj;
            object catObj;
            object modelObj;
            object makerObj;
            // The checks short-circuit, so the names are read only after both values are known to
            // be strings. Empty library or catalog names fail. A missing or non-string model name
            // or maker reaches Problem as null, and any non-null result from Problem rejects the
            // data.
            return libraryData != null &&
                   libraryData.TryGetValue("Library", out libObj) && (libObj is string libName) &&
                   libraryData.TryGetValue("Catalog", out catObj) && (catObj is string catalog) &&
                   libName.Length > 0 && catalog.Length > 0 &&
                   LibraryEntry.Problem(libraryData.TryGetValue("ModelName", out modelObj) ? modelObj as string : null, "model name") == null &&
                   LibraryEntry.Problem(libraryData.TryGetValue("MakerName", out makerObj) ? makerObj as string : null, "maker") == null;
        }

        #endregion
    }
}

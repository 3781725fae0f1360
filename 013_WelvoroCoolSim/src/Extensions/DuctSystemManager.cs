/*
 * Backs a duct-editing panel. It reads the selected duct or diffuser from the context and fills a
 * ViewData snapshot with the object's position, size, movement and size limits, and optionally a
 * tree of the whole duct system. It then writes the panel's edits back to the geometry. Public
 * methods take loosely typed dictionaries, act on m_selectedObject, and most finish through
 * gatherCurrentData, so the snapshot, the selection and the hierarchy follow the edited geometry.
 * Lengths arrive and leave in the view unit held in m_lengthUnit and are converted to base units
 * before they touch geometry. GetViewData must run first, because it sets m_selectedObject and
 * m_lastSelectedObject, which most other entry points read.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Graphics.Setup;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Singletons;
using Welvoro.CoolSim.Comms;
using Welvoro.Graphics.Base;

namespace Welvoro.CoolSim.Extensions
{
    /// <summary>
    /// One instance serves one editing session. m_selectedObject is the object that every Update,
    /// Remove and Rename call acts on. It is reassigned by objectSelected, populateData and every
    /// gatherCurrentData call.
    /// </summary>
    public class DuctSystemManager
    {

        /// <summary>
        /// Tree of the duct system rooted at the root duct, rebuilt by computeDuctHierarchy. Each
        /// node carries a duct's name and GUID and its child ducts. Its diffusers are keyed by
        /// diffuser name with the GUID as value, so two diffusers of one duct with the same name
        /// cannot both be added.
        /// </summary>
        public class DuctHierarchy {
            public string Name = "";
            public string ID = "";
            public List<DuctHierarchy> SubDucts = new List<DuctHierarchy>();
            public Dictionary<string, string> Diffusers = new Dictionary<string, string>();
        }

        /// <summary>
        /// Snapshot handed to the panel by GetViewData. All lengths in it are in the unit named by
        /// Unit, converted from base units by gatherCurrentData, and which limits it holds depends
        /// on ObjectType: MainDuct, SubDuct or Diffuser.
        /// </summary>
        public class ViewData {
            public DuctHierarchy Hierarchy  = new DuctHierarchy();
            /// <summary>
            /// GUID of the object gathered last; RefreshData finds the geometry again through it.
            /// </summary>
            public string SelectedObject = "";
            public string SelectedObjectName = "";
            public string ObjectType = "";
            public string Unit = "";
            public TripletComm CurrentPosition = new TripletComm();
            public TripletComm CurrentSize = new TripletComm();
            /// <summary>
            /// MinMovementLimit and MaxMovementLimit bound centre positions that keep the object
            /// inside its parent. The Allowed pair is the looser range a sub-duct may reach while
            /// still overlapping its parent by 0.0508. For main ducts and diffusers both pairs hold
            /// the same values.
            /// </summary>
            public TripletComm MinMovementLimit = new TripletComm();
            public TripletComm MaxMovementLimit = new TripletComm();
            public TripletComm AllowedMinMovementLimit = new TripletComm();
            public TripletComm AllowedMaxMovementLimit = new TripletComm();
            public TripletComm MinimumSize = new TripletComm();
            public TripletComm MaximumSize = new TripletComm();
            /// <summary>
            /// For a diffuser this holds the normal of its plane: XY gives Z, XZ gives Y and YZ
            /// gives X.
            /// </summary>
            public Axis Axis;
            /// <summary>
            /// LockState, CanConnect and ConnectedState are filled only for sub-ducts. For other
            /// types they keep the defaults or the values of the last sub-duct gathered, because
            /// the same ViewData instance is reused.
            /// </summary>
            public bool LockState;
            public bool CanConnect = true;
            public bool ConnectedState;
            /// <summary>
            /// Name of the sub-duct face that meets its parent, such as X-Max; empty when the face
            /// is unknown.
            /// </summary>
            public string ConnectedFace = "";
            /// <summary>
            /// The default equals the lower clamp of 5 applied in UpdateDiffuserPercentageOpening.
            /// </summary>
            public int DiffuserPercentageOpening = 5;
        }

        /// <summary>
        /// Length units the panel can show. getLengthUnitEnum and getLengthUnitString map them to
        /// and from the strings m, cm, mm, ft, in and U.
        /// </summary>
        private enum LengthUnit { 
            M,
            CM,
            MM,
            FT,
            IN,
            U
        }


        /// <summary>
        /// Unit in which values enter and leave ViewData. populateData sets it from the preferences
        /// and UpdateUnits changes it.
        /// </summary>
        private LengthUnit m_lengthUnit;
        /// <summary>
        /// Object every edit entry point acts on. gatherCurrentData overwrites it with whatever it
        /// gathers, so adding a duct moves the selection to the new duct and removing a child moves
        /// it to the parent.
        /// </summary>
        private IGeometryComm m_selectedObject;
        /// <summary>
        /// GUID-to-duct map, filled only by computeDuctHierarchy. AddDuct and AddDiffuser find the
        /// parent through it and return without a message if the GUID is absent, so they depend on
        /// HasDuctTree having been true during an earlier gather.
        /// </summary>
        private Dictionary<string, NewDuct> m_guidsToDucts = new Dictionary<string, NewDuct>();
        private ViewData m_viewData = new ViewData();
        /// <summary>
        /// Null until computeDuctHierarchy first runs; gatherCurrentData copies it into
        /// ViewData.Hierarchy in either case.
        /// </summary>
        private DuctHierarchy m_ductHierarchy;
        /// <summary>
        /// Object whose highlight objectSelected clears before it highlights the newly selected
        /// one.
        /// </summary>
        private IGeometryComm m_lastSelectedObject;
        private ICommContext m_context;
        private CoolSimApplication m_application;
        private IGeometryDocument m_geometryDocument;
        private CoolSimDoc m_coolSimDocument;

        private bool m_hasTree;
        /// <summary>
        /// When true, every gatherCurrentData rebuilds the hierarchy and the GUID map from the root
        /// duct, and RenameObject patches the new name into the existing tree.
        /// </summary>
        public bool HasDuctTree
        {
            get { return m_hasTree; }
            set { m_hasTree = value; }
        }

        /// <summary>
        /// Resolves the application and the root document once. The casts use as, so a context
        /// whose document is not a CoolSimDoc or an IGeometryDocument leaves the matching field
        /// null.
        /// </summary>
        public DuctSystemManager(ICommContext context) {
            m_context = context;
            m_application = m_context.CurrentApplication as CoolSimApplication;
            m_geometryDocument = context.CurrentRootDocument as IGeometryDocument;
            m_coolSimDocument = context.CurrentRootDocument as CoolSimDoc;
        }

        /// <summary>
        /// Repopulates from the context's Object data item before returning, so each call resets
        /// the selection to that object and recomputes everything. The returned instance is the
        /// shared m_viewData, which later calls keep changing in place.
        /// </summary>
        public ViewData GetViewData() {
            populateData();
            return m_viewData;
        }

        /// <summary>
        /// Moves the selected object to data[Position] in the view unit. For a main duct this is a
        /// TripletComm giving its min corner. For a sub-duct or diffuser it is a PairComm giving
        /// its in-plane centre relative to the parent's min corner. Any failure, including a
        /// missing key or no selection, is rethrown as a new exception whose message starts with
        /// Invalid Input Data.
        /// </summary>
        public void UpdateObjectPosition(Dictionary<string, object> data) {
            try {
                IGeometryComm g = m_selectedObject;

                double backupX = g.Transform.Translation.X.Value;
                double backupY = g.Transform.Translation.Y.Value;
                double backupZ = g.Transform.Translation.Z.Value;

                Dictionary<string, object> backup = new Dictionary<string, object>();
                backup.Add("OriginalX", backupX);
                backup.Add("OriginalY", backupY);
                backup.Add("OriginalZ", backupZ);

                string geometryType = getGeometryType(g);

                switch (geometryType)
                {
                    case "MainDuct":

                        // Snapping is turned off for the move and the earlier flags are restored
                        // afterwards, so a main duct lands exactly at the typed corner. If the
                        // update throws, the restore lines are skipped.
                        bool backupUsePref = g.UsePreferencesForSnap;
                        bool backupIsAuto = g.IsAutoSnap;

                        g.UsePreferencesForSnap = false;
                        g.IsAutoSnap = false;

                        TripletComm mainDuctNewPosition = data["Position"] as TripletComm;
                        updateMainDuctPosition(g as NewDuct, mainDuctNewPosition);

                        g.IsAutoSnap = backupIsAuto;
                        g.UsePreferencesForSnap = backupUsePref;

                        break;
                    case "SubDuct":
                        // The as cast yields null when Position is not a PairComm; that then fails
                        // inside the helper and is reported through the catch below.
                        PairComm subDuctNewPosition = data["Position"] as PairComm;
                        updateSubDuctPosition(g as NewDuct, subDuctNewPosition);

                        (g as NewDuct).NeedManualRepair = true;

                        break;
                    case "Diffuser":
                        PairComm diffuserNewPosition = data["Position"] as PairComm;
                        updateDifuserPosition(g as Diffuser, diffuserNewPosition);

                        break;
                    default:
                        throw new System.Exception("Unknown Geometry Type.");
                }

                // Refresh and change notification run for every accepted type; the default case
                // throws before reaching them.
                g.RefreshObject(m_context);
                m_context.CurrentRootDocument.DocumentHasChanged(m_context);

            }
            catch (System.Exception e)
            {
                // The original exception type is dropped; only its message survives behind the
                // prefix.
                throw new System.Exception("Invalid Input Data.\n" + e.Message);
            }
        }

        /// <summary>
        /// Resizes the selected object from data[Size] in the view unit. A sub-duct also needs
        /// data[LengthDirection], Positive or Negative, to decide which end stays put when its
        /// length changes. Errors are rethrown with the Invalid Input Data prefix.
        /// </summary>
        public void UpdateObjectSize(Dictionary<string, object> data) {
            try {

                IGeometryComm g = m_selectedObject;

                double backupX = g.Transform.Translation.X.Value;
                double backupY = g.Transform.Translation.Y.Value;
                double backupZ = g.Transform.Translation.Z.Value;

                Dictionary<string, object> backup = new Dictionary<string, object>();
                backup.Add("OriginalX", backupX);
                backup.Add("OriginalY", backupY);
                backup.Add("OriginalZ", backupZ);

                string geometryType = getGeometryType(g);

                switch (geometryType) { 
                    case "MainDuct":
                        TripletComm mainDuctSize = data["Size"] as TripletComm;
                        updateMainDuctSize(g as NewDuct, mainDuctSize);

                        break;
                    case "SubDuct":
                        TripletComm subDuctSize = data["Size"] as TripletComm;
                        // Read only for sub-ducts; a missing key throws and is reported as Invalid
                        // Input Data.
                        string lengthDirection = data["LengthDirection"] as string;
                        updateSubDuctSize(g as NewDuct, subDuctSize, lengthDirection);
                        break;
                    case "Diffuser":
                        TripletComm diffuserSize = data["Size"] as TripletComm;
                        updateDiffuserSize(g as Diffuser, diffuserSize);
                        break;
                    default:
                        throw new System.Exception("Unknown Geometry Type.");
                }

                g.RefreshObject(m_context);
                m_context.CurrentRootDocument.DocumentHasChanged(m_context);
            
            }
            catch (System.Exception e)
            {
                throw new System.Exception("Invalid Input Data.\n" + e.Message);
            }
        }
        /// <summary>
        /// Changes the axis of a main duct only; sub-ducts and diffusers reach the default case and
        /// throw. data[Axis] must hold a boxed Axis or the cast throws. DocumentHasChanged is
        /// raised even when updateMainDuctAxis refused the change because the duct has children.
        /// </summary>
        public void UpdateObjectAxis(Dictionary<string, object> data)
        {
            try
            {
                Axis axis = (Axis)data["Axis"];

                IGeometryComm g = m_selectedObject;

                string geometryType = getGeometryType(g);

                switch (geometryType)
                {
                    case "MainDuct":
                        updateMainDuctAxis(g as NewDuct, axis);
                        m_context.CurrentRootDocument.DocumentHasChanged(m_context);
                        break;
                    default:
                        throw new Exception("Invalid geometry.");
                }
            }
            catch (System.Exception e)
            {
                throw new System.Exception("Invalid Input Data.\n" + e.Message);
            }
        }

        /// <summary>
        /// Adds a new duct by fetching details from editor data items.
        /// </summary>
        public void AddDuctOnSelectedFace()
        {
            // Works from the editor's Object data item and the duct's CurrentClickedPosition
            // rather than from a dictionary. The clicked face decides where the new duct attaches,
            // and the click point decides where along that face it sits.
            object selectedObject = m_context.GetDataItem("Object");

            if (selectedObject == null || !(selectedObject is NewDuct))
            {
                throw new System.Exception("Invalid Input Object");
            }

            NewDuct selectedDuct = selectedObject as NewDuct;

            // A duct whose ConnectedState is set gets nothing attached; the user is told, and the
            // method returns without changes.
            if (selectedDuct.ConnectedState)
            {
                DaylightMessageBox.Show("Nothing was added.\nThe selected duct is already connected at that face.", "Duct Designer", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return;
            }
            // The variable is reused to hold the face name found from the click point: X-Min to
            // Z-Max, or Unknown.
            selectedObject = getSelectedFace(selectedDuct);

            TripletComm newDuctSize;
            TripletComm newDuctTranslation;
            Axis newDuctAxis;

            getDuctPropertiesBasedOnSelectedFace(selectedDuct, (string)selectedObject,true,
                out newDuctSize, out newDuctTranslation, out newDuctAxis);

            // Snapping is off for the new duct so the computed translation is used as it stands.
            NewDuct duct = new NewDuct();
            duct.IsAutoSnap = false;
            duct.UsePreferencesForSnap = false;
            duct.Axis = newDuctAxis;
            duct.ConnectedFace = getSelectedFace((string)selectedObject);

            setObjectSize(duct, newDuctSize);
            setObjectTranslation(duct, newDuctTranslation);

            // Records the starting size and translation as OldSize and OldTranslation before the
            // duct is added.
            updateObjectBackupValues(duct);

            // AddNewObject returns false when the duct cannot be added. In that case nothing else
            // changes and the user is told that the duct would extend outside the room.
            if (!selectedDuct.AddNewObject(duct, m_context))
            {
                DaylightMessageBox.Show("Nothing was added.\nThe new duct would extend outside the room.", "Duct Designer", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return;
            }

            // After a successful add, the name goes through paraAllignedName, the duct is selected
            // in the graphics engine and the editor opens on it. The manager's own ViewData is not
            // gathered here.
            removeSpacesFromObjectName(duct);
            m_coolSimDocument.GraphicsEngine.Select(duct.GUID);
            IGeometryDocument document = m_context.CurrentRootDocument as IGeometryDocument;
            ((m_context.CurrentApplication as CoolSimApplication)["GraphicsEngine"] as GraphicsComm).OpenEditor(document, duct, m_context);

        }

        /// <summary>
        /// Same flow as AddDuctOnSelectedFace, but it builds a flat Diffuser on the clicked face
        /// instead of a duct. The diffuser is marked as not selectable on its own, and the parent
        /// duct is refreshed before the editor opens on the diffuser.
        /// </summary>
        public void AddDiffuserOnSelectedFace()
        {
            object selectedObject = m_context.GetDataItem("Object");

            if (selectedObject == null || !(selectedObject is NewDuct))
            {
                throw new System.Exception("Invalid Input Object");
            }

            NewDuct selectedDuct = selectedObject as NewDuct;

            if (selectedDuct.ConnectedState)
            {
                DaylightMessageBox.Show("Nothing was added.\nThe selected duct is already connected at that face.", "Duct Designer", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return;
            }

            selectedObject = getSelectedFace(selectedDuct);

            TripletComm diffuserSize;
            TripletComm diffuserTranslation;
            DiffuserPlane diffuserPlane;

            getDiffuserPropertiesBasedOnSelectedFace(selectedDuct, (string)selectedObject, true, 
                out diffuserSize, out diffuserTranslation, out diffuserPlane);

            Diffuser diffuser = new Diffuser();
            diffuser.IsAutoSnap = false;
            diffuser.UsePreferencesForSnap = false;
            diffuser.Plane = diffuserPlane;
            setObjectSize(diffuser, diffuserSize);
            setObjectTranslation(diffuser, diffuserTranslation);
            diffuser.ConnectedFace = getSelectedFace((string)selectedObject);
            selectedDuct.AddNewObject(diffuser, m_context);
            removeSpacesFromObjectName(diffuser);
            diffuser.CanBeSelectedIndividually = false;

            selectedDuct.RefreshObject(m_context);

            IGeometryDocument document = m_context.CurrentRootDocument as IGeometryDocument;
            ((m_context.CurrentApplication as CoolSimApplication)["GraphicsEngine"] as GraphicsComm).OpenEditor(document, diffuser, m_context);

        }

        /// <summary>
        ///  Adds a new duct on the given face of the given parent duct.
        /// </summary>
        public void AddDuct(Dictionary<string,object> data)
        {

            // Panel-side version of the add. data[ParentDuct] is a GUID from the hierarchy and
            // data[SelectedFace] is a face name such as Y-Max. When either is missing or not a
            // string, or the GUID is not in m_guidsToDucts, the method returns without any
            // message.
            if (!data.ContainsKey("ParentDuct") || !(data["ParentDuct"] is string)
                || !data.ContainsKey("SelectedFace") || !(data["SelectedFace"] is string))
                return;

            string parentDuctID = data["ParentDuct"] as string;
            string selectedFace = data["SelectedFace"] as string;

            if (!m_guidsToDucts.ContainsKey(parentDuctID))
                return;

            NewDuct parentDuct = m_guidsToDucts[parentDuctID];

            if (parentDuct.ConnectedState)
            {
                DaylightMessageBox.Show("Nothing was added.\nThe selected duct is already connected at that face.", "Duct Designer", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return;
            }

            TripletComm newDuctSize;
            TripletComm newDuctTranslation;
            Axis newDuctAxis;

            // useClickPoint is false, so the new duct is centred on the parent's face instead of
            // following a click.
            getDuctPropertiesBasedOnSelectedFace(parentDuct, selectedFace,false,
                out newDuctSize, out newDuctTranslation, out newDuctAxis);

            NewDuct duct = new NewDuct();
            duct.IsAutoSnap = false;
            duct.UsePreferencesForSnap = false;
            duct.Axis = newDuctAxis;
            duct.ConnectedFace = getSelectedFace(selectedFace);

            setObjectSize(duct, newDuctSize);
            setObjectTranslation(duct, newDuctTranslation);

            updateObjectBackupValues(duct);

            // AddNewObject returns true when the duct was added. The variable named outside holds
            // that success flag, so false leads to the message below.
            bool outside = parentDuct.AddNewObject(duct, m_context);

            if (!outside)
            {
                DaylightMessageBox.Show("Nothing was added.\nThe new duct would extend outside the room.", "Duct Designer", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return;
            }

            removeSpacesFromObjectName(duct);
            // The parent's backup values are refreshed too. Then gatherCurrentData makes the new
            // duct the selected object and, with HasDuctTree, rebuilds the hierarchy and the GUID
            // map so the new duct can itself serve as a parent.
            updateObjectBackupValues(parentDuct);
            gatherCurrentData(duct);

            // DeselectAll clears the graphics selection here, whereas AddDuctOnSelectedFace
            // selects the new duct.
            m_coolSimDocument.GraphicsEngine.DeselectAll();
            m_context.CurrentRootDocument.DocumentHasChanged(m_context);

        }

        /// <summary>
        /// Adds a diffuser centred on the named face of the parent duct found by GUID. It has the
        /// same input checks and silent returns as AddDuct, and the new diffuser becomes the
        /// selected object through gatherCurrentData.
        /// </summary>
        public void AddDiffuser(Dictionary<string, object> data)
        {

            if (!data.ContainsKey("ParentDuct") || !(data["ParentDuct"] is string)
                || !data.ContainsKey("SelectedFace") || !(data["SelectedFace"] is string))
                return;

            string parentDuctID = data["ParentDuct"] as string;
            string selectedFace = data["SelectedFace"] as string;

            if (!m_guidsToDucts.ContainsKey(parentDuctID))
                return;

            NewDuct parentDuct = m_guidsToDucts[parentDuctID];

            if (parentDuct.ConnectedState)
            {
                DaylightMessageBox.Show("Nothing was added.\nThe selected duct is already connected at that face.", "Duct Designer", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return;
            }

            TripletComm diffuserSize;
            TripletComm diffuserTranslation;
            DiffuserPlane plane;

            getDiffuserPropertiesBasedOnSelectedFace(parentDuct, selectedFace, false, 
                out diffuserSize, out diffuserTranslation, out plane);

            Diffuser diffuser = new Diffuser();
            diffuser.IsAutoSnap = false;
            diffuser.UsePreferencesForSnap = false;
            diffuser.Plane = plane;
            setObjectSize(diffuser, diffuserSize);
            setObjectTranslation(diffuser, diffuserTranslation);
            diffuser.ConnectedFace = getSelectedFace(selectedFace);
            parentDuct.AddNewObject(diffuser, m_context);
            removeSpacesFromObjectName(diffuser);
            diffuser.CanBeSelectedIndividually = false;

            parentDuct.RefreshObject(m_context);

            gatherCurrentData(diffuser);

            m_coolSimDocument.GraphicsEngine.DeselectAll();
            m_context.CurrentRootDocument.DocumentHasChanged(m_context);
        }

        /// <summary>
        /// Makes the object with GUID data[SelectedObject] the target of later edits, moves the
        /// graphics highlight from the previous object to it, and gathers its data.
        /// m_lastSelectedObject must already be set, which populateData does. A GUID that is not in
        /// the document throws No Geometry Found before any state changes.
        /// </summary>
        public void objectSelected(Dictionary<string, object> data) {

            String guid = data["SelectedObject"] as string;

            IGeometryComm g = m_geometryDocument.FindObject<IGeometryComm>(guid, m_context);

            if (g == null)
            {
                throw new System.Exception("No Geometry Found.");
            }

            m_selectedObject = g;

            //remove the highlight for the last selected object
            if (m_lastSelectedObject is NewDuct)
            {
                ((NewDuct)m_lastSelectedObject).HighlightInGraphics = false;
            }
            else if (m_lastSelectedObject is Diffuser)
            {
                ((Diffuser)m_lastSelectedObject).HighlightInGraphics = false;
            }

            //Add the highlight for the current selected object
            if (g is NewDuct)
            {
                ((NewDuct)g).HighlightInGraphics = true;
            }
            else if (g is Diffuser)
            {
                ((Diffuser)g).HighlightInGraphics = true;
            }

            //refresh the last object
            if (m_lastSelectedObject.GetGeometryParent(m_context) != null)
                m_lastSelectedObject.RefreshObject(m_context);

            //refresh the selected object
            g.RefreshObject(m_context);

            // Stored after the refresh so the next selection knows which object to un-highlight.
            m_lastSelectedObject = g;

            gatherCurrentData(g);

        }


        /// <summary>
        /// This is the function responsible for removing an object.
        /// </summary>
        public void RemoveObject(Dictionary<string, object> data)
        {
            // Deletes the selected sub-duct or diffuser from its parent duct. A main duct has no
            // duct parent and is refused with Unable to find parent duct. Errors are rethrown with
            // the Invalid Input Data prefix, so a failed sub-duct removal reads Invalid Input
            // Data, then Unable to remove duct, then the inner message.
            try
            {
                IGeometryComm geom = m_selectedObject;
                IGeometryComm parentGeometryComm = geom.GetGeometryParent(m_context);

                if (parentGeometryComm == null || !(parentGeometryComm is NewDuct))
                    throw new Exception("Unable to find parent duct.\n");

                NewDuct parentDuct = parentGeometryComm as NewDuct;
                string geometryType = getGeometryType(geom);

                // Stays false when the user cancels the sub-duct dialog, so nothing is refreshed
                // and the selection is kept.
                bool toRefreshParent = false;
                if (geometryType == "SubDuct")
                {
                    toRefreshParent = removeSubDuct(parentDuct, (NewDuct)geom);
                }
                else if (geometryType == "Diffuser")
                {
                    removeDiffuser(parentDuct, (Diffuser)geom);
                    toRefreshParent = true;
                }

                if (toRefreshParent)
                {
                    parentGeometryComm.RefreshObject(m_context);
                    // After the removal the parent becomes the selected object and, with a tree,
                    // the hierarchy is rebuilt without the removed entry.
                    gatherCurrentData(parentDuct);
                    m_context.CurrentRootDocument.DocumentHasChanged(m_context);
                }

            }
            catch (System.Exception e)
            {
                throw new System.Exception("Invalid Input Data.\n" + e.Message);
            }
        }
        /// <summary>
        /// Points a sub-duct the other way along its axis when data[LengthDirection] asks for
        /// Positive while it points negative, or for Negative while it points positive. A matching
        /// direction or any other string leaves the axis alone, but the Repair, refresh and change
        /// notice still run.
        /// </summary>
        public void UpdateSubDuctLengthDirection(Dictionary<string, object> data)
        {
            try {

                string lengthDirection = data["LengthDirection"] as string;

                IGeometryComm geometry = m_selectedObject;
                string geometryType = getGeometryType(geometry);

                switch (geometryType)
                {
                    case "SubDuct":
                        updateSubDuctLengthDirection(geometry as NewDuct, lengthDirection);
                        m_selectedObject.Repair(new Dictionary<string, object> { { "UseLock", true } }, m_context);
                        m_selectedObject.RefreshObject(m_context);
                        gatherCurrentData(geometry);
                        m_context.CurrentRootDocument.DocumentHasChanged(m_context);
                        break;
                    default:
                        throw new Exception("Invalid geometry.");
                }
            }
            catch (System.Exception e)
            {
                throw new System.Exception("Invalid Input Data.\n" + e.Message);
            }
        }

        /// <summary>
        /// Rebuilds ViewData from the geometry whose GUID was gathered last, so changes made
        /// outside this manager show up. If that object is no longer in the document, the lookup
        /// returns null and No Geometry Found is thrown.
        /// </summary>
        public void RefreshData() {
            String guid = m_viewData.SelectedObject;

            IGeometryComm g = m_geometryDocument.FindObject<IGeometryComm>(guid, m_context);

            if (g == null)
            {
                throw new System.Exception("No Geometry Found.");
            }

            gatherCurrentData(g);

        }
        /// <summary>
        /// Renames the selected object with the typed name passed through
        /// ModelBase.paraAllignedName. With a tree, the new name is patched into the existing
        /// hierarchy instead of rebuilding it.
        /// </summary>
        public void RenameObject(Dictionary<string, object> data) {
            try
            {
                String nam = data["NewName"] as string;
                IGeometryComm g = m_selectedObject;
                g.Name = Welvoro.CoolSim.Forms.Models.ModelBase.paraAllignedName(nam);

                if (HasDuctTree)
                {
                    updateObjectHierarchy(g);
                }
                   

                g.RefreshObject(m_context);
                m_viewData.SelectedObjectName = g.Name;
                m_context.CurrentRootDocument.DocumentHasChanged(m_context);
            }
            catch (System.Exception e)
            {
                throw new System.Exception("Invalid Input Data.\n" + e.Message);
            }
        }

        /// <summary>
        /// Sets LockState on any selected duct, main or sub. The cast throws if data[LockState] is
        /// not a boxed bool, and unlike in most setters here that error is not wrapped.
        /// </summary>
        public void UpdateSubDuctLockState(Dictionary<string, object> data) {
            Boolean state = (Boolean)data["LockState"];

            IGeometryComm geometry = m_selectedObject;

            if (geometry is NewDuct)
            {
                (geometry as NewDuct).LockState = state;
                (geometry as NewDuct).RefreshObject(m_context);
                gatherCurrentData(geometry);
                m_context.CurrentRootDocument.DocumentHasChanged(m_context);
            }
            else {
                throw new Exception("Invalid geometry.");
            }
        }  
        /// <summary>
        /// Turning the connection on asks SetConnectedState. When that reports failure, the duct is
        /// explicitly set back to unconnected and the user is told that no inline objects were
        /// found. Turning it off calls SetConnectedState(false) directly.
        /// </summary>
        public void UpdateSubDuctConnectedState(Dictionary<string, object> data) {
            Boolean state = (Boolean)data["ConnectedState"];

            IGeometryComm geometry = m_selectedObject;

            if (geometry is NewDuct)
            {
                NewDuct ductGeometry = geometry as NewDuct;

                if (state)
                {
                    if (ductGeometry.SetConnectedState(true, m_context))
                    {
                        ductGeometry.RefreshObject(m_context);
                        gatherCurrentData(geometry);
                    }
                    else
                    {
                        ductGeometry.SetConnectedState(false, m_context);
                        ductGeometry.RefreshObject(m_context);
                        gatherCurrentData(geometry);
                        DaylightMessageBox.Show("No inline objects were found.\nThe duct was left unconnected.", "Duct Designer", MessageBoxButtons.OK, MessageBoxIcon.Hand);

                    }
                }
                else
                {
                    ductGeometry.SetConnectedState(false, m_context);
                    ductGeometry.RefreshObject(m_context);
                    gatherCurrentData(geometry);
                }
                m_context.CurrentRootDocument.DocumentHasChanged(m_context);
            }
            else
            {
                throw new Exception("Invalid geometry.");
            }
        }

        /// <summary>
        /// Switches the view unit to data[CurrentUnit] (m, cm, mm, ft, in or U; anything else
        /// becomes m) and regathers. ViewData values are re-expressed in that unit, and later
        /// inputs are read in it too.
        /// </summary>
        public void UpdateUnits(Dictionary<string, object> data)
        {

            string newUnit = (string)data["CurrentUnit"];
            m_lengthUnit = getLengthUnitEnum(newUnit);
            gatherCurrentData(m_selectedObject);

        }

        /// <summary>
        /// Lengthens the selected duct through NewDuct.ExtendToNextObject after saving its size and
        /// position as backup values. A selection that is not a duct, or none, does nothing.
        /// </summary>
        public void ExtendToNextObject(Dictionary<string, object> data)
        {
            IGeometryComm geometry = m_selectedObject;

            if (geometry != null && geometry is NewDuct)
            {
                NewDuct ducl = geometry as NewDuct;
                updateObjectBackupValues(ducl);
                ducl.ExtendToNextObject(true, false, false, m_context);
                ducl.RefreshObject(m_context);
                gatherCurrentData(geometry);
                m_context.CurrentRootDocument.DocumentHasChanged(m_context);
            }
        }
        /// <summary>
        /// Clamps data[PercentageOpening] into 5..100 before storing it: 0 becomes 5 and 150
        /// becomes 100. The value must be a boxed int, or the cast fails into the Invalid Input
        /// Data exception.
        /// </summary>
        public void UpdateDiffuserPercentageOpening(Dictionary<string, object> data) {
            try
            {
                IGeometryComm geometry = m_selectedObject;

                if (!(geometry is Diffuser))
                    throw new Exception("Invalid Geometry.");

                int openPercentage = (int)data["PercentageOpening"];

                if (openPercentage < 5)
                    openPercentage = 5;
                else if (openPercentage > 100)
                    openPercentage = 100;

                Diffuser diffuser = geometry as Diffuser;
                // Stored as a double on the diffuser; gatherCurrentData reads it back truncated to
                // an int.
                diffuser.PercentOpenArea.Value = (double)openPercentage;
                m_context.CurrentRootDocument.DocumentHasChanged(m_context);

                gatherCurrentData(diffuser);
            }
            catch (System.Exception e)
            {
                throw new System.Exception("Invalid Input Data.\n" + e.Message);
            }
        }

        /// <summary>
        /// Ends editing of the selected object by clearing its highlight and refreshing it; no
        /// geometry values change here.
        /// </summary>
        public void ApplyModifications(Dictionary<string, object> data)
        {
            IGeometryComm geometry = m_selectedObject;

            if(geometry is NewDuct)
                (geometry as NewDuct).HighlightInGraphics = false;
            else if(geometry is Diffuser)
                (geometry as Diffuser).HighlightInGraphics = false;

            geometry.RefreshObject(m_context);
        }
       
        /// <summary>
        /// Same steps as ApplyModifications: the highlight is cleared and the object is refreshed.
        /// </summary>
        public void RestoreSystem(Dictionary<string, object> data)
        {
            IGeometryComm geometry = m_selectedObject;

            if (geometry is NewDuct)
                (geometry as NewDuct).HighlightInGraphics = false;
            else if (geometry is Diffuser)
                (geometry as Diffuser).HighlightInGraphics = false;

            geometry.RefreshObject(m_context);
        }

        /// <summary>
        /// Takes the duct's new min corner in view units and stores the centre, because Translation
        /// is the centre of the box. For example, start X 1.0 and size X 2.0 in base units give
        /// translation X 2.0. Repair with UseLock then runs in Translate mode.
        /// </summary>
        private void updateMainDuctPosition(NewDuct duct, TripletComm startPosition) {

            duct.RepairMode = NewDuct.DuctRepairMode.Translate;
            updateObjectBackupValues(duct);

            TripletComm newPosition = getValuesInBaseUnit(startPosition);

            duct.Transform.Translation.X.Value = newPosition.X.Value + duct.Size.X.Value * 0.5;
            duct.Transform.Translation.Y.Value = newPosition.Y.Value + duct.Size.Y.Value * 0.5;
            duct.Transform.Translation.Z.Value = newPosition.Z.Value + duct.Size.Z.Value * 0.5;

            duct.Repair(new Dictionary<string, object>(){{ "UseLock",true}}, m_context);

            gatherCurrentData(duct);
        }
        /// <summary>
        /// Resizes a main duct while keeping its min corner fixed, so the centre moves by half of
        /// each size change. For example, centre X 5 with size X going from 2 to 3 gives centre X
        /// 5.5, and the min corner stays at 4. setObjectSize first raises components below the
        /// duct's MinimumSize, and the differences use the raised size.
        /// </summary>
        private void updateMainDuctSize(NewDuct duct, TripletComm size) {

            duct.RepairMode = NewDuct.DuctRepairMode.ModifySize;
            updateObjectBackupValues(duct);

            TripletComm newSize = getValuesInBaseUnit(size);
            setObjectSize(duct, newSize);

            // OldSize was set by updateObjectBackupValues above; without that call before
            // setObjectSize, the differences would be measured against stale values.
            double differenceX = duct.Size.X.Value - duct.OldSize.X.Value;
            double differenceY = duct.Size.Y.Value - duct.OldSize.Y.Value;
            double differenceZ = duct.Size.Z.Value - duct.OldSize.Z.Value;

            setObjectTranslation(duct, new TripletComm(duct.Transform.Translation.X.Value + differenceX * 0.5,
                    duct.Transform.Translation.Y.Value + differenceY * 0.5,
                    duct.Transform.Translation.Z.Value + differenceZ * 0.5));

            duct.Repair(new Dictionary<string, object>() { { "UseLock", true } }, m_context);

            gatherCurrentData(duct);

            // The repair mode goes back to Translate, the mode that position updates and most
            // other helpers here leave the duct in.
            duct.RepairMode = NewDuct.DuctRepairMode.Translate;

        }

        /// <summary>
        /// Refuses with a message when the duct has any sub-ducts or diffusers, leaving everything
        /// untouched. Otherwise NewDuct.UpdateAxis changes the axis, the duct is repaired in
        /// ModifySize mode with UseLock, and it is left in Translate mode.
        /// </summary>
        private void updateMainDuctAxis(NewDuct duct, Axis axis) {


            if (duct.Subducts.Count > 0 || duct.Diffusers.Count > 0)
            {
                DaylightMessageBox.Show("The axis can't change while this duct has sub-ducts or diffusers.\nRemove them first, then change the axis.", "Duct Designer",MessageBoxButtons.OK,MessageBoxIcon.Hand);
                return;
            }
            updateObjectBackupValues(duct);

            duct.UpdateAxis(axis, m_context);

            duct.RepairMode = NewDuct.DuctRepairMode.ModifySize;
            duct.Repair(new Dictionary<string, object>() { { "UseLock", true } }, m_context);

            duct.Repair(new Dictionary<string, object>() { { "UseLock", true } }, m_context);
            duct.RepairMode = NewDuct.DuctRepairMode.Translate;

            duct.RefreshObject(m_context);

            gatherCurrentData(duct);

        }

        /// <summary>
        /// The largest main duct size is the room's size. When the room's CeilingReturn flag is
        /// set, the Y limit is instead the Y of the Second triple returned by GetAllBounds. A
        /// parent that is not a Room throws, and gatherCurrentData lets that propagate.
        /// </summary>
        private TripletComm getMainDuctMaxSize(NewDuct duct) {

            try
            {
                IGeometryComm parent = duct.GetGeometryParent(m_context);

                if (parent == null || !(parent is Room))
                    throw new Exception("Geometry parent not found for duct.");

                Room parentRoom = parent as Room;

                TripletComm maxLimit = new TripletComm();
                if (parentRoom.CeilingReturn)
                {
                    CBTuple<DoubleTriple> t = parentRoom.GetAllBounds(m_context);

                    maxLimit.X.Value = parentRoom.Size.X.Value;
                    maxLimit.Y.Value = t.Second.Y;
                    maxLimit.Z.Value = parentRoom.Size.Z.Value;
                }
                else
                {
                    maxLimit.X.Value = parentRoom.Size.X.Value;
                    maxLimit.Y.Value = parentRoom.Size.Y.Value;
                    maxLimit.Z.Value = parentRoom.Size.Z.Value;
                }
                return maxLimit;
            }
            catch (System.Exception e)
            {
                throw new System.Exception(e.Message);
            }
        }

        /// <summary>
        /// Fixed minimum of 0.0508 base units on each axis, the same floor used for sub-ducts and
        /// diffusers.
        /// </summary>
        private TripletComm getMainDuctMinSize(NewDuct duct) {
            return new TripletComm(0.0508, 0.0508, 0.0508);
        }
        /// <summary>
        /// Gives the same values as getMainDuctMaxSize: the duct's min corner may be placed up to
        /// the room size, or up to the GetAllBounds Y when CeilingReturn is set.
        /// </summary>
        private TripletComm getMainDuctMovementMaxLimit(NewDuct duct) {

            try
            {
                IGeometryComm parent = duct.GetGeometryParent(m_context);

                if (parent == null || !(parent is Room))
                    throw new Exception("Geometry parent not found for duct.");

                Room parentRoom = parent as Room;

                TripletComm maxLimit = new TripletComm();

                if (parentRoom.CeilingReturn)
                {
                    CBTuple<DoubleTriple> t = parentRoom.GetAllBounds(m_context);

                    maxLimit.X.Value = parentRoom.Size.X.Value;
                    maxLimit.Y.Value = t.Second.Y;
                    maxLimit.Z.Value = parentRoom.Size.Z.Value;
                }
                else
                {
                    maxLimit.X.Value = parentRoom.Size.X.Value;
                    maxLimit.Y.Value = parentRoom.Size.Y.Value;
                    maxLimit.Z.Value = parentRoom.Size.Z.Value;
                }

                return maxLimit;
            }
            catch (System.Exception e)
            {
                throw new System.Exception(e.Message);
            }
        }
        /// <summary>
        /// The lower movement limit is the zero triplet on all three axes.
        /// </summary>
        private TripletComm getMainDuctMovementMinLimit(NewDuct duct) {
            try
            {
                return new TripletComm();
            }
            catch (System.Exception e)
            {
                throw new System.Exception(e.Message);
            }

        }

        /// <summary>
        /// Places a sub-duct from a 2D position measured from the parent's min corner. The two
        /// values fill the axes across the duct's own axis in X, Y, Z order, and the coordinate
        /// along the axis is kept from OldTranslation, which updateObjectBackupValues has just set.
        /// For example, with axis X, parent centre Y 3 and size Y 2, the parent starts at Y 2, so
        /// input X 0.5 puts the centre at Y 2.5. If the parent is not a duct, nothing moves.
        /// </summary>
        private void updateSubDuctPosition(NewDuct duct, PairComm centerPosition) {

            duct.RepairMode = NewDuct.DuctRepairMode.Translate;

            duct.NeedManualRepair = true;

            updateObjectBackupValues(duct);

            IGeometryComm geometryParent = duct.GetGeometryParent(m_context);

            if (geometryParent != null && geometryParent is NewDuct)
            {
                NewDuct parentDuct = (NewDuct)geometryParent;

                TripletComm parentStart = new TripletComm();
                parentStart.X.Value = parentDuct.Transform.Translation.X.Value - parentDuct.Size.X.Value*0.5;
                parentStart.Y.Value = parentDuct.Transform.Translation.Y.Value - parentDuct.Size.Y.Value*0.5;
                parentStart.Z.Value = parentDuct.Transform.Translation.Z.Value - parentDuct.Size.Z.Value*0.5;

                // The pair is widened to a triple with Z 0 so the shared unit conversion can be
                // reused.
                TripletComm relativePosition = getValuesInBaseUnit(new TripletComm(centerPosition.X.Value, centerPosition.Y.Value, 0.0));

                TripletComm newPosition = new TripletComm();

                switch (duct.Axis)
                {
                    case Axis.NEG_X:
                    case Axis.X:
                        newPosition.X.Value = duct.OldTranslation.X.Value;
                        newPosition.Y.Value = relativePosition.X.Value + parentStart.Y.Value;
                        newPosition.Z.Value = relativePosition.Y.Value + parentStart.Z.Value;
                        break;
                    case Axis.NEG_Y:
                    case Axis.Y:
                        newPosition.X.Value = relativePosition.X.Value + parentStart.X.Value;
                        newPosition.Y.Value = duct.OldTranslation.Y.Value;
                        newPosition.Z.Value = relativePosition.Y.Value + parentStart.Z.Value;
                        break;
                    case Axis.NEG_Z:
                    case Axis.Z:
                        newPosition.X.Value = relativePosition.X.Value + parentStart.X.Value;
                        newPosition.Y.Value = relativePosition.Y.Value + parentStart.Y.Value;
                        newPosition.Z.Value = duct.OldTranslation.Z.Value;
                        break;
                    // An axis outside the six cases leaves newPosition at zero on all axes.
                    default:
                        break;
                }

                setObjectTranslation(duct, newPosition);

                duct.Repair(new Dictionary<string, object>() { { "UseLock", true } }, m_context);

                gatherCurrentData(duct);
            }

        }
        /// <summary>
        /// Resizes a sub-duct and shifts its centre so one end stays fixed. Only the first size
        /// component that changed, tested X then Y then Z, is checked against the axis. If it lies
        /// along the axis, Positive keeps the min end and Negative keeps the max end, and any other
        /// string leaves the centre unmoved. Otherwise the centre moves by half of every
        /// difference, keeping the min corner. For example, axis X with length 1 to 1.4 and
        /// Negative moves the centre by -0.2.
        /// </summary>
        private void updateSubDuctSize(NewDuct duct, TripletComm size, string lengthDirection) {

            updateObjectBackupValues(duct);

            duct.RepairMode = NewDuct.DuctRepairMode.ModifySize;
            duct.NeedManualRepair = true;

            TripletComm newSize = getValuesInBaseUnit(size);

            setObjectSize(duct, newSize);

            double differenceX = duct.Size.X.Value - duct.OldSize.X.Value;
            double differenceY = duct.Size.Y.Value - duct.OldSize.Y.Value;
            double differenceZ = duct.Size.Z.Value - duct.OldSize.Z.Value;

            bool changeX = false, changeY = false, changeZ = false;

            if (differenceX != 0)
                changeX = true;
            else if (differenceY != 0)
                changeY = true;
            else if (differenceZ != 0)
                changeZ = true;

            if ((changeX && (duct.Axis == Axis.X || duct.Axis == Axis.NEG_X)) ||
                (changeY && (duct.Axis == Axis.Y || duct.Axis == Axis.NEG_Y)) ||
                (changeZ && (duct.Axis == Axis.Z || duct.Axis == Axis.NEG_Z)))
            {
                if (lengthDirection == "Positive")
                {
                    setObjectTranslation(duct, new TripletComm(duct.Transform.Translation.X.Value + differenceX * 0.5,
                        duct.Transform.Translation.Y.Value + differenceY * 0.5,
                        duct.Transform.Translation.Z.Value + differenceZ * 0.5));
                }
                else if (lengthDirection == "Negative")
                {

                    setObjectTranslation(duct, new TripletComm(duct.Transform.Translation.X.Value - differenceX * 0.5,
                        duct.Transform.Translation.Y.Value - differenceY * 0.5,
                        duct.Transform.Translation.Z.Value - differenceZ * 0.5));
                }
            }
            else
            {
                setObjectTranslation(duct, new TripletComm(duct.Transform.Translation.X.Value + differenceX * 0.5,
                        duct.Transform.Translation.Y.Value + differenceY * 0.5,
                        duct.Transform.Translation.Z.Value + differenceZ * 0.5));
            }

            duct.Repair(new Dictionary<string, object>() { { "UseLock", true } }, m_context);

            duct.RepairMode = NewDuct.DuctRepairMode.Translate;
            gatherCurrentData(duct);

        }
        /// <summary>
        /// Highest centre offset, measured from the parent's min corner, that keeps the sub-duct
        /// inside the parent: the parent size minus half the sub-duct size. For example, parent X 3
        /// and sub-duct X 1 give 2.5.
        /// </summary>
        private TripletComm getSubDuctVisibleMaxMovLimit(NewDuct duct) {


            TripletComm maxLimit = new TripletComm();

            IGeometryComm parent = duct.GetGeometryParent(m_context);

            if (parent == null || !(parent is NewDuct))
                throw new Exception("Geometry parent is not found or invalid geometry");

            NewDuct parentDuct = parent as NewDuct;

            TripletComm subDuct = getSubDuctMinSize(duct);

            maxLimit.X.Value = parentDuct.Size.X.Value - duct.Size.X.Value * 0.5;
            maxLimit.Y.Value = parentDuct.Size.Y.Value - duct.Size.Y.Value * 0.5;
            maxLimit.Z.Value = parentDuct.Size.Z.Value - duct.Size.Z.Value * 0.5;

            return maxLimit;
        }
        /// <summary>
        /// Lowest centre offset that keeps the sub-duct inside the parent: half its size on each
        /// axis, 0.5 for a sub-duct of size 1.
        /// </summary>
        private TripletComm getSubDuctVisibleMinMovLimit(NewDuct duct) {
            TripletComm minLimit = new TripletComm();

            TripletComm subDuct = getSubDuctMinSize(duct);

            minLimit.X.Value = duct.Size.X.Value * 0.5;
            minLimit.Y.Value = duct.Size.Y.Value * 0.5;
            minLimit.Z.Value = duct.Size.Z.Value * 0.5;

            return minLimit;

        }
        private TripletComm getSubDuctMinSize(NewDuct duct) {
            return new TripletComm(0.0508, 0.0508, 0.0508);
        }
        /// <summary>
        /// The upper size bound is the size of the room returned by GetRoom. The parent must be a
        /// NewDuct or an exception is thrown, although the bound comes from the room alone.
        /// </summary>
        private TripletComm getSubDuctMaxSize(NewDuct duct) {
            try
            {
                Room parentRoom = m_coolSimDocument.GetRoom();

                if (parentRoom == null)
                    throw new Exception("Room not found for duct.");

                IGeometryComm parent = duct.GetGeometryParent(m_context);

                if (parent == null || !(parent is NewDuct))
                    throw new Exception("Geometry parent is not found or invalid geometry");

                TripletComm maxLimit = new TripletComm();

                maxLimit.X.Value = parentRoom.Size.X.Value;
                maxLimit.Y.Value = parentRoom.Size.Y.Value;
                maxLimit.Z.Value = parentRoom.Size.Z.Value;

                return maxLimit;
            }
            catch (System.Exception e)
            {
                throw new Exception(e.Message);
            }
        }

        /// <summary>
        /// Loosest centre offset on the low side: the sub-duct may hang past the parent's min
        /// corner as long as 0.0508 of it still overlaps. For example, size X 1 gives -0.4492,
        /// where the duct spans -0.9492 to 0.0508.
        /// </summary>
        private TripletComm getSubDuctAllowedMinMovLimit(NewDuct subDuct) {
            TripletComm minLimit = new TripletComm();

            minLimit.X.Value = 0.0508 - subDuct.Size.X.Value * 0.5;
            minLimit.Y.Value = 0.0508 - subDuct.Size.Y.Value * 0.5;
            minLimit.Z.Value = 0.0508 - subDuct.Size.Z.Value * 0.5;

            return minLimit;
        }

        /// <summary>
        /// Matching high-side bound: the parent size plus half the sub-duct size minus 0.0508, so
        /// 0.0508 of overlap remains at the parent's far side. For example, parent X 3 and sub-duct
        /// X 1 give 3.4492, spanning 2.9492 to 3.9492.
        /// </summary>
        private TripletComm getSubDuctAllowedMaxMovLimit(NewDuct subDuct) {

            IGeometryComm parentDuct = subDuct.GetGeometryParent(m_context);

            if (parentDuct == null || !(parentDuct is NewDuct))
                throw new Exception("Geometry parent is not found or invalid geometry");

            NewDuct pDuct = parentDuct as NewDuct;

            TripletComm maxLimit = new TripletComm();

            maxLimit.X.Value = pDuct.Size.X.Value + subDuct.Size.X.Value * 0.5 - 0.0508;
            maxLimit.Y.Value = pDuct.Size.Y.Value + subDuct.Size.Y.Value * 0.5 - 0.0508;
            maxLimit.Z.Value = pDuct.Size.Z.Value + subDuct.Size.Z.Value * 0.5 - 0.0508;

            return maxLimit;
        }

        /// <summary>
        /// Detaches a sub-duct from its parent and reports whether anything changed. A sub-duct
        /// without children is removed directly. With children, the user chooses: Yes drops the
        /// whole branch, No keeps the children as separate ducts, and Cancel changes nothing and
        /// returns false. Errors come back prefixed with Unable to remove duct.
        /// </summary>
        private bool removeSubDuct(NewDuct parentDuct, NewDuct subDuct) {
            try
            {
                bool toRefreshParent = false;
                

                if (subDuct.Subducts.Count > 0)
                {
                    DialogResult result = DaylightMessageBox.Show("Also remove the ducts branching from this one?\nYes removes this duct and everything connected below it. No removes only this duct.", "Remove Duct", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question);


                    switch (result)
                    {
                        case DialogResult.Yes:
                            parentDuct.RemoveChildGeometry(subDuct.GUID);
                            parentDuct.Subducts.Remove(subDuct);
                            toRefreshParent = true;
                            break;
                        case DialogResult.No:

                            // In the No case, each direct child is re-created as an independent
                            // duct under the document's first DuctContainer and parented to the
                            // room. An empty container list throws.
                            List<ICommBase> ductContainers = m_geometryDocument.GetCommChildrenByType("DuctContainer",false);
                            if (ductContainers == null || ductContainers.Count == 0)
                                throw new Exception("DuctContainer not found.");

                            DuctContainer container = (DuctContainer)ductContainers[0];

                            // The children are copied to a list first, so the loop below, which
                            // calls RemoveChildGeometry on subDuct, does not enumerate
                            // subDuct.Subducts itself.
                            List<NewDuct> subducts = new List<NewDuct>();
                            foreach (NewDuct d in subDuct.Subducts)
                                subducts.Add(d);


                            foreach (NewDuct d in subducts)
                            {
                                // A Duplicate goes to the container and the original child is
                                // removed from the sub-duct. The copy is made selectable on its
                                // own, and it and all of its geometry children are refreshed.
                                IGeometryComm dc = (IGeometryComm)d.Duplicate(m_context);
                                subDuct.RemoveChildGeometry(d.GUID);
                                container.Add(dc);
                                dc.SetParentGeometryComm(m_coolSimDocument.GetRoom());
                                dc.RefreshObject(m_context);
                                dc.CanBeSelectedIndividually = true;
                                foreach (IGeometryComm child in dc.GetAllGeometryChildren(m_context))
                                {
                                    child.RefreshObject(m_context);
                                }
                            }

                            parentDuct.RemoveChildGeometry(subDuct.GUID);
                            parentDuct.Subducts.Remove(subDuct);
                            toRefreshParent = true;

                            break;
                        case DialogResult.Cancel:
                            break;
                        default:
                            break;
                    }
                }
                else
                {
                    parentDuct.RemoveChildGeometry(subDuct.GUID);
                    parentDuct.Subducts.Remove(subDuct);
                    toRefreshParent = true;
                }

                return toRefreshParent;
            }
            catch (System.Exception e)
            {
                throw new Exception("Unable to remove duct.\n" + e.Message);
            }
            
        
        }

        /// <summary>
        /// Positive corresponds to the axes X, Y and Z, and Negative to NEG_X, NEG_Y and NEG_Z. The
        /// axis is toggled only when it currently lies on the other side.
        /// </summary>
        private void updateSubDuctLengthDirection(NewDuct duct, string lengthDirection) {

            switch (lengthDirection)
            {
                case "Positive":
                    if ((duct.Axis == Axis.NEG_X || duct.Axis == Axis.NEG_Y || duct.Axis == Axis.NEG_Z))
                    {
                        toggleSubDuctAxis(duct);
                    }
                    break;
                case "Negative":
                    if ((duct.Axis == Axis.X || duct.Axis == Axis.Y || duct.Axis == Axis.Z))
                    {
                        toggleSubDuctAxis(duct);
                    }
                    break;
                default:
                    break;
            }

        }
        /// <summary>
        /// Reverses a sub-duct by moving its centre one full length against its current direction
        /// and flipping the axis. This mirrors the box across its min end for a positive axis and
        /// across its max end for a negative one. For example, axis X with centre 5 and length 2
        /// spans 4 to 6; it becomes NEG_X with centre 3, spanning 2 to 4. A duct with sub-ducts or
        /// diffusers is refused with a message.
        /// </summary>
        private void toggleSubDuctAxis(NewDuct duct) {

            if (duct.Subducts.Count > 0 || duct.Diffusers.Count > 0)
            {
                DaylightMessageBox.Show("The length direction can't change while this duct has sub-ducts or diffusers.\nRemove them first, then change the direction.", "Duct Designer", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return;
            }

            switch (duct.Axis)
            {
                case Axis.X:
                    duct.Transform.Translation.X.Value -= duct.Size.X.Value;
                    duct.Axis = Axis.NEG_X;
                    break;
                case Axis.Y:
                    duct.Transform.Translation.Y.Value -= duct.Size.Y.Value;
                    duct.Axis = Axis.NEG_Y;
                    break;
                case Axis.Z:
                    duct.Transform.Translation.Z.Value -= duct.Size.Z.Value;
                    duct.Axis = Axis.NEG_Z;
                    break;
                case Axis.NEG_X:
                    duct.Transform.Translation.X.Value += duct.Size.X.Value;
                    duct.Axis = Axis.X;
                    break;
                case Axis.NEG_Y:
                    duct.Transform.Translation.Y.Value += duct.Size.Y.Value;
                    duct.Axis = Axis.Y;
                    break;
                case Axis.NEG_Z:
                    duct.Transform.Translation.Z.Value += duct.Size.Z.Value;
                    duct.Axis = Axis.Z;
                    break;
                default:
                    break;
            }

            // Repair runs in ModifySize mode with UseLock, and then the mode is set back to
            // Translate.
            duct.RepairMode = NewDuct.DuctRepairMode.ModifySize;
            duct.Repair(new Dictionary<string, object>() { { "UseLock", true } }, m_context);
            duct.RepairMode = NewDuct.DuctRepairMode.Translate;

        }

        /// <summary>
        /// Same placement as updateSubDuctPosition, except that the diffuser's Plane picks the
        /// axes. The two values fill the plane's axes, measured from the parent's min corner, and
        /// the normal coordinate is kept from OldTranslation. For example, with plane XZ and the
        /// parent starting at X 1, input X 0.3 gives centre X 1.3.
        /// </summary>
        private void updateDifuserPosition(Diffuser diffuser, PairComm centerPosition)
        {
            diffuser.NeedManualRepair = true;
            updateObjectBackupValues(diffuser);

            IGeometryComm geometryParent = diffuser.GetGeometryParent(m_context);

            if (geometryParent != null && geometryParent is NewDuct)
            {
                NewDuct parentDuct = (NewDuct)geometryParent;

                TripletComm parentStart = new TripletComm();
                parentStart.X.Value = parentDuct.Transform.Translation.X.Value - parentDuct.Size.X.Value*0.5;
                parentStart.Y.Value = parentDuct.Transform.Translation.Y.Value - parentDuct.Size.Y.Value*0.5;
                parentStart.Z.Value = parentDuct.Transform.Translation.Z.Value - parentDuct.Size.Z.Value * 0.5;

                TripletComm relativePosition = getValuesInBaseUnit(new TripletComm(centerPosition.X.Value, centerPosition.Y.Value, 0.0));

                TripletComm newPosition = new TripletComm();

                switch (diffuser.Plane)
                {
                    case DiffuserPlane.YZ:
                        newPosition.X.Value = diffuser.OldTranslation.X.Value;
                        newPosition.Y.Value = relativePosition.X.Value + parentStart.Y.Value;
                        newPosition.Z.Value = relativePosition.Y.Value + parentStart.Z.Value;
                        break;
                    case DiffuserPlane.XZ:
                        newPosition.X.Value = relativePosition.X.Value + parentStart.X.Value;
                        newPosition.Y.Value = diffuser.OldTranslation.Y.Value;
                        newPosition.Z.Value = relativePosition.Y.Value + parentStart.Z.Value;
                        break;
                    case DiffuserPlane.XY:
                        newPosition.X.Value = relativePosition.X.Value + parentStart.X.Value;
                        newPosition.Y.Value = relativePosition.Y.Value + parentStart.Y.Value;
                        newPosition.Z.Value = diffuser.OldTranslation.Z.Value;
                        break;
                    default:
                        break;
                }

                setObjectTranslation(diffuser, newPosition);
                diffuser.Repair(new Dictionary<string, object>() { { "UseLock", true } }, m_context);
                gatherCurrentData(diffuser);

            }
        }
        /// <summary>
        /// Resizes a diffuser while keeping its min corner, then trims any overshoot past the
        /// parent duct with validateDiffuserSize. setObjectSize raises plane components below
        /// 0.0508 and forces the normal component to 0 before the differences are taken. No Repair
        /// call is made on this path.
        /// </summary>
        private void updateDiffuserSize(Diffuser diffuser, TripletComm size) {

            updateObjectBackupValues(diffuser);
            TripletComm newSize = getValuesInBaseUnit(size);

            setObjectSize(diffuser, newSize);

            double differenceX = diffuser.Size.X.Value - diffuser.OldSize.X.Value;
            double differenceY = diffuser.Size.Y.Value - diffuser.OldSize.Y.Value;
            double differenceZ = diffuser.Size.Z.Value - diffuser.OldSize.Z.Value;

            diffuser.Transform.Translation.X.Value += differenceX * 0.5;
            diffuser.Transform.Translation.Y.Value += differenceY * 0.5;
            diffuser.Transform.Translation.Z.Value += differenceZ * 0.5;

            validateDiffuserSize(diffuser);
            gatherCurrentData(diffuser);
        }

        /// <summary>
        /// Returns the diffuser centre as an offset from the parent duct's min corner, in base
        /// units. Every plane case copies all three components, so the normal component is the
        /// diffuser's distance from that corner along the normal. For example, a parent spanning X
        /// 1 to 3 and a diffuser centre at X 2.5 give 1.5.
        /// </summary>
        private TripletComm getDiffuserCenterPosition(Diffuser diffuser) {
            try
            {
                IGeometryComm parent = diffuser.GetGeometryParent(m_context);

                if (parent == null || !(parent is NewDuct))
                    throw new Exception("Geometry parent not found for duct.");

                
                NewDuct parentDuct = parent as NewDuct;

                TripletComm relativePosition = new TripletComm();

                TripletComm parentStart = new TripletComm();
                parentStart.X.Value = parentDuct.Transform.Translation.X.Value - parentDuct.Size.X.Value * 0.5;
                parentStart.Y.Value = parentDuct.Transform.Translation.Y.Value - parentDuct.Size.Y.Value * 0.5;
                parentStart.Z.Value = parentDuct.Transform.Translation.Z.Value - parentDuct.Size.Z.Value * 0.5;
                
                relativePosition.X.Value = diffuser.Transform.Translation.X.Value - parentStart.X.Value;
                relativePosition.Y.Value = diffuser.Transform.Translation.Y.Value - parentStart.Y.Value;
                relativePosition.Z.Value = diffuser.Transform.Translation.Z.Value - parentStart.Z.Value;

                TripletComm centerPosition = new TripletComm();

                switch (diffuser.Plane)
                {
                    case DiffuserPlane.XY:
                        centerPosition.X.Value = relativePosition.X.Value;
                        centerPosition.Y.Value = relativePosition.Y.Value;
                        centerPosition.Z.Value = relativePosition.Z.Value;
                        break;
                    case DiffuserPlane.YZ:
                        centerPosition.X.Value = relativePosition.X.Value;
                        centerPosition.Y.Value = relativePosition.Y.Value;
                        centerPosition.Z.Value = relativePosition.Z.Value;
                        break;
                    case DiffuserPlane.XZ:
                        centerPosition.X.Value = relativePosition.X.Value;
                        centerPosition.Y.Value = relativePosition.Y.Value;
                        centerPosition.Z.Value = relativePosition.Z.Value;
                        break;
                    default:
                        break;

                }

                return centerPosition;

            }
            catch (System.Exception e)
            {
                throw new Exception(e.Message);
            }
        }

        /// <summary>
        /// Highest centre offset on the two plane axes that keeps the diffuser within the parent:
        /// the parent size minus half the diffuser size. The normal component is 0, and a parent
        /// that is not a duct yields the zero triplet instead of an error.
        /// </summary>
        private TripletComm getDiffuserMovementMaxLimit(Diffuser diffuser) {

            TripletComm maxLimit = new TripletComm();

            IGeometryComm parent = diffuser.GetGeometryParent(m_context);

            if (parent == null || !(parent is NewDuct))
                return maxLimit;

            NewDuct pDuct = parent as NewDuct;

            switch (diffuser.Plane)
            {
                case DiffuserPlane.XY:
                    maxLimit.X.Value = pDuct.Size.X.Value - diffuser.Size.X.Value*0.5;
                    maxLimit.Y.Value = pDuct.Size.Y.Value - diffuser.Size.Y.Value*0.5;
                    maxLimit.Z.Value = 0;
                    break;
                case DiffuserPlane.XZ:
                    maxLimit.X.Value = pDuct.Size.X.Value - diffuser.Size.X.Value*0.5;
                    maxLimit.Y.Value = 0;
                    maxLimit.Z.Value = pDuct.Size.Z.Value - diffuser.Size.Z.Value*0.5;
                    break;
                case DiffuserPlane.YZ:
                    maxLimit.X.Value = 0;
                    maxLimit.Y.Value = pDuct.Size.Y.Value - diffuser.Size.Y.Value*0.5;
                    maxLimit.Z.Value = pDuct.Size.Z.Value - diffuser.Size.Z.Value*0.5;
                    break;
                default:
                    break;
            }

            return maxLimit;
        }
        /// <summary>
        /// Lowest centre offset: half the diffuser size. This is 0 on the normal axis, because
        /// setObjectSize keeps the diffuser's normal size at 0.
        /// </summary>
        private TripletComm getDiffuserMovementMinLimit(Diffuser diffuser) {
            TripletComm minLimit = new TripletComm();

            minLimit.X.Value = diffuser.Size.X.Value*0.5;
            minLimit.Y.Value = diffuser.Size.Y.Value*0.5;
            minLimit.Z.Value = diffuser.Size.Z.Value*0.5;

            return minLimit;
        }
        /// <summary>
        /// 0.0508 on the two plane axes and 0 on the normal, the same floor setObjectSize applies.
        /// </summary>
        private TripletComm getDiffuserMinSize(Diffuser diffuser) {
            TripletComm minSize = new TripletComm(0.0508, 0.0508, 0.0508);
            switch (diffuser.Plane)
            {
                case DiffuserPlane.XY:
                    minSize.Z.Value = 0;
                    break;
                case DiffuserPlane.XZ:
                    minSize.Y.Value = 0;
                    break;
                case DiffuserPlane.YZ:
                    minSize.X.Value = 0;
                    break;
                default:
                    break;
            }

            return minSize;
        }
        /// <summary>
        /// Largest size that still fits between the diffuser's current min corner and the parent's
        /// max corner, per axis, with the normal component set to 0. For example, diffuser min X
        /// 1.2 and parent max X 3 give 1.8. A parent that is not a duct gives the zero triplet.
        /// </summary>
        private TripletComm getDiffuserMaxSize(Diffuser diffuser) {
            try {
                var x = diffuser.Transform.Translation.X.Value - diffuser.Size.X.Value * 0.5;
                var y = diffuser.Transform.Translation.Y.Value - diffuser.Size.Y.Value * 0.5;
                var z = diffuser.Transform.Translation.Z.Value - diffuser.Size.Z.Value * 0.5;

                IGeometryComm parent = diffuser.GetGeometryParent(m_context);

                if (parent == null || !(parent is NewDuct))
                    return new TripletComm();

                NewDuct pd = parent as NewDuct;

                var xMax = pd.Transform.Translation.X.Value + pd.Size.X.Value * 0.5;
                var yMax = pd.Transform.Translation.Y.Value + pd.Size.Y.Value * 0.5;
                var zMax = pd.Transform.Translation.Z.Value + pd.Size.Z.Value * 0.5;

                var newX = xMax - x;
                var newY = yMax - y;
                var newZ = zMax - z;

                switch (diffuser.Plane)
                {
                    case DiffuserPlane.XY:
                        newZ = 0;
                        break;
                    case DiffuserPlane.XZ:
                        newY = 0;
                        break;
                    case DiffuserPlane.YZ:
                        newX = 0;
                        break;
                    default:
                        break;
                }

                return new TripletComm(newX, newY, newZ);
            }
            catch (System.Exception e)
            {
                throw new System.Exception(e.Message);
            }
        }

        /// <summary>
        /// Pulls the diffuser's max corner back inside the parent on the two plane axes. The
        /// overshoot is taken off the size and half of it off the centre, so the min corner stays
        /// put. For example, parent max X 4, centre 3.5 and size 1.4 give a max of 4.2 and an
        /// overshoot of 0.2, so the new size is 1.2 and the centre 3.4. Only the max side is
        /// compared.
        /// </summary>
        private void validateDiffuserSize(Diffuser diffuser)
        {
            // The parent is used without a null or type check, so the diffuser must already be
            // attached to a geometry parent.
            IGeometryComm pd = diffuser.GetGeometryParent(m_context);

            TripletComm pMax = new TripletComm();
            pMax.X.Value = pd.Transform.Translation.X.Value + pd.Size.X.Value * 0.5;
            pMax.Y.Value = pd.Transform.Translation.Y.Value + pd.Size.Y.Value * 0.5;
            pMax.Z.Value = pd.Transform.Translation.Z.Value + pd.Size.Z.Value * 0.5;

            TripletComm dMax = new TripletComm();
            dMax.X.Value = diffuser.Transform.Translation.X.Value + diffuser.Size.X.Value * 0.5;
            dMax.Y.Value = diffuser.Transform.Translation.Y.Value + diffuser.Size.Y.Value * 0.5;
            dMax.Z.Value = diffuser.Transform.Translation.Z.Value + diffuser.Size.Z.Value * 0.5;

            TripletComm isOver = new TripletComm();

            switch (diffuser.Plane)
            {
                case DiffuserPlane.XY:

                    if (pMax.X.Value < dMax.X.Value)
                    {
                        isOver.X.Value = dMax.X.Value - pMax.X.Value;
                    }
                    if (pMax.Y.Value < dMax.Y.Value)
                    {
                        isOver.Y.Value = dMax.Y.Value - pMax.Y.Value;
                    }

                    break;

                case DiffuserPlane.XZ:

                    if (pMax.X.Value < dMax.X.Value)
                    {
                        isOver.X.Value = dMax.X.Value - pMax.X.Value;
                    }
                    if (pMax.Z.Value < dMax.Z.Value)
                    {
                        isOver.Z.Value = dMax.Z.Value - pMax.Z.Value;
                    }

                    break;

                case DiffuserPlane.YZ:

                    if (pMax.Y.Value < dMax.Y.Value)
                    {
                        isOver.Y.Value = dMax.Y.Value - pMax.Y.Value;
                    }
                    if (pMax.Z.Value < dMax.Z.Value)
                    {
                        isOver.Z.Value = dMax.Z.Value - pMax.Z.Value;
                    }

                    break;

                default:

                    break;
            }

            diffuser.Size.X.Value-= isOver.X.Value;
            diffuser.Size.Y.Value -= isOver.Y.Value;
            diffuser.Size.Z.Value -= isOver.Z.Value;

            diffuser.Transform.Translation.X.Value -= isOver.X.Value * 0.5;
            diffuser.Transform.Translation.Y.Value -= isOver.Y.Value * 0.5;
            diffuser.Transform.Translation.Z.Value -= isOver.Z.Value * 0.5;
        }

        /// <summary>
        /// Removes the diffuser both from the parent's child geometry and from its Diffusers list;
        /// failures are rethrown with Unable to remove diffuser in front.
        /// </summary>
        private void removeDiffuser(NewDuct parentDuct, Diffuser diffuser){
           try{
               parentDuct.RemoveChildGeometry(diffuser.GUID);
               parentDuct.Diffusers.Remove(diffuser);
            }
            catch (System.Exception e)
            {
                throw new System.Exception("Unable to remove diffuser.\n" + e.Message);
            }
        }

        /// <summary>
        /// Starts a session from the context's Object item. A duct or a diffuser leads to the root
        /// duct of its tree, which is gathered first so the hierarchy and GUID map are built from
        /// the root. The selected object is then gathered again if it is not the root, leaving it
        /// as m_selectedObject. Any other object leaves the root null, and the gather fails with
        /// Error initiating Duct System Manager.
        /// </summary>
        private void populateData()
        {

            try {

                object selectedObject = m_context.GetDataItem("Object");

                if (selectedObject == null)
                {
                    throw new System.Exception("Invalid Input Object");
                }

                NewDuct rootDuct = null;
                if (selectedObject is NewDuct)
                {
                    rootDuct = (selectedObject as NewDuct).GetRootDuct(selectedObject as NewDuct, m_context);
                }
                else if(selectedObject is Diffuser)
                {
                    NewDuct parentDuct = ((Diffuser)selectedObject).GetGeometryParent(m_context) as NewDuct;
                    rootDuct = parentDuct.GetRootDuct(parentDuct, m_context);
                }

                // Both references start at the root, so objectSelected has an object to
                // un-highlight.
                m_selectedObject = rootDuct;
                m_lastSelectedObject = rootDuct;
                gatherCurrentData(rootDuct);

                // The preferred length unit is read after the root gather. The later gather of a
                // selection other than the root, and all edits after it, use that unit.
                string currentUnit = m_application.GetPreferredUnitsForQuantity("Length",m_context) as string;
                m_lengthUnit = getLengthUnitEnum(currentUnit);

                if (rootDuct != selectedObject)
                {
                    gatherCurrentData(selectedObject as IGeometryComm);
                }

                // The originally selected object, not the root, is highlighted and refreshed.
                if (selectedObject is NewDuct)
                {
                    ((NewDuct)selectedObject).HighlightInGraphics = true;
                }
                else if (selectedObject is Diffuser)
                {
                    ((Diffuser)selectedObject).HighlightInGraphics = true;
                }

                ((IGeometryComm)selectedObject).RefreshObject(m_context);
            }
            catch (System.Exception e)
            {
                throw new System.Exception("Error initiating Duct System Manager\n" + e.Message);
            }
        }

        /// <summary>
        /// Classifies by type and parent. A NewDuct whose parent, looked up through its
        /// GeometryParent value, is also a NewDuct is a SubDuct. Any other NewDuct, including one
        /// whose parent cannot be found, is a MainDuct. A Diffuser is a Diffuser, and anything else
        /// is Unknown, which the callers' switches reject.
        /// </summary>
        private string getGeometryType(IGeometryComm geometry) {
            
            string geometryType = "Unknown";
            
            if (geometry is NewDuct)
            {
                IGeometryComm parentGeometry = m_geometryDocument.FindObject<IGeometryComm>(geometry.GeometryParent, m_context);
                geometryType = "MainDuct";

                if (parentGeometry != null && parentGeometry is NewDuct)
                {
                    geometryType = "SubDuct";
                }
            }

            else if (geometry is Diffuser)
            {
                geometryType = "Diffuser";
            }

            return geometryType;
        }

        /// <summary>
        /// Copies the current size and translation into OldSize and OldTranslation. Size updates
        /// compute their centre shifts from these, and position updates keep the along-axis or
        /// normal coordinate from OldTranslation, so this must run before new values are written.
        /// </summary>
        private void updateObjectBackupValues(IGeometryComm geom) {
            geom.OldSize.X.Value = geom.Size.X.Value;
            geom.OldSize.Y.Value = geom.Size.Y.Value;
            geom.OldSize.Z.Value = geom.Size.Z.Value;

            geom.OldTranslation.X.Value = geom.Transform.Translation.X.Value;
            geom.OldTranslation.Y.Value = geom.Transform.Translation.Y.Value;
            geom.OldTranslation.Z.Value = geom.Transform.Translation.Z.Value;
        }

        /// <summary>
        /// Converts a triple typed in the view unit into base units; when the view unit already
        /// equals the base unit, the values are copied unchanged. Each converted component passes
        /// through a formatted display string, so it keeps only the precision that string shows.
        /// </summary>
        private TripletComm getValuesInBaseUnit(TripletComm valueInCurrentUnit)
        {
            string baseUnit = UnitsManager.Instance.GetQuantityBaseUnits("Length");
            string currentUnit = getLengthUnitString(m_lengthUnit);

            TripletComm valueInBaseUnit = new TripletComm();

            if (baseUnit != currentUnit)
            {

                valueInBaseUnit.X.Value = GetDisplayStringForUnits(valueInCurrentUnit.X.Value, "Length", currentUnit, baseUnit);
                valueInBaseUnit.Y.Value = GetDisplayStringForUnits(valueInCurrentUnit.Y.Value, "Length", currentUnit, baseUnit);
                valueInBaseUnit.Z.Value = GetDisplayStringForUnits(valueInCurrentUnit.Z.Value, "Length", currentUnit, baseUnit);


            }
            else
            {
                valueInBaseUnit.X.Value = valueInCurrentUnit.X.Value;
                valueInBaseUnit.Y.Value = valueInCurrentUnit.Y.Value;
                valueInBaseUnit.Z.Value = valueInCurrentUnit.Z.Value;
            }

            return valueInBaseUnit;
        }
        /// <summary>
        /// Converts data from currentUnit into the stored base unit, asks the main application for
        /// a display string in prefferedUnit, and parses the text before the first space. A string
        /// of the form 1.5 ft gives 1.5.
        /// </summary>
        private double GetDisplayStringForUnits(double data, string quantity, string currentUnit, string prefferedUnit)
        {

            string storedUnit = UnitsManager.Instance.GetQuantityBaseUnits(quantity);
            double inStoredUnits = UnitsManager.Instance.ConvertDouble(data, quantity, currentUnit, storedUnit);
            String valueString = m_context.CurrentMainApplication.GetDisplayStringForUnits(inStoredUnits, quantity, prefferedUnit, m_context);

            try
            {
                return Convert.ToDouble(valueString.Split(new char[] { ' ' })[0]);
            }
            catch
            {
                return 0;
            }
        }

        /// <summary>
        /// Central refresh. It makes geom the selected object and rewrites ViewData for it,
        /// converting every length from base units into the view unit. Main ducts report their min
        /// corner and room-based limits. Sub-ducts report their offset from the parent and both
        /// visible and allowed movement ranges. Diffusers report their centre offset, opening and
        /// plane normal. It also finds the root duct so that, with HasDuctTree, the hierarchy can
        /// be rebuilt.
        /// </summary>
        private void gatherCurrentData(IGeometryComm geom) {

            m_selectedObject = geom;

            string type = getGeometryType(geom);
            m_viewData.SelectedObject = geom.GUID;
            m_viewData.SelectedObjectName = geom.Name;
            m_viewData.ObjectType = type;
            m_viewData.Unit = getLengthUnitString(m_lengthUnit);
            NewDuct rootDuct = null;


            switch (type)
            {
                case "MainDuct":

                    NewDuct newDuct = geom as NewDuct;
                    rootDuct = newDuct;

                    m_viewData.CurrentPosition.X.Value = geom.Transform.Translation.X.Value - geom.Size.X.Value * 0.5;
                    m_viewData.CurrentPosition.Y.Value = geom.Transform.Translation.Y.Value - geom.Size.Y.Value * 0.5;
                    m_viewData.CurrentPosition.Z.Value = geom.Transform.Translation.Z.Value - geom.Size.Z.Value * 0.5;
                    m_viewData.CurrentPosition = getValuesInPrefferedUnit(m_viewData.CurrentPosition);

                    // Any coordinate below 0.0001, negative ones included, is shown as 0.
                    if (m_viewData.CurrentPosition.X.Value < 0.0001) {

                        m_viewData.CurrentPosition.X.Value = 0;
                    }
                    if (m_viewData.CurrentPosition.Y.Value < 0.0001)
                    {

                        m_viewData.CurrentPosition.Y.Value = 0;
                    }
                    if (m_viewData.CurrentPosition.Z.Value < 0.0001)
                    {

                        m_viewData.CurrentPosition.Z.Value = 0;
                    }


                    // Each limit is computed in base units and then converted, so the limits and
                    // the current values reach the panel in the same unit.
                    m_viewData.MaximumSize = getMainDuctMaxSize(newDuct);
                    m_viewData.MaximumSize = getValuesInPrefferedUnit(m_viewData.MaximumSize);

                    m_viewData.MinimumSize = getMainDuctMinSize(newDuct);
                    m_viewData.MinimumSize = getValuesInPrefferedUnit(m_viewData.MinimumSize);

                    m_viewData.MaxMovementLimit = getMainDuctMovementMaxLimit(newDuct);
                    m_viewData.MaxMovementLimit = getValuesInPrefferedUnit(m_viewData.MaxMovementLimit);

                    m_viewData.MinMovementLimit = getMainDuctMovementMinLimit(newDuct);
                    m_viewData.MinMovementLimit = getValuesInPrefferedUnit(m_viewData.MinMovementLimit);

                    m_viewData.CurrentSize = getSizeInPrefferedUnit(geom);

                    m_viewData.AllowedMinMovementLimit = getMainDuctMovementMinLimit(newDuct);
                    m_viewData.AllowedMinMovementLimit = getValuesInPrefferedUnit(m_viewData.AllowedMinMovementLimit);
                    m_viewData.AllowedMaxMovementLimit = getMainDuctMovementMaxLimit(newDuct);
                    m_viewData.AllowedMaxMovementLimit = getValuesInPrefferedUnit(m_viewData.AllowedMaxMovementLimit);

                    m_viewData.Axis = newDuct.Axis;

                    break;
                case "SubDuct":
                    NewDuct subDuct = geom as NewDuct;
                    rootDuct = subDuct.GetRootDuct(subDuct, m_context);
                    // The sub-duct position is its offset from the parent's min corner, with the
                    // along-axis value moved to one end of the duct by getObjectCurrentPosition.
                    m_viewData.CurrentPosition = getObjectCurrentPosition(subDuct,true);

                    m_viewData.MaxMovementLimit = getSubDuctVisibleMaxMovLimit(subDuct);
                    m_viewData.MaxMovementLimit = getValuesInPrefferedUnit(m_viewData.MaxMovementLimit);

                    m_viewData.MinMovementLimit = getSubDuctVisibleMinMovLimit(subDuct);
                    m_viewData.MinMovementLimit = getValuesInPrefferedUnit(m_viewData.MinMovementLimit);

                    m_viewData.CurrentSize = getSizeInPrefferedUnit(geom);

                    m_viewData.MinimumSize = getSubDuctMinSize(subDuct);
                    m_viewData.MinimumSize = getValuesInPrefferedUnit(m_viewData.MinimumSize);

                    m_viewData.MaximumSize = getSubDuctMaxSize(subDuct);
                    m_viewData.MaximumSize = getValuesInPrefferedUnit(m_viewData.MaximumSize);

                    m_viewData.AllowedMinMovementLimit = getSubDuctAllowedMinMovLimit(subDuct);
                    m_viewData.AllowedMinMovementLimit = getValuesInPrefferedUnit(m_viewData.AllowedMinMovementLimit);
                    m_viewData.AllowedMaxMovementLimit = getSubDuctAllowedMaxMovLimit(subDuct);
                    m_viewData.AllowedMaxMovementLimit = getValuesInPrefferedUnit(m_viewData.AllowedMaxMovementLimit);


                    m_viewData.Axis = subDuct.Axis;

                    m_viewData.LockState = subDuct.LockState;

                    m_viewData.ConnectedState = subDuct.ConnectedState;
                    m_viewData.CanConnect = subDuct.CanConnect;
                    // ConnectedFace stores the parent face the duct was created on. The view shows
                    // the opposite name, that is, the sub-duct's own face that meets the parent:
                    // XMinFace shows X-Max.
                    switch (subDuct.ConnectedFace)
                    {
                        case DuctFace.XMinFace:
                            m_viewData.ConnectedFace = "X-Max";
                            break;
                        case DuctFace.YMinFace:
                            m_viewData.ConnectedFace = "Y-Max";
                            break;
                        case DuctFace.ZMinFace:
                            m_viewData.ConnectedFace = "Z-Max";
                            break;
                        case DuctFace.XMaxFace:
                            m_viewData.ConnectedFace = "X-Min";
                            break;
                        case DuctFace.YMaxFace:
                            m_viewData.ConnectedFace = "Y-Min";
                            break;
                        case DuctFace.ZMaxFace:
                            m_viewData.ConnectedFace = "Z-Min";
                            break;
                        case DuctFace.Unknown:
                            m_viewData.ConnectedFace = "";
                            break;
                        default:
                            m_viewData.ConnectedFace = "";
                            break;
                    }

                    break;
                case "Diffuser":
                    Diffuser diffuser = geom as Diffuser;
                    // A diffuser's parent must be a duct; the root of that duct's tree is used for
                    // the hierarchy.
                    NewDuct pduct = diffuser.GetGeometryParent(m_context) as NewDuct;
                    rootDuct = pduct.GetRootDuct(pduct, m_context);

                    m_viewData.CurrentPosition = getDiffuserCenterPosition(diffuser);
                    m_viewData.CurrentPosition = getValuesInPrefferedUnit(m_viewData.CurrentPosition);

                    m_viewData.MaxMovementLimit = getDiffuserMovementMaxLimit(diffuser);
                    m_viewData.MaxMovementLimit = getValuesInPrefferedUnit(m_viewData.MaxMovementLimit);

                    m_viewData.MinMovementLimit = getDiffuserMovementMinLimit(diffuser);
                    m_viewData.MinMovementLimit = getValuesInPrefferedUnit(m_viewData.MinMovementLimit);

                    m_viewData.CurrentSize = getSizeInPrefferedUnit(geom);

                    m_viewData.MinimumSize = getDiffuserMinSize(diffuser);
                    m_viewData.MinimumSize = getValuesInPrefferedUnit(m_viewData.MinimumSize);

                    m_viewData.MaximumSize = getDiffuserMaxSize(diffuser);
                    m_viewData.MaximumSize = getValuesInPrefferedUnit(m_viewData.MaximumSize);

                    m_viewData.AllowedMinMovementLimit = getDiffuserMovementMinLimit(diffuser);
                    m_viewData.AllowedMinMovementLimit = getValuesInPrefferedUnit(m_viewData.AllowedMinMovementLimit);

                    m_viewData.AllowedMaxMovementLimit = getDiffuserMovementMaxLimit(diffuser);
                    m_viewData.AllowedMaxMovementLimit = getValuesInPrefferedUnit(m_viewData.AllowedMaxMovementLimit);

                    // The opening is truncated to an int for display, so 37.9 shows as 37.
                    m_viewData.DiffuserPercentageOpening = (int)diffuser.PercentOpenArea.Value;

                    switch (diffuser.Plane)
                    {
                        case DiffuserPlane.XY:
                            m_viewData.Axis = Axis.Z;
                            break;
                        case DiffuserPlane.XZ:
                            m_viewData.Axis = Axis.Y;
                            break;
                        case DiffuserPlane.YZ:
                            m_viewData.Axis = Axis.X;
                            break;
                    }

                    break;
                default:
                    break;
            }

            // Without HasDuctTree, the previous m_ductHierarchy, which may be null, is handed on
            // unchanged.
            if (m_hasTree)
            {
                computeDuctHierarchy(rootDuct);
            }

            m_viewData.Hierarchy = m_ductHierarchy;
        }

        /// <summary>
        /// Inverse of getValuesInBaseUnit: base values go out in the view unit, and are copied as
        /// they are when both units match.
        /// </summary>
        private TripletComm getValuesInPrefferedUnit(TripletComm valueInBaseUnit)
        {
            string baseUnit = UnitsManager.Instance.GetQuantityBaseUnits("Length");
            string currentUnit = getLengthUnitString(m_lengthUnit);

            TripletComm valueInCurrentUnit = new TripletComm();

            if (baseUnit != currentUnit)
            {

                valueInCurrentUnit.X.Value = GetDisplayStringForUnits(valueInBaseUnit.X.Value, "Length", baseUnit, currentUnit);
                valueInCurrentUnit.Y.Value = GetDisplayStringForUnits(valueInBaseUnit.Y.Value, "Length", baseUnit, currentUnit);
                valueInCurrentUnit.Z.Value = GetDisplayStringForUnits(valueInBaseUnit.Z.Value, "Length", baseUnit, currentUnit);


            }
            else
            {
                valueInCurrentUnit.X.Value = valueInBaseUnit.X.Value;
                valueInCurrentUnit.Y.Value = valueInBaseUnit.Y.Value;
                valueInCurrentUnit.Z.Value = valueInBaseUnit.Z.Value;
            }

            return valueInCurrentUnit;

        }

        private TripletComm getSizeInPrefferedUnit(IGeometryComm geometry) {
            TripletComm size = new TripletComm(geometry.Size.X.Value, geometry.Size.Y.Value, geometry.Size.Z.Value);
            return getValuesInPrefferedUnit(size);
        }

        /// <summary>
        /// For a main duct, returns the min corner. For a sub-duct, returns the centre offset from
        /// the parent's min corner, with the component along the duct's axis moved to its min end
        /// for a positive axis and to its max end for a negative one. For example, axis X, parent
        /// start X 1, centre X 3 and length 2 give 1. The result is converted to the view unit when
        /// convetToPrefered is true.
        /// </summary>
        private TripletComm getObjectCurrentPosition(IGeometryComm geometry, bool convetToPrefered) {

            string geometryType = getGeometryType(geometry);

            TripletComm position = new TripletComm();

            switch (geometryType) { 
                case "MainDuct": 
                
                    position.X.Value = geometry.Transform.Translation.X.Value - geometry.Size.X.Value * 0.5;
                    position.Y.Value = geometry.Transform.Translation.Y.Value - geometry.Size.Y.Value * 0.5;
                    position.Z.Value = geometry.Transform.Translation.Z.Value - geometry.Size.Z.Value * 0.5;

                    break;
                case "SubDuct":

                    IGeometryComm p = geometry.GetGeometryParent(m_context);
                    if (p == null || !(p is NewDuct))
                        throw new Exception("Geometry parent not found for duct.");

                    NewDuct pduct = p as NewDuct;

                    TripletComm pStart = new TripletComm();
                    pStart.X.Value = pduct.Transform.Translation.X.Value - pduct.Size.X.Value * 0.5;
                    pStart.Y.Value = pduct.Transform.Translation.Y.Value - pduct.Size.Y.Value * 0.5;
                    pStart.Z.Value = pduct.Transform.Translation.Z.Value - pduct.Size.Z.Value * 0.5;

                    position.X.Value = geometry.Transform.Translation.X.Value - pStart.X.Value;
                    position.Y.Value = geometry.Transform.Translation.Y.Value - pStart.Y.Value;
                    position.Z.Value = geometry.Transform.Translation.Z.Value - pStart.Z.Value;
                    
                    switch (((NewDuct)geometry).Axis)
	                {
                        case Axis.X:
                            position.X.Value = position.X.Value - geometry.Size.X.Value * 0.5;
                            break;
                        case Axis.Y:
                            position.Y.Value = position.Y.Value - geometry.Size.Y.Value * 0.5;
                            break;
                        case Axis.Z:
                            position.Z.Value = position.Z.Value - geometry.Size.Z.Value * 0.5;
                            break;
                        case Axis.NEG_X:
                            position.X.Value = position.X.Value + geometry.Size.X.Value * 0.5;
                            break;
                        case Axis.NEG_Y:
                            position.Y.Value = position.Y.Value + geometry.Size.Y.Value * 0.5;
                            break;
                        case Axis.NEG_Z:
                            position.Z.Value = position.Z.Value + geometry.Size.Z.Value * 0.5;
                            break;
                        default:
                            break;
	                }


                    break;
                case "Diffuser":
                    
                    IGeometryComm parent = geometry.GetGeometryParent(m_context);
                    if (parent == null || !(parent is NewDuct))
                        throw new Exception("Geometry parent not found for duct.");

                    NewDuct pDuct = parent as NewDuct;

                    TripletComm parentStart = new TripletComm();
                    parentStart.X.Value = pDuct.Transform.Translation.X.Value - pDuct.Size.X.Value * 0.5;
                    parentStart.Y.Value = pDuct.Transform.Translation.Y.Value - pDuct.Size.Y.Value * 0.5;
                    parentStart.Z.Value = pDuct.Transform.Translation.Z.Value - pDuct.Size.Z.Value * 0.5;

                    position.X.Value = geometry.Transform.Translation.X.Value - parentStart.X.Value;
                    position.Y.Value = geometry.Transform.Translation.Y.Value - parentStart.Y.Value;
                    position.Z.Value = geometry.Transform.Translation.Z.Value - parentStart.Z.Value;

                    TripletComm diffuserPosition = new TripletComm();
                    
                    switch (((NewDuct)geometry).Axis)
	                {
                        case Axis.X:
                            position.X.Value = position.X.Value - geometry.Size.X.Value * 0.5;
                            break;
                        case Axis.Y:
                            position.Y.Value = position.Y.Value - geometry.Size.Y.Value * 0.5;
                            break;
                        case Axis.Z:
                            position.Z.Value = position.Z.Value - geometry.Size.X.Value * 0.5;
                            break;
                        case Axis.NEG_X:
                            position.X.Value = position.X.Value + geometry.Size.X.Value * 0.5;
                            break;
                        case Axis.NEG_Y:
                            position.Y.Value = position.Y.Value + geometry.Size.Y.Value * 0.5;
                            break;
                        case Axis.NEG_Z:
                            position.Z.Value = position.Z.Value + geometry.Size.X.Value * 0.5;
                            break;
                        default:
                            break;
	                }

                    return diffuserPosition;
                default:
                    break;
            }

            if (convetToPrefered)
            {
                position = getValuesInPrefferedUnit(position);
            }

                return position;

        }
        
        /// <summary>
        /// Rebuilds the tree and the GUID map from the root duct, clearing the map first so GUIDs
        /// of removed ducts disappear. The root's diffusers go on the root node, and sub-ducts are
        /// added depth first by addSubDuctAndDiffusersToHierarchy. A geometry that is not a NewDuct
        /// fails at the Subducts access.
        /// </summary>
        private void computeDuctHierarchy(IGeometryComm geometry) {

            m_ductHierarchy = new DuctHierarchy();
            m_ductHierarchy.Name = geometry.Name;
            m_ductHierarchy.ID = geometry.GUID;

            m_guidsToDucts.Clear();
            m_guidsToDucts.Add(geometry.GUID, geometry as NewDuct);

            NewDuct parentDuct = geometry as NewDuct;

            if (parentDuct.Subducts.Count > 0)
            {
                addSubDuctAndDiffusersToHierarchy(parentDuct, m_ductHierarchy);
            }

            if (parentDuct.Diffusers.Count > 0)
            {

                foreach (CommBase child in parentDuct.Diffusers)
                {
                    if (child is Diffuser)
                    {
                        m_ductHierarchy.Diffusers.Add(((Diffuser)child).Name, ((Diffuser)child).GUID);
                    }
                }
            }

        }
        /// <summary>
        /// Adds one node per sub-duct to the given node, registers each sub-duct's GUID, and
        /// recurses into its children before adding its diffusers by name. A GUID seen twice, or
        /// two diffusers with the same name on one duct, make Add throw.
        /// </summary>
        private void addSubDuctAndDiffusersToHierarchy(NewDuct parentDuct, DuctHierarchy hierarchy) {

            foreach (NewDuct subDuct in parentDuct.Subducts)
            {
                DuctHierarchy h = new DuctHierarchy();
                h.Name = subDuct.Name;
                h.ID = subDuct.GUID;

                m_guidsToDucts.Add(subDuct.GUID, subDuct);

                if (subDuct.Subducts.Count > 0)
                {
                    addSubDuctAndDiffusersToHierarchy(subDuct, h);
                }

                if (subDuct.Diffusers.Count > 0)
                {
                    foreach (CommBase child in subDuct.Diffusers)
                    {
                        if (child is Diffuser)
                        {
                            h.Diffusers.Add(((Diffuser)child).Name, ((Diffuser)child).GUID);
                        }
                    }
                }

                hierarchy.SubDucts.Add(h);

            }
        }

        /// <summary>
        /// Translation here is the centre of the object's box, so callers convert from corners
        /// before calling.
        /// </summary>
        private void setObjectTranslation(IGeometryComm geom, TripletComm translation) {
            geom.Transform.Translation.X.Value = translation.X.Value;
            geom.Transform.Translation.Y.Value = translation.Y.Value;
            geom.Transform.Translation.Z.Value = translation.Z.Value;
        }
        /// <summary>
        /// Writes a size after raising components that are too small. Ducts are raised to their own
        /// MinimumSize per axis. Diffusers are raised to 0.0508 on every axis, and then the normal
        /// axis of their plane is set to 0. For example, an XY diffuser asked for 0.03, 0.5, 0.2
        /// ends up 0.0508, 0.5, 0. Other geometry types take the size unchanged.
        /// </summary>
        private void setObjectSize(IGeometryComm geom, TripletComm size) {
            TripletComm newSize = new TripletComm();
            newSize.X.Value = size.X.Value;
            newSize.Y.Value = size.Y.Value;
            newSize.Z.Value = size.Z.Value;

            if (geom is NewDuct)
            {
                NewDuct d = geom as NewDuct;
                if (size.X.Value < d.MinimumSize.X.Value)
                    newSize.X.Value = d.MinimumSize.X.Value;
                if (size.Y.Value < d.MinimumSize.Y.Value)
                    newSize.Y.Value = d.MinimumSize.Y.Value;
                if (size.Z.Value < d.MinimumSize.Z.Value)
                    newSize.Z.Value = d.MinimumSize.Z.Value;
            }
            else if (geom is Diffuser)
            {
                if (size.X.Value < 0.0508)
                    newSize.X.Value = 0.0508;
                if (size.Y.Value < 0.0508)
                    newSize.Y.Value = 0.0508;
                if (size.Z.Value < 0.0508)
                    newSize.Z.Value = 0.0508;

                switch (((Diffuser)geom).Plane)
                {
                    case DiffuserPlane.XY:
                        newSize.Z.Value = 0;
                        break;
                    case DiffuserPlane.YZ:
                        newSize.X.Value = 0;
                        break;
                    case DiffuserPlane.XZ:
                        newSize.Y.Value = 0;
                        break;
                    default:
                        break;
                }
                
            }

            geom.Size.X.Value = newSize.X.Value;
            geom.Size.Y.Value = newSize.Y.Value;
            geom.Size.Z.Value = newSize.Z.Value;

        }

        /// <summary>
        /// Sizes and places a new duct against a face of its parent. The new duct is 0.6096 long
        /// along the face normal and has a square section whose side is the smaller of the parent's
        /// two face dimensions, held in the variable greater. Its centre sits half its length
        /// outside the face, and its axis points away from the parent. An unknown face leaves size
        /// and translation at zero with axis X.
        /// </summary>
        private void getDuctPropertiesBasedOnSelectedFace(NewDuct parentDuct,string selectedFace, bool useClickPoint, 
            out TripletComm ductSize, out TripletComm ductTranslation, out Axis ductAxis)
        {
            ductSize = new TripletComm();
            ductTranslation = new TripletComm();
            ductAxis = Axis.X;


            double greater = 0;

            switch (selectedFace)
            {
                case "X-Min":
                case "X-Max":
                    ductSize.X.Value = 0.6096;
                    if (parentDuct.Size.Y.Value < parentDuct.Size.Z.Value) { greater = parentDuct.Size.Y.Value; }
                    else { greater = parentDuct.Size.Z.Value; }
                    ductSize.Y.Value = greater; ductSize.Z.Value = greater;
                    break;
                case "Y-Min":
                case "Y-Max":
                    ductSize.Y.Value = 0.6096;
                    if (parentDuct.Size.X.Value < parentDuct.Size.Z.Value) { greater = parentDuct.Size.X.Value; }
                    else { greater = parentDuct.Size.Z.Value; }
                    ductSize.X.Value = greater; ductSize.Z.Value = greater;
                    break;
                case "Z-Min":
                case "Z-Max":
                    ductSize.Z.Value = 0.6096;
                    if (parentDuct.Size.X.Value < parentDuct.Size.Y.Value) { greater = parentDuct.Size.X.Value; }
                    else { greater = parentDuct.Size.Y.Value; }
                    ductSize.X.Value = greater; ductSize.Y.Value = greater;
                    break;
                default:
                    break;
            }

            // Example: parent centre X 2, size X 1 and face X-Max give centre X 2 + 0.5 + 0.3048 =
            // 2.8048, so the new duct starts at X 2.5, flush with the face.
            switch (selectedFace)
            {
                case "X-Min":
                    ductTranslation.X.Value = parentDuct.Transform.Translation.X.Value - parentDuct.Size.X.Value * 0.5 - ductSize.X.Value * 0.5;
                    ductAxis = Axis.NEG_X;
                    break;
                case "X-Max":
                    ductTranslation.X.Value = parentDuct.Transform.Translation.X.Value + parentDuct.Size.X.Value * 0.5 + ductSize.X.Value * 0.5;
                    ductAxis = Axis.X;
                    break;
                case "Y-Min":
                    ductTranslation.Y.Value = parentDuct.Transform.Translation.Y.Value - parentDuct.Size.Y.Value * 0.5 - ductSize.Y.Value * 0.5;
                    ductAxis = Axis.NEG_Y;
                    break;
                case "Y-Max":
                    ductTranslation.Y.Value = parentDuct.Transform.Translation.Y.Value + parentDuct.Size.Y.Value * 0.5 + ductSize.Y.Value * 0.5;
                    ductAxis = Axis.Y;
                    break;
                case "Z-Min":
                    ductTranslation.Z.Value = parentDuct.Transform.Translation.Z.Value - parentDuct.Size.Z.Value * 0.5 - ductSize.Z.Value * 0.5;
                    ductAxis = Axis.NEG_Z;
                    break;
                case "Z-Max":
                    ductTranslation.Z.Value = parentDuct.Transform.Translation.Z.Value + parentDuct.Size.Z.Value * 0.5 + ductSize.Z.Value * 0.5;
                    ductAxis = Axis.Z;
                    break;
                default:
                    break;
            }

            // With a click point, the two in-face coordinates come from
            // getUpdatedTranslationOnSelectedFace. Otherwise they copy the parent's centre, so the
            // new duct sits in the middle of the face.
            if (useClickPoint)
            {
                ductTranslation = getUpdatedTranslationOnSelectedFace(parentDuct, ductSize, selectedFace, ductTranslation);
                return;
            }

            switch (selectedFace)
            {
                case "X-Min":
                case "X-Max":
                    ductTranslation.Y.Value = parentDuct.Transform.Translation.Y.Value;
                    ductTranslation.Z.Value = parentDuct.Transform.Translation.Z.Value;
                    break;
                case "Y-Min":
                case "Y-Max":
                    ductTranslation.X.Value = parentDuct.Transform.Translation.X.Value;
                    ductTranslation.Z.Value = parentDuct.Transform.Translation.Z.Value;
                    break;
                case "Z-Min":
                case "Z-Max":
                    ductTranslation.X.Value = parentDuct.Transform.Translation.X.Value;
                    ductTranslation.Y.Value = parentDuct.Transform.Translation.Y.Value;
                    break;
                default:
                    break;
            }

        }
        /// <summary>
        /// Diffuser counterpart. The diffuser has zero thickness along the face normal and a square
        /// of the smaller face dimension, and its plane lies in the face: X faces give YZ, Y faces
        /// XZ and Z faces XY. Its centre lies on the face itself, so X-Max on a parent with centre
        /// X 2 and size 1 gives X 2.5.
        /// </summary>
        private void getDiffuserPropertiesBasedOnSelectedFace(NewDuct parentDuct, string selectedFace, bool useClickPoint, 
            out TripletComm diffuserSize, out TripletComm diffuserTranslation, out DiffuserPlane plane)
        {
            diffuserSize = new TripletComm();
            diffuserTranslation = new TripletComm();
            plane = DiffuserPlane.XY;

            double greater = 0;

            switch (selectedFace)
            {
                case "X-Min":
                case "X-Max":
                    diffuserSize.X.Value = 0;
                    greater = parentDuct.Size.Y.Value < parentDuct.Size.Z.Value ? parentDuct.Size.Y.Value : parentDuct.Size.Z.Value;
                    diffuserSize.Y.Value = greater; diffuserSize.Z.Value = greater;
                    plane = DiffuserPlane.YZ;
                    break;
                case "Y-Min":
                case "Y-Max":
                    diffuserSize.Y.Value = 0;
                    greater = parentDuct.Size.X.Value < parentDuct.Size.Z.Value ? parentDuct.Size.X.Value : parentDuct.Size.Z.Value;
                    diffuserSize.X.Value = greater; diffuserSize.Z.Value = greater;
                    plane = DiffuserPlane.XZ;
                    break;
                case "Z-Min":
                case "Z-Max":
                    diffuserSize.Z.Value = 0;
                    greater = parentDuct.Size.X.Value < parentDuct.Size.Y.Value ? parentDuct.Size.X.Value : parentDuct.Size.Y.Value;
                    diffuserSize.X.Value = greater; diffuserSize.Y.Value = greater;
                    plane = DiffuserPlane.XY;
                    break;
                default:
                    break;
            }

            switch (selectedFace)
            {
                case "X-Min":
                    diffuserTranslation.X.Value = parentDuct.Transform.Translation.X.Value - parentDuct.Size.X.Value * 0.5;
                    break;
                case "X-Max":
                    diffuserTranslation.X.Value = parentDuct.Transform.Translation.X.Value + parentDuct.Size.X.Value * 0.5;
                    break;
                case "Y-Min":
                    diffuserTranslation.Y.Value = parentDuct.Transform.Translation.Y.Value - parentDuct.Size.Y.Value * 0.5;
                    break;
                case "Y-Max":
                    diffuserTranslation.Y.Value = parentDuct.Transform.Translation.Y.Value + parentDuct.Size.Y.Value * 0.5;
                    break;
                case "Z-Min":
                    diffuserTranslation.Z.Value = parentDuct.Transform.Translation.Z.Value - parentDuct.Size.Z.Value * 0.5;
                    break;
                case "Z-Max":
                    diffuserTranslation.Z.Value = parentDuct.Transform.Translation.Z.Value + parentDuct.Size.Z.Value * 0.5;
                    break;
                default:
                    break;
            }

            if (useClickPoint)
            {
                diffuserTranslation = getUpdatedTranslationOnSelectedFace(parentDuct, diffuserSize, selectedFace, diffuserTranslation);
                return;
            }

            switch (selectedFace)
            {
                case "X-Min":
                case "X-Max":
                    diffuserTranslation.Y.Value = parentDuct.Transform.Translation.Y.Value;
                    diffuserTranslation.Z.Value = parentDuct.Transform.Translation.Z.Value;
                    break;
                case "Y-Min":
                case "Y-Max":
                    diffuserTranslation.X.Value = parentDuct.Transform.Translation.X.Value;
                    diffuserTranslation.Z.Value = parentDuct.Transform.Translation.Z.Value;
                    break;
                case "Z-Min":
                case "Z-Max":
                    diffuserTranslation.X.Value = parentDuct.Transform.Translation.X.Value;
                    diffuserTranslation.Y.Value = parentDuct.Transform.Translation.Y.Value;
                    break;
                default:
                    break;
            }
            
        }

        /// <summary>
        /// Sets the two in-face coordinates of a new object from the parent's
        /// CurrentClickedPosition. Along the shorter face dimension the object is centred on the
        /// parent. Along the longer one it follows the click, but snaps flush to the parent's start
        /// or end when the click lies within half the new size of it. On a tie, the first of the
        /// two axes follows the click. The normal coordinate from inTranslation is kept, and the
        /// input triple is not modified.
        /// </summary>
        private TripletComm getUpdatedTranslationOnSelectedFace(IGeometryComm parentDuct, TripletComm newSize, string selectedFace, TripletComm inTranslation) { 
            TripletComm clonedInTranslation = new TripletComm(inTranslation.X.Value
                , inTranslation.Y.Value, inTranslation.Z.Value);
            switch (selectedFace)
            {
                case "X-Min":
                case "X-Max":

                    if (parentDuct.Size.Y.Value < parentDuct.Size.Z.Value)
                    {
                        clonedInTranslation.Y.Value = parentDuct.Transform.Translation.Y.Value;
                        TripletComm start = getObjectStart(parentDuct);
                        // Example: with the parent's Z running from 0 to 4 and new size Z 0.5, a
                        // click at 0.1 gives 0.25, a click at 3.9 gives 3.75, and a click at 2
                        // stays at 2.
                        if (Math.Abs(start.Z.Value - parentDuct.CurrentClickedPosition.Third) < newSize.Z.Value * 0.5)
                        {
                            clonedInTranslation.Z.Value = start.Z.Value + newSize.Z.Value * 0.5;
                        }
                        else
                        {
                            TripletComm end = getObjectEnd(parentDuct);

                            if (Math.Abs(end.Z.Value - parentDuct.CurrentClickedPosition.Third) < newSize.Z.Value * 0.5)
                            {
                                clonedInTranslation.Z.Value = end.Z.Value - newSize.Z.Value * 0.5;
                            }
                            else {
                                clonedInTranslation.Z.Value = parentDuct.CurrentClickedPosition.Third;
                            }
                        }
                    }
                    else
                    {
                        TripletComm start = getObjectStart(parentDuct);

                        if (Math.Abs(start.Y.Value - parentDuct.CurrentClickedPosition.Second) < newSize.Y.Value * 0.5)
                        {
                            clonedInTranslation.Y.Value = start.Y.Value + newSize.Y.Value * 0.5;
                        }
                        else
                        {
                            TripletComm end = getObjectEnd(parentDuct);

                            if (Math.Abs(end.Y.Value - parentDuct.CurrentClickedPosition.Second) < newSize.Y.Value * 0.5)
                            {
                                clonedInTranslation.Y.Value = end.Y.Value - newSize.Y.Value * 0.5;
                            }
                            else {
                                clonedInTranslation.Y.Value = parentDuct.CurrentClickedPosition.Second;
                            }
                        }

                        clonedInTranslation.Z.Value = parentDuct.Transform.Translation.Z.Value;
                    }
                    break;
                case "Y-Min":
                case "Y-Max":

                    if (parentDuct.Size.X.Value < parentDuct.Size.Z.Value)
                    {
                        clonedInTranslation.X.Value = parentDuct.Transform.Translation.X.Value;
                        TripletComm start = getObjectStart(parentDuct);

                        if (Math.Abs(start.Z.Value - parentDuct.CurrentClickedPosition.Third) < newSize.Z.Value * 0.5)
                        {
                            clonedInTranslation.Z.Value = start.Z.Value + newSize.Z.Value * 0.5;
                        }
                        else
                        {
                            TripletComm end = getObjectEnd(parentDuct);

                            if (Math.Abs(end.Z.Value - parentDuct.CurrentClickedPosition.Third) < newSize.Z.Value * 0.5)
                            {
                                clonedInTranslation.Z.Value = end.Z.Value - newSize.Z.Value * 0.5;
                            }
                            else
                            {
                                clonedInTranslation.Z.Value = parentDuct.CurrentClickedPosition.Third;
                            }
                        }
                    }
                    else
                    {
                        TripletComm start = getObjectStart(parentDuct);

                        if (Math.Abs(start.X.Value - parentDuct.CurrentClickedPosition.First) < newSize.X.Value * 0.5)
                        {
                            clonedInTranslation.X.Value = start.X.Value + newSize.X.Value * 0.5;
                        }
                        else
                        {
                            TripletComm end = getObjectEnd(parentDuct);

                            if (Math.Abs(end.X.Value - parentDuct.CurrentClickedPosition.First) < newSize.X.Value * 0.5)
                            {
                                clonedInTranslation.X.Value = end.X.Value - newSize.X.Value * 0.5;
                            }
                            else {
                                clonedInTranslation.X.Value = parentDuct.CurrentClickedPosition.First;
                            }
                        }

                        clonedInTranslation.Z.Value = parentDuct.Transform.Translation.Z.Value;
                    }


                    break;
                case "Z-Min":
                case "Z-Max":

                    if (parentDuct.Size.X.Value < parentDuct.Size.Y.Value)
                    {
                        clonedInTranslation.X.Value = parentDuct.Transform.Translation.X.Value;
                        TripletComm start = getObjectStart(parentDuct);

                        if (Math.Abs(start.Y.Value - parentDuct.CurrentClickedPosition.Second) < newSize.Y.Value * 0.5)
                        {
                            clonedInTranslation.Y.Value = start.Y.Value + newSize.Y.Value * 0.5;
                        }
                        else
                        {
                            TripletComm end = getObjectEnd(parentDuct);

                            if (Math.Abs(end.Y.Value - parentDuct.CurrentClickedPosition.Second) < newSize.Y.Value * 0.5)
                            {
                                clonedInTranslation.Y.Value = end.Y.Value - newSize.Y.Value * 0.5;
                            }
                            else
                            {
                                clonedInTranslation.Y.Value = parentDuct.CurrentClickedPosition.Second;
                            }
                        }
                    }
                    else
                    {
                        TripletComm start = getObjectStart(parentDuct);

                        if (Math.Abs(start.X.Value - parentDuct.CurrentClickedPosition.First) < newSize.X.Value * 0.5)
                        {
                            clonedInTranslation.X.Value = start.X.Value + newSize.X.Value * 0.5;
                        }
                        else
                        {
                            TripletComm end = getObjectEnd(parentDuct);

                            if (Math.Abs(end.X.Value - parentDuct.CurrentClickedPosition.First) < newSize.X.Value * 0.5)
                            {
                                clonedInTranslation.X.Value = end.X.Value - newSize.X.Value * 0.5;
                            }
                            else {
                                clonedInTranslation.X.Value = parentDuct.CurrentClickedPosition.First;
                            }
                        }

                        clonedInTranslation.Y.Value = parentDuct.Transform.Translation.Y.Value;
                    }

                    break;
                default:
                    break;
            }

            return clonedInTranslation;
        }

        /// <summary>
        /// Turns a face name into a DuctFace. Unknown and any unrecognised string, including null,
        /// give DuctFace.Unknown.
        /// </summary>
        private DuctFace getSelectedFace(string selectedFace) {

            DuctFace ductFace;
            switch (selectedFace)
            {
                case "X-Min":
                    ductFace = DuctFace.XMinFace;
                    break;
                case "X-Max":
                    ductFace = DuctFace.XMaxFace;
                    break;
                case "Y-Min":
                    ductFace = DuctFace.YMinFace;
                    break;
                case "Y-Max":
                    ductFace = DuctFace.YMaxFace;
                    break;
                case "Z-Min":
                    ductFace = DuctFace.ZMinFace;
                    break;
                case "Z-Max":
                    ductFace = DuctFace.ZMaxFace;
                    break;
                case "Unknown":
                    ductFace = DuctFace.Unknown;
                    break;
                default:
                    ductFace = DuctFace.Unknown;
                    break;
            }

            return ductFace;
        }

        /// <summary>
        /// Patches a renamed object into the current tree without rebuilding it. The root node is
        /// matched by GUID. For a diffuser, the root's diffuser map is re-keyed under the new name;
        /// otherwise the root's direct sub-duct nodes are searched. Entries deeper in the tree are
        /// not visited. Each loop stops right after its change, so the dictionary is not enumerated
        /// after being modified.
        /// </summary>
        private void updateObjectHierarchy(IGeometryComm geometry) {

            if (m_ductHierarchy.ID == geometry.GUID)
            {
                m_ductHierarchy.Name = geometry.Name;
                return;
            }

            if (getGeometryType(geometry) == "Diffuser")
            {
                foreach (string key in m_ductHierarchy.Diffusers.Keys)
                {
                    if (m_ductHierarchy.Diffusers[key] == geometry.GUID)
                    {
                        m_ductHierarchy.Diffusers.Remove(key);
                        m_ductHierarchy.Diffusers.Add(geometry.Name, geometry.GUID);
                        break;
                    }
                }
            }
            else {
                foreach (DuctHierarchy d in m_ductHierarchy.SubDucts)
                {
                    if (d.ID == geometry.GUID)
                    {
                        d.Name = geometry.Name;
                        break;
                    }
                }
            }

        }

        /// <summary>
        /// Finds which face of the duct was clicked. The click point is shifted by small fixed
        /// amounts and then compared with each face plane in the order X-Min, Y-Min, Z-Min, X-Max,
        /// Y-Max, Z-Max, and the first face within 0.006 wins. For example, start X 1 and a click
        /// at X 1.004 give 0.999, a distance of 0.001, so X-Min. No match returns Unknown, for
        /// which the property builders set no size or offset.
        /// </summary>
        private string getSelectedFace(NewDuct duct) {


            TripletComm clickedPoint = new TripletComm(duct.CurrentClickedPosition.First, duct.CurrentClickedPosition.Second, duct.CurrentClickedPosition.Third);
            clickedPoint.X.Value -= 0.005;
            clickedPoint.Y.Value -= 0.0015;
            clickedPoint.Z.Value -= 0.005;

            TripletComm start = new TripletComm();
            start.X.Value = duct.Transform.Translation.X.Value - duct.Size.X.Value * 0.5;
            start.Y.Value = duct.Transform.Translation.Y.Value - duct.Size.Y.Value * 0.5;
            start.Z.Value = duct.Transform.Translation.Z.Value - duct.Size.Z.Value * 0.5;

            TripletComm end = new TripletComm();
            end.X.Value = duct.Transform.Translation.X.Value + duct.Size.X.Value * 0.5;
            end.Y.Value = duct.Transform.Translation.Y.Value + duct.Size.Y.Value * 0.5;
            end.Z.Value = duct.Transform.Translation.Z.Value + duct.Size.Z.Value * 0.5;


            if (Math.Abs(start.X.Value - clickedPoint.X.Value) < 0.006)
            {
                return "X-Min";
            }
            if (Math.Abs(start.Y.Value - clickedPoint.Y.Value) < 0.006)
            {
                return "Y-Min";
            }
            if (Math.Abs(start.Z.Value - clickedPoint.Z.Value) < 0.006)
            {
                return "Z-Min";
            }
            if (Math.Abs(end.X.Value - clickedPoint.X.Value) < 0.006)
            {
                return "X-Max";
            }
            if (Math.Abs(end.Y.Value - clickedPoint.Y.Value) < 0.006)
            {
                return "Y-Max";
            }
            if (Math.Abs(end.Z.Value - clickedPoint.Z.Value) < 0.006)
            {
                return "Z-Max";
            }

            return "Unknown";
        }

        /// <summary>
        /// Runs the object's name through ModelBase.paraAllignedName, the same step RenameObject
        /// applies to typed names.
        /// </summary>
        private void removeSpacesFromObjectName(IGeometryComm obj) { 
            
            string parseName = Welvoro.CoolSim.Forms.Models.ModelBase.paraAllignedName(obj.Name);
            obj.Name = parseName;
        }

        /// <summary>
        /// Unrecognised strings, including null, fall back to M.
        /// </summary>
        private LengthUnit getLengthUnitEnum(string unitString) {

            LengthUnit lu;
            switch (unitString)
            {
                case "m":
                    lu = LengthUnit.M;
                    break;
                case "cm":
                    lu = LengthUnit.CM;
                    break;
                case "mm":
                    lu = LengthUnit.MM;
                    break;
                case "ft":
                    lu = LengthUnit.FT;
                    break;
                case "in":
                    lu = LengthUnit.IN;
                    break;
                case "U":
                    lu = LengthUnit.U;
                    break;
                default:
                    lu = LengthUnit.M;
                    break;
            }

            return lu;
        }

        /// <summary>
        /// Inverse of getLengthUnitEnum; these strings are compared with the UnitsManager base unit
        /// before any conversion.
        /// </summary>
        private string getLengthUnitString(LengthUnit unit) {
            string unitString;
            switch (unit)
            {
                case LengthUnit.M:
                    unitString = "m";
                    break;
                case LengthUnit.CM:
                    unitString = "cm";
                    break;
                case LengthUnit.MM:
                    unitString = "mm";
                    break;
                case LengthUnit.FT:
                    unitString = "ft";
                    break;
                case LengthUnit.IN:
                    unitString = "in";
                    break;
                case LengthUnit.U:
                    unitString = "U";
                    break;
                default:
                    unitString = "";
                    break;
            }
            return unitString;
        }

        /// <summary>
        /// Min corner of the object's box: the centre minus half the size on each axis.
        /// </summary>
        private TripletComm getObjectStart(IGeometryComm obj) {
            TripletComm start = new TripletComm();
            start.X.Value = obj.Transform.Translation.X.Value - obj.Size.X.Value * 0.5;
            start.Y.Value = obj.Transform.Translation.Y.Value - obj.Size.Y.Value * 0.5;
            start.Z.Value = obj.Transform.Translation.Z.Value - obj.Size.Z.Value * 0.5;

            return start;
        }
        /// <summary>
        /// Max corner of the object's box: the centre plus half the size on each axis.
        /// </summary>
        private TripletComm getObjectEnd(IGeometryComm obj) {
            TripletComm end = new TripletComm();
            end.X.Value = obj.Transform.Translation.X.Value + obj.Size.X.Value * 0.5;
            end.Y.Value = obj.Transform.Translation.Y.Value + obj.Size.Y.Value * 0.5;
            end.Z.Value = obj.Transform.Translation.Z.Value + obj.Size.Z.Value * 0.5;

            return end;
        }

    }
}

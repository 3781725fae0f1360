/*
 * Opens a direct-edit dialog for the geometry object found at DataPath. Open dialogs live in the
 * "DirectEditDialogs" folder under the first entry of the application's "Dialogs" spec. Each
 * dialog's Tag holds the object it edits, and all three methods find dialogs by comparing the GUID
 * of that Tag. When no dialog is tagged with the object, the command's Name picks the editor, with
 * getEditor as the fallback. When a dialog already is, related dialogs are closed and getEditor
 * builds a fresh editor from the object's Type. Before any editor loads, closeAllChildEditors or
 * closeAllParentEditors closes dialogs tied to related objects, and the resulting editor is added
 * to the folder and invalidated.
 */
using System;
using System.Windows.Forms.VisualStyles;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Controls;

using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Forms;
using Welvoro.Comm.Graphics.Interfaces;
using System.Windows.Forms;
using System.Windows;

namespace Welvoro.CoolSim.Commands
{
    /// <summary>
    /// Command registered under the key "EditObject"; for a new dialog, its Name and not its key
    /// decides which editor opens.
    /// </summary>
    public class EditObjectCommand : ModelCommand
    {
        public EditObjectCommand()
        {
            CommandKey = "EditObject";
            m_dataArgPropertyNames = "TargetPaths";
        }

        /// <summary>
        /// Public entry point that hands straight to run with no extra handling around it.
        /// </summary>
        override public void Run(ICommBase sender, CommandEventArgs args)
        {
            run(sender, args);
        }

        override protected void run(ICommBase sender, CommandEventArgs args)
        {

            // With no target path there is nothing to look up, so the command ends without an
            // error.
            if (String.IsNullOrEmpty(DataPath))
            {
                return;
            }

            ICommBase obj = args.Context.CurrentRootDocument.FindObject<ICommBase>(DataPath, args.Context);

            // A missing object, or one that is not an IGeometryComm, also ends the command
            // quietly, since every editor below is tagged with a geometry object.
            if ((obj == null) || !(obj is IGeometryComm))
            {
                return;
            }

            IGeometryComm geomComm = obj as IGeometryComm;
            try
            {
                // The chain walks application, then "Dialogs", then its first child, then
                // "DirectEditDialogs". Both close helpers repeat the same chain, so a change to
                // the dialog layout has to be made in all three places.
                IViewSpec dialogsFolder = (IViewSpec)((IContainerComm)(IViewSpec)((IContainerComm)(IGuiSpecSystem)((IContainerComm)args.Context.CurrentApplication)["Dialogs"])[0])["DirectEditDialogs"];

                List<ICommBase> childComms = dialogsFolder.GetCommChildren<ICommBase>(true);
                ICommBase editorComm = null;
                // isNewEditor starts true and turns false only when an open dialog is tagged with
                // an object whose GUID equals the target's.
                bool isNewEditor = true;

                // Dialogs with no Tag, or with a Tag that is not an IGuidComm, are skipped, and
                // the loop stops at the first GUID match.
                foreach (ICommBase childComm in childComms)
                {
                    object tag = childComm.Tag;

                    if (tag != null)
                    {
                        ICommBase taggedComm = tag as ICommBase;

                        if ((taggedComm is IGuidComm) && (((IGuidComm)taggedComm).GUID == ((IGuidComm)obj).GUID))
                        {
                            isNewEditor = false;
                            editorComm = childComm;
                            break;
                        }
                    }
                }

                if (isNewEditor)
                {
                    // The target goes into the context under "Object" only on this path; the
                    // branch for an already-open dialog does not add it.
                    args.Context.AddDataItem("Object", geomComm);
                    // Each Name comparison is exact and case-sensitive, and a Name matching none
                    // of these labels falls through to getEditor.
                    if (this.Name == "Open Duct Designer")
                    {
                        // Related dialogs are closed before the new editor is created and loaded;
                        // the same close-then-create order recurs in every branch below.
                        closeAllChildEditors(geomComm, args.Context);
                        DuctDesigner editor = new DuctDesigner(args.Context);
                        // This Tag is what later runs of the command and the close helpers match
                        // by GUID to find the dialog.
                        editor.Tag = geomComm;
                        editor.Load();
                        editorComm = editor;
                        isNewEditor = false;
                    }
                    else if (this.Name == "Open Sensor Editor")
                    {
                        closeAllChildEditors(geomComm, args.Context);
                        SensorEditor editor = new SensorEditor(args.Context);
                        editor.Tag = geomComm;
                        editor.Load();
                        editorComm = editor;
                        isNewEditor = false;
                    }
                    else if (this.Name == "Open VelocityIO Editor")
                    {
                        closeAllChildEditors(geomComm, args.Context);
                        VelocityInletsEditor editor = new VelocityInletsEditor(args.Context);
                        editor.Tag = geomComm;
                        editor.Load();
                        editorComm = editor;
                        isNewEditor = false;
                    }
                    else if (this.Name == "Open InletOutlets Editor")
                    {
                        // This label and "Open VelocityIO Editor" both create a
                        // VelocityInletsEditor; only the Name text differs.
                        closeAllChildEditors(geomComm, args.Context);
                        VelocityInletsEditor editor = new VelocityInletsEditor(args.Context);
                        editor.Tag = geomComm;
                        editor.Load();
                        editorComm = editor;
                        isNewEditor = false;
                    }
                    else if (this.Name == "Open Chiller Editor")
                    {
                        closeAllChildEditors(geomComm, args.Context);
                        // The chiller and pump branches also publish the object under a
                        // type-specific key before the editor is constructed, so the key is in the
                        // context when Load runs.
                        args.Context.AddDataItem("SelectedChiller", geomComm);
                        ChillerEditor editor = new ChillerEditor(args.Context);
                        editor.Tag = geomComm;
                        editor.Load();
                        editorComm = editor;
                        isNewEditor = false;
                    }
                    else if (this.Name == "open Pump Editor")
                    {
                        closeAllChildEditors(geomComm, args.Context);
                        args.Context.AddDataItem("SelectedPump", geomComm);
                        PumpEditor editor = new PumpEditor(args.Context);
                        editor.Tag = geomComm;
                        editor.Load();
                        editorComm = editor;
                        isNewEditor = false;
                    }
                    else
                    {
                        // No label matched, so the editor is chosen from the object's Type, and an
                        // unrecognised Type yields null.
                        editorComm = getEditor(geomComm, args.Context);
                    }
                }
                else
                {
                    // A dialog for this object is already open, so related dialogs are closed and
                    // a new editor is built from the Type, whatever the command's Name.
                    closeAllChildEditors(geomComm, args.Context);
                    editorComm = getEditor(geomComm, args.Context);
                }

                // editorComm is null only when getEditor had no case for the Type; otherwise the
                // editor joins the dialogs folder and is invalidated.
                if (editorComm != null)
                {
                    dialogsFolder.Add(editorComm);
                    editorComm.Invalidate();

                }
            }

            catch (Exception exp)
            {
                // Any failure, including a bad cast in the dialog lookup chain, is rethrown as a
                // plain Exception that keeps only the message, not the original type or stack
                // trace.
                throw new Exception(exp.Message);
            }

        }

        /// <summary>
        /// Picks and loads an editor from geomComm.Type. For each known type except Diffuser, the
        /// object counts as nested when its geometry parent has the same class. A nested object
        /// gets closeAllParentEditors. Otherwise closeAllChildEditors runs and, for every type but
        /// NewDuct, the object is also stored under a "Selected…" key before Load. Types with no
        /// case return null.
        /// </summary>
        private ICommBase getEditor(IGeometryComm geomComm, ICommContext context)
        {
            ICommBase editorComm = null;

            switch (geomComm.Type)
            {
                case "NewDuct":
                    NewDuct parentDuct = null;
                    parentDuct = geomComm.GetGeometryParent(context) as NewDuct;

                    // A duct nested under another NewDuct gets a DuctEditor; a duct with any other
                    // parent, or none, gets a DuctDesigner.
                    if (parentDuct != null)
                    {
                        closeAllParentEditors(geomComm, context);
                        DuctEditor editor = new DuctEditor(context);
                        editor.Tag = geomComm;
                        editor.Load();
                        editorComm = editor;
                    }
                    else
                    {
                        closeAllChildEditors(geomComm, context);
                        DuctDesigner editor = new DuctDesigner(context);
                        editor.Tag = geomComm;
                        editor.Load();
                        editorComm = editor;
                    }
                    break;

                case "Room":

                    Room rm = null;
                    rm = geomComm.GetGeometryParent(context) as Room;

                    // Both branches open a RoomEditor; they differ only in which helper closes
                    // dialogs and in whether "SelectedRoom" is set.
                    if (rm != null)
                    {
                        closeAllParentEditors(geomComm, context);
                        RoomEditor editor = new RoomEditor(context);
                        editor.Tag = geomComm;
                        editor.Load();
                        editorComm = editor;

                    }
                    else
                    {
                        closeAllChildEditors(geomComm, context);
                        RoomEditor editor = new RoomEditor(context);
                        // This key is set after construction but before Load, and every
                        // "Selected…" key in this method is added before its Load call.
                        context.AddDataItem("SelectedRoom", geomComm);
                        editor.Tag = geomComm;
                        editor.Load();
                        editorComm = editor;

                    }
                    break;

                case "Diffuser":

                    // not supporting editing detached diffuser (because saving to message library is still needed)
                    closeAllParentEditors(geomComm, context);
                    // closeAllParentEditors closes the dialog of the duct tree the diffuser sits
                    // on, if any, and no "Selected…" key is set for diffusers.
                    DiffuserEditor diffuserEditor = new DiffuserEditor(context);
                    diffuserEditor.Tag = geomComm;
                    diffuserEditor.Load();
                    editorComm = diffuserEditor;
                    break;

                case "Sensor":
                    Sensor parentSensor = null;
                    parentSensor = geomComm.GetGeometryParent(context) as Sensor;

                    if (parentSensor != null)
                    {
                        closeAllParentEditors(geomComm, context);
                        SensorEditor editor = new SensorEditor(context);
                        editor.Tag = geomComm;
                        editor.Load();
                        editorComm = editor;
                    }
                    else
                    {
                        closeAllChildEditors(geomComm, context);
                        SensorEditor editor = new SensorEditor(context);
                        context.AddDataItem("SelectedSensor", geomComm);
                        editor.Tag = geomComm;
                        editor.Load();
                        editorComm = editor;
                    }
                    break;

                // InletsOutlets and VelocityIO both use VelocityInletsEditor and differ only in
                // the parent type tested and the "Selected…" key.
                case "InletsOutlets":
                    InletsOutlets io = null;
                    io = geomComm.GetGeometryParent(context) as InletsOutlets;

                    if (io != null)
                    {
                        closeAllParentEditors(geomComm, context);
                        VelocityInletsEditor editor = new VelocityInletsEditor(context);
                        editor.Tag = geomComm;
                        editor.Load();
                        editorComm = editor;
                    }
                    else
                    {
                        closeAllChildEditors(geomComm, context);
                        VelocityInletsEditor editor = new VelocityInletsEditor(context);
                        context.AddDataItem("SelectedInletsOutlets", geomComm);
                        editor.Tag = geomComm;
                        editor.Load();
                        editorComm = editor;
                    }
                    break;
                case "VelocityIO":
                    VelocityIO veloIO = null;
                    veloIO = geomComm.GetGeometryParent(context) as VelocityIO;

                    if (veloIO != null)
                    {
                        closeAllParentEditors(geomComm, context);
                        VelocityInletsEditor editor = new VelocityInletsEditor(context);
                        editor.Tag = geomComm;
                        editor.Load();
                        editorComm = editor;
                    }
                    else
                    {
                        closeAllChildEditors(geomComm, context);
                        VelocityInletsEditor editor = new VelocityInletsEditor(context);
                        context.AddDataItem("SelectedVelocityIO", geomComm);
                        editor.Tag = geomComm;
                        editor.Load();
                        editorComm = editor;
                    }
                    break;
                case "Chiller":
                    Chiller parentChiller = null;
                    parentChiller = geomComm.GetGeometryParent(context) as Chiller;

                    if (parentChiller != null)
                    {
                        closeAllParentEditors(geomComm, context);
                        ChillerEditor editor = new ChillerEditor(context);
                        editor.Tag = geomComm;
                        editor.Load();
                        editorComm = editor;
                    }
                    else
                    {
                        closeAllChildEditors(geomComm, context);
                        ChillerEditor editor = new ChillerEditor(context);
                        context.AddDataItem("SelectedChiller", geomComm);
                        editor.Tag = geomComm;
                        editor.Load();
                        editorComm = editor;
                    }
                    break;
                case "Pump":
                    Pump parentPump = null;
                    parentPump = geomComm.GetGeometryParent(context) as Pump;

                    if (parentPump != null)
                    {
                        closeAllParentEditors(geomComm, context);
                        PumpEditor editor = new PumpEditor(context);
                        editor.Tag = geomComm;
                        editor.Load();
                        editorComm = editor;
                    }
                    else
                    {
                        closeAllChildEditors(geomComm, context);
                        PumpEditor editor = new PumpEditor(context);
                        context.AddDataItem("SelectedPump", geomComm);
                        editor.Tag = geomComm;
                        editor.Load();
                        editorComm = editor;
                    }
                    break;
            }

            // Null when geomComm.Type matched none of the cases above.
            return editorComm;
        }

        /// <summary>
        /// Collects target objects and closes the first open dialog tagged with each target's GUID.
        /// For a NewDuct, the targets are every geometry child of its root duct. For a Room, the
        /// target is the room returned by the document's GetRoom. For anything else, the targets
        /// are the geometry children of that room that share the object's ObjectType and Name.
        /// </summary>
        private void closeAllChildEditors(IGeometryComm geomComm, ICommContext context)
        {
            //get open dialogs
            IViewSpec dialogsFolder = (IViewSpec)((IContainerComm)(IViewSpec)((IContainerComm)(IGuiSpecSystem)((IContainerComm)context.CurrentApplication)["Dialogs"])[0])["DirectEditDialogs"];
            List<ICommBase> childComms = dialogsFolder.GetCommChildren<ICommBase>(true);

            // The document comes from this command's own CurrentContext rather than the context
            // parameter, and it is cast to CoolSimDoc.
            CoolSimDoc doc = (CoolSimDoc)this.CurrentContext.CurrentRootDocument;
            Room dumpRoom = doc.GetRoom();

            List<IGeometryComm> targetCommList = new List<IGeometryComm>();
            if (geomComm is NewDuct)
            {
                targetCommList = (geomComm as NewDuct).GetRootDuct(geomComm as NewDuct, context).GetAllGeometryChildren(context);
            }

            else if (geomComm is Room)
            {
                // The document's room is the target here, whichever Room geomComm is.
                targetCommList.Add(dumpRoom);
            }

            else
            {
                List<IGeometryComm> allInletsOutletsComms = dumpRoom.GetAllGeometryChildren(context);
                for (int i = 0; i < allInletsOutletsComms.Count; i++)
                {
                    // Matching uses ObjectType plus Name, not GUID. For example, two sensors both
                    // named "S1" in the room would both become targets.
                    if (allInletsOutletsComms[i].ObjectType == geomComm.ObjectType && allInletsOutletsComms[i].Name == geomComm.Name)
                    {
                        targetCommList.Add(allInletsOutletsComms[i]);
                    }
                }
            }


            foreach (IGeometryComm comm in targetCommList)
            {
                foreach (ICommBase childComm in childComms)
                {
                    var tag = childComm.Tag;
                    if (tag != null)
                    {
                        ICommBase taggedComm = tag as ICommBase;

                        // The break after CloseOut means at most one dialog per target is closed,
                        // even if several carry the same GUID.
                        if ((taggedComm is IGuidComm) && (((IGuidComm)taggedComm).GUID == comm.GUID))
                        {
                            childComm.CloseOut(context);
                            break;

                        }
                    }
                }
            }
        }

        /// <summary>
        /// Closes the dialog of the root duct above geomComm. For a NewDuct that is its own root;
        /// for a Diffuser it is the root of its parent duct. Any other type leaves targetComm null,
        /// so nothing is closed.
        /// </summary>
        private void closeAllParentEditors(IGeometryComm geomComm, ICommContext context)
        {
            //get open dialogs
            IViewSpec dialogsFolder = (IViewSpec)((IContainerComm)(IViewSpec)((IContainerComm)(IGuiSpecSystem)((IContainerComm)context.CurrentApplication)["Dialogs"])[0])["DirectEditDialogs"];
            List<ICommBase> childComms = dialogsFolder.GetCommChildren<ICommBase>(true);

            IGeometryComm targetComm = null;
            if (geomComm is NewDuct)
            {
                NewDuct duct = geomComm as NewDuct;
                targetComm = duct.GetRootDuct(geomComm as NewDuct, context);
            }

            else if (geomComm is Diffuser)
            {
                Diffuser ie = geomComm as Diffuser;
                // A diffuser whose geometry parent is not a NewDuct leaves no duct to edit.
                NewDuct dt = ie.GetGeometryParent(context) as NewDuct;
                targetComm = dt != null ? dt.GetRootDuct(dt, context) : null;
            }

            if ((targetComm == null) || !(targetComm is NewDuct))
            {
                return;
            }

            foreach (ICommBase childComm in childComms)
            {
                var tag = childComm.Tag;
                if (tag != null)
                {
                    ICommBase taggedComm = tag as ICommBase;

                    if ((taggedComm is IGuidComm) && (((IGuidComm)taggedComm).GUID == targetComm.GUID))
                    {
                        // Returns after the first match, so at most one dialog is closed per call.
                        childComm.CloseOut(context);
                        return;
                    }
                }
            }

        }
    }
}

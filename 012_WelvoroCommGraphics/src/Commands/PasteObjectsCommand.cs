/*
 * Pastes duplicates of the geometry objects found on the command's DataPath at a point picked in
 * the viewer, working in two passes through run. On the first pass no paste position is set. The
 * command registers itself as an event handler on the parent ISpecSystem, records a
 * SendMouseInViewerEvent data item, broadcasts RequestMouseInViewerEvent and returns with
 * IsWaitingForPastePosition true. HandleCommandEvent takes the SendMouseInViewerEvent reply,
 * stores MouseX and MouseY in PastePosition and calls Run again. That pass duplicates, places,
 * reselects and groups the objects, then resets the position to unset.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Utils;
using System.ComponentModel;
using Welvoro.Comm.AtomLists;

namespace Welvoro.Comm.Graphics.Commands
{
    public class PasteObjectsCommand : ModelCommand
    {
        /// <summary>
        /// Set once a mouse position has been requested, and cleared by HandleCommandEvent after
        /// the Run it triggers returns; while it is set, run skips the request step.
        /// </summary>
        private bool m_isWaiting;
        private bool m_isBeingHandled;

        /// <summary>
        /// Pair atom stored in Args under Paste Position; a negative X or Y means no position has
        /// been received yet.
        /// </summary>
        public virtual PairComm PastePosition
        {
            get { return (PairComm)Args["Paste Position"]; }
        }

        [StateProperty(FieldTypes.Boolean)]
        [Category("PasteObjectsCommand")]
        [Description("")]
        public virtual bool IsWaitingForPastePosition
        {
            get { return m_isWaiting; }
            set { m_isWaiting = value; }
        }

        [StateProperty(FieldTypes.Boolean)]
        [Category("PasteObjectsCommand")]
        [Description("")]
        public virtual bool IsBeingHandled
        {
            get { return m_isBeingHandled; }
            set { m_isBeingHandled = value; }
        }

        static int m_numPastes;

        public PasteObjectsCommand()
        {
            CommandKey = "PasteObjects";
            m_dataArgPropertyNames = "TargetPaths,IsWaitingForPastePosition";
            // The atom must exist before PastePosition is read, since the getter casts Args["Paste
            // Position"]; starting both coordinates at -1 makes the first run ask the viewer for a
            // position.
            Args.Add("Paste Position", new PairComm());
            PastePosition.X.Value = -1;
            PastePosition.Y.Value = -1;

        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {

            ISpecSystem specSys = GetCommParent <ISpecSystem>();
            ICommContext context = args.Context;
            // First pass: the command subscribes for the reply and requests the mouse position
            // only when it is not already waiting and the position is unset; returning here leaves
            // all paste work to the Run called from HandleCommandEvent.
            if (!m_isWaiting)
            {
                if ((PastePosition.X.Value < 0) || (PastePosition.Y.Value < 0))
                {
                    specSys.AddEventHandler(this);
                    specSys.AddEventHandlerToCache(this);
                    args.Context.CurrentApplication.GetDataSystem(args.Context).AddDataItem("SendMouseInViewerEvent", "PasteObjectsCommand", GUID, args.Context);
                    m_isWaiting = true;
                    fireGetMouseInViewerEvent(args.Context);
                    return;
                }
            }
            // Catches a run that arrives while waiting but still lacks a position, e.g. X at 120
            // and Y still at -1; it exits without pasting and without firing the long-operation
            // events.
            if ((PastePosition.X.Value < 0) || (PastePosition.Y.Value < 0))
            {
                return;
            }
            fireStartLongOperationEvent(args.Context);
            // Undoes the two registrations made in the first pass.
            specSys.RemoveEventHandler(this);
            specSys.RemoveEventHandlerFromCache(this);
            // get the graphics document
            IRootDocumentComm currentDoc = args.Context.CurrentApplication.Session.CurrentContext.CurrentRootDocument;
            currentDoc.GetSelections("Graphics", args.Context);
            currentDoc.RemoveSelections("Graphics", args.Context);
            IGeometryDocument geomDoc = (IGeometryDocument)currentDoc;
            // get the list of objects to paste
            List<IGeometryComm> objsToRemake = new List<IGeometryComm>();
            // Each comma-separated path may resolve to several objects; any that are not
            // IGeometryComm are dropped.
            foreach (string obPath in DataPath.SplitByComma())
            {
                foreach (ICommBase targObj in PathComm.FindObjects(obPath, args.Context))
                {
                    if (targObj is IGeometryComm)
                    {
                        objsToRemake.Add((IGeometryComm)targObj);
                    }
                }
            }
            // get the mouse position
            double posX, posY, posZ;
            // These come from args.Data and must be boxed doubles, or the unboxing casts throw
            // InvalidCastException.
            posX = (double)args.Data["PositionX"];
            posY = (double)args.Data["PositionY"];
            posZ = (double)args.Data["PositionZ"];
            // get the size and center of the group of existing objects
            CBTuple<DoubleTriple> centerAndSize = GeometryComm.GetBoundingBox(objsToRemake).GetCenterAndSizeFromBoundingBox();
            // delete and reset the selection
            currentDoc.GetSelections("Graphics", context);
            currentDoc.RemoveSelections("Graphics", args.Context);
            geomDoc.GraphicsEngine.UnGroupSelected();
            geomDoc.GraphicsEngine.DeselectAll();
            // Duplicate objects on paste, we need a mapping of the parents to the new children
            Dictionary<IGeometryComm, List<IGeometryComm>> parentChildMapNew = new Dictionary<IGeometryComm, List<IGeometryComm>>();
            Dictionary<IGeometryComm, List<IGeometryComm>> parentChildMapOld = new Dictionary<IGeometryComm, List<IGeometryComm>>();
            Dictionary<IGeometryComm, IGeometryComm> parentOldNewMap = new Dictionary<IGeometryComm, IGeometryComm>();
            List<IGeometryComm> newObjs = new List<IGeometryComm>();
            IGeometryComm geomParent;
            // An individually selectable object is copied one-to-one; any other object causes its
            // geometry parent to be copied, once per parent. Example: children A and B of parent P
            // that cannot be selected alone produce a single copy P'. P' is keyed under A in
            // parentOldNewMap, and parentChildMapNew[P] collects A and B.
            foreach (IGeometryComm targObj in objsToRemake)
            {
                if (targObj.CanBeSelectedIndividually)
                {
                    TripletComm newLocalOffset = targObj.LocalOffset;
                    IGeometryComm newObj = (IGeometryComm)targObj.Duplicate(targObj.Name);
                    newObjs.Add(newObj);
                    // Individually selectable copies are added here; the loop below skips them.
                    geomDoc.AddGeometryObject(newObj, true, false, true, args.Context);
                    parentOldNewMap[targObj] = newObj;
                }
                else
                {
                    geomParent = targObj.GetGeometryParent(args.Context);
                    if (geomParent != null)
                    {
                        IGeometryComm newParent = null;
                        if (!parentChildMapNew.ContainsKey(geomParent))
                        {
                            parentChildMapNew[geomParent] = new List<IGeometryComm>();
                            newParent = (IGeometryComm)geomParent.Duplicate(geomParent.Name);
                            newObjs.Add(newParent);
                            parentOldNewMap[targObj] = newParent;
                        }
                        parentChildMapNew[geomParent].Add(targObj);
                    }
                }
            }

            foreach (IGeometryComm parObj in parentOldNewMap.Values)
            {
                // Copies of objects selectable on their own were added above already.
                if (parObj.Parent == null)
                    geomDoc.AddGeometryObject(parObj, true, false, true, args.Context);
            }

            IPreferencesComm prefsComm = (IPreferencesComm)context.CurrentMainApplication["Preferences"];
            string preferenceString = prefsComm.GetPreferenceAsString("General", "Object Insert Position", context);
            // Enum.Parse throws if the stored preference text is not a valid
            // ObjectInsertPlacementAdjustment value.
            GeometryComm.DoPlacementAdjustmentManual((ObjectInsertPlacementAdjustment)Enum.Parse(typeof(ObjectInsertPlacementAdjustment), preferenceString),
                                        new CBTriplet<double, double, double>(posX, posY, posZ),
                                        new CBTriplet<double, double, double>(centerAndSize.First.First, centerAndSize.First.Second, centerAndSize.First.Third),
                                        new CBTriplet<double, double, double>(centerAndSize.Second.First, centerAndSize.Second.Second, centerAndSize.Second.Third),
                                        newObjs, true, context);

            // Rebuild the new objects
            foreach (IGeometryComm newObj in newObjs)
            {
                newObj.Repair(context);
                newObj.RefreshObject(context);
                // A copy that selects its children on selection puts those children, not itself,
                // into the Graphics selection and the engine selection; a copy that is not
                // selectable in the viewer is not selected at all.
                if (newObj.CanBeSelectedInViewer && !newObj.SelectChildrenOnSelect)
                {
                    currentDoc.AddSelection(newObj, "Graphics", false, args.Context);
                    geomDoc.GraphicsEngine.Select(newObj.GUID);
                }
                else if (newObj.CanBeSelectedInViewer && newObj.SelectChildrenOnSelect)
                {
                    foreach (IGeometryComm newObjChild in newObj.GetGeometryChildren<IGeometryComm>(context))
                    {
                        currentDoc.AddSelection(newObjChild, "Graphics", false, args.Context);
                        geomDoc.GraphicsEngine.Select(newObjChild.GUID);
                    }
                }
            }
            // Set the mouse position back to unset
            PastePosition.X.Value = -1;
            PastePosition.Y.Value = -1;
            // Groups the selection built in the loop above.
            geomDoc.GraphicsEngine.GroupSelected();
            fireEndLongOperationEvent(args.Context);
        }

        /// <summary>
        /// Broadcasts RequestMouseInViewerEvent with an empty data dictionary through the session's
        /// command system; the answer is handled below as SendMouseInViewerEvent.
        /// </summary>
        protected virtual void fireGetMouseInViewerEvent(ICommContext context)
        {
            Dictionary<string, object> dataArgs = new Dictionary<string, object>();
            CommandEventArgs cmdEventArgs = new CommandEventArgs("RequestMouseInViewerEvent",
                buildTarget("RequestMouseInViewerEvent", context), context, dataArgs, "",
                CommandMode.Broadcast);
            context.CurrentApplication.Session.Commands.SendCommandEvent(this, cmdEventArgs);
        }

        /// <summary>
        /// Only SendMouseInViewerEvent is handled, and its MouseX and MouseY must be boxed ints.
        /// Run executes while m_isWaiting is still true, so run goes straight to pasting; the flag
        /// is cleared only after Run returns.
        /// </summary>
        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            if (args.CommandName == "SendMouseInViewerEvent")
            {
                PastePosition.X.Value = (int)args.Data["MouseX"];
                PastePosition.Y.Value = (int)args.Data["MouseY"];
                this.Run(sender, args);
                m_isWaiting = false;
            }
        }
    }
}

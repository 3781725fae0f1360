/*
 * Connects a graphics engine to a geometry document model through named commands. InitializeSystem
 * registers the command names, HandleCommandEvent dispatches them by name, and engine events come
 * back in as further commands. The engine's handlers are attached and detached around document
 * loads and background geometry calculations, tracked by m_isHooked and m_insideLongOperation.
 * Engine transform events are serialized through a busy slot and a queue, and FireObjectTransform
 * turns each batch into GeometryTransformed commands that record undo snapshots. Selection
 * requests widen a pick to its whole group or row, update the document selection, then mirror it
 * into the engine while m_ignoreObjectTransform suppresses echoed engine events.
 */
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Graphics.Extensions;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Graphics.ViewSpec;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Utils;
using Welvoro.Graphics.Base;
using Welvoro.Graphics.Interfaces;
using Welvoro.Graphics.Web;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Welvoro.Comm.Graphics.Setup
{
    /// <summary>
    /// A spec system that owns no geometry of its own. It holds a reference to the current engine
    /// and document and reacts to commands and engine events, so its state is the hook flags, the
    /// long-operation flag and the pending background-task identifiers below.
    /// </summary>
    public class GraphicsComm : SpecSystem
    {
        #region Members

        /// <summary>
        /// Replaced on GraphicsDocumentReady, EndGeometryRefresh and NewProject, and set to null
        /// when a background calculation starts. ViewerReadyForEngine and the open handling check
        /// it for null, but most selection and transform paths dereference it directly and so
        /// assume an engine is loaded.
        /// </summary>
        protected IGraphicsEngineWithEvents m_engine = null;
        protected IGeometryComm m_currentGeom = null;
        /// <summary>
        /// The document most recently made current; CreateFromLegacy compares against it and does
        /// nothing when asked to rebuild the document that is already current.
        /// </summary>
        protected IGeometryDocument m_currentDoc = null;
        /// <summary>
        /// Set to true only by addHooks once the engine lock is obtained and every handler is
        /// attached, and set to false only by removeHooks. Both methods test it so a second call is
        /// a no-op, and FireSimpleEvent drops InvalidateGraphicsView while it is false.
        /// </summary>
        protected bool m_isHooked;
        /// <summary>
        /// This lock is static, so the transform slot and queue are guarded by one lock shared
        /// across every instance of this class.
        /// </summary>
        private static object m_transformLock = new object();
        #endregion Members

        #region Public Properties
        /// <summary>
        /// Used both as the document selection group name and as the prefix buildTarget puts on
        /// outgoing command names, so overriding it in a subclass changes both together.
        /// </summary>
        public virtual string SelectionName { get { return "Graphics"; } }
        #endregion Public Properties


        /// <summary>
        /// Set to true when a load or background geometry calculation begins and cleared by the
        /// EndGeometryRefresh branch. While it is true, open handling does not re-hook, viewers are
        /// not given the engine, and selection requests and AddNewGraphicsObject are ignored.
        /// </summary>
        protected bool m_insideLongOperation;
        /// <summary>
        /// Container that CreateFromLegacy detached the legacy document from before rebuilding it.
        /// </summary>
        private IContainerComm m_lastParent;
        /// <summary>
        /// Document GUID of the running background task; the TaskCompleted branch acts only while
        /// this is non-empty and clears it on a matching completion.
        /// </summary>
        private string m_waitingForGuid;
        /// <summary>
        /// GUID of the background task object; a TaskCompleted command is acted on only when its
        /// TaskId equals this value, so completions of unrelated tasks are ignored.
        /// </summary>
        private string m_waitingForId;
        /// <summary>
        /// Name given to the background task, either CalculateGeometry or CalculateLegacy; the
        /// TaskCompleted branch uses it to pick the follow-up, and only the legacy case initializes
        /// the engine first.
        /// </summary>
        private string m_waitingForIdName;
        private static double s_lastZTransform = -1d;
        /// <summary>
        /// Subscribers are notified through RaiseGeometryClicked; nothing else in this class raises
        /// it.
        /// </summary>
        public event Action<IGeometryComm> GeometryClicked;
        /// <summary>Set by a viewport from a press to its release: the moves of one drag share it, one Undo step.</summary>
        public UndoReduOperation DragOperation;

        /// <summary>
        /// Lets a viewport or other caller raise GeometryClicked; with no subscribers the
        /// null-conditional call does nothing.
        /// </summary>
        public void RaiseGeometryClicked(IGeometryComm geometry)
        {
            GeometryClicked?.Invoke(geometry);
        }

        /// <summary>
        /// Hidden from property browsers; exposes the current engine read-only, which is null
        /// between the start of a background calculation and EndGeometryRefresh.
        /// </summary>
        [Browsable(false)]
        public IGraphicsEngine Engine => m_engine;

        #region Constructor

        /// <summary>
        /// default constructor
        /// </summary>
        public GraphicsComm() : base()
        {
            // The queue is created here because m_engine_ObjectTransformed enqueues into it as
            // soon as hooks are attached.
            Name = "GraphicsEngine";
            m_isHooked = false;
            m_insideLongOperation = false;
            m_transformsWaiting = new Queue<string>();
        }

        #endregion Constructor
        /// <summary>
        /// Registers every command name this system listens for, each under the "GraphicsComm" name
        /// and this instance's GUID.
        /// </summary>
        [LaunchableMethod("System")]
        public override void InitializeSystem(ICommContext context)
        {
            // The base initialization runs first so the context and GUID used by the registrations
            // below are already in place.
            base.InitializeSystem(context);
            IDataSystem dataSys = (context.CurrentApplication).GetDataSystem(context);
            dataSys.AddDataItem("Application.StartAllBusy", "GraphicsComm", GUID, context);
            dataSys.AddDataItem("Application.EndAllBusy", "GraphicsComm", GUID, context);
            dataSys.AddDataItem("EndLongOperation", "GraphicsComm", GUID, context);
            dataSys.AddDataItem("RequestSelectObject", "GraphicsComm", GUID, context);
            dataSys.AddDataItem("RequestAddSelectObject", "GraphicsComm", GUID, context);
            dataSys.AddDataItem("RequestToggleSelectObject", "GraphicsComm", GUID, context);
            dataSys.AddDataItem("RequestDeselectObject", "GraphicsComm", GUID, context);
            dataSys.AddDataItem("RequestDeselectGroup", "GraphicsComm", GUID, context);
            dataSys.AddDataItem("AddNewGraphicsObject", "GraphicsComm", GUID, context);
            dataSys.AddDataItem("NearlyHideGraphicsObjects", "GraphicsComm", GUID, context);
            dataSys.AddDataItem("HideGraphicsObjects", "GraphicsComm", GUID, context);
            dataSys.AddDataItem("ShowGraphicsObjects", "GraphicsComm", GUID, context);
            dataSys.AddDataItem("AddtoLibrary", "GraphicsComm", GUID, context);
            dataSys.AddDataItem("ActivateTapeMeasurement", "GraphicsComm", GUID, context);
            dataSys.AddDataItem("SelectGraphicsObjects", "GraphicsComm", GUID, context);
            dataSys.AddDataItem("DeselectGraphicsObjects", "GraphicsComm", GUID, context);
            dataSys.AddDataItem("Open", "GraphicsComm", GUID, context);
            dataSys.AddDataItem("Import", "GraphicsComm", GUID, context);
            dataSys.AddDataItem("NewProject", "GraphicsComm", GUID, context);
            dataSys.AddDataItem("EditorChange", "GraphicsComm", GUID, context);
            dataSys.AddDataItem("ObjectRemoved", "GraphicsComm", GUID, context);
            dataSys.AddDataItem("CreateFromLegacy", "GraphicsComm", GUID, context);
            dataSys.AddDataItem("AlignSelected", "GraphicsComm", GUID, context);
            dataSys.AddDataItem("CloseGapsOnSelected", "GraphicsComm", GUID, context);
            dataSys.AddDataItem("OperationType", "GraphicsComm", GUID, context);
            dataSys.AddDataItem("GroupSelectedObjects", "GraphicsComm", GUID, context);
            dataSys.AddDataItem("UngroupSelectedObjects", "GraphicsComm", GUID, context);
            dataSys.AddDataItem("ViewerReadyForEngine", "GraphicsComm", GUID, context);
            dataSys.AddDataItem("GraphicsDocumentReady", "GraphicsComm", GUID, context);
            dataSys.AddDataItem("RefreshGeometryDocument", "GraphicsComm", GUID, context);
            dataSys.AddDataItem("StartGeometryRequest", "GraphicsComm", GUID, context);
            dataSys.AddDataItem("EndGeometryRefresh", "GraphicsComm", GUID, context);
            dataSys.AddDataItem("Undo", "GraphicsComm", GUID, context);
            dataSys.AddDataItem("Redo", "GraphicsComm", GUID, context);

        }

        /// <summary>
        /// Attaches the two selection handlers without the engine lock, then takes the lock to
        /// attach the deletion, scene and transform handlers. The flag is set inside the locked
        /// block, so if the lock is not obtained m_isHooked stays false and a later call tries
        /// again.
        /// </summary>
        private void addHooks()
        {
            if (m_engine != null && !m_isHooked)
            {
                m_engine.ObjectSelected += m_engine_ObjectSelected;
                m_engine.ObjectDeselected += m_engine_ObjectDeselected;

                // Waits on the engine lock with the value 1000; on failure nothing in the locked
                // block runs and the method returns without reporting it.
                if (m_engine.AcquireLock(1000))
                {
                    m_engine.ObjectDeleted += m_engine_ObjectDeleted;
                    m_engine.NewScene += m_engine_NewScene;
                    m_engine.SceneChanged += m_engine_SceneChanged;
                    m_engine.ObjectTransformed += m_engine_ObjectTransformed;
                    m_engine.ReleaseLock();
                    m_isHooked = true;
                }
            }
        }

        /// <summary>
        /// Detaches all six handlers under the engine lock and clears m_isHooked. If the lock is
        /// not obtained, the handlers stay attached and the flag stays true, so later calls still
        /// see the system as hooked.
        /// </summary>
        private void removeHooks()
        {
            if (m_engine != null && m_isHooked)
            {
                if (m_engine.AcquireLock(1000))
                {
                    m_engine.ObjectSelected -= m_engine_ObjectSelected;
                    m_engine.ObjectDeselected -= m_engine_ObjectDeselected;
                    m_engine.ObjectDeleted -= m_engine_ObjectDeleted;
                    m_engine.NewScene -= m_engine_NewScene;
                    m_engine.SceneChanged -= m_engine_SceneChanged;
                    m_engine.ObjectTransformed -= m_engine_ObjectTransformed;
                    m_engine.ReleaseLock();
                    m_isHooked = false;
                }
            }
        }
        /// <summary>
        /// Raised around selection changes made by this class, so engine transform and scene events
        /// triggered by those changes are not treated as user edits.
        /// </summary>
        private bool m_ignoreObjectTransform = false;
        /// <summary>
        /// Re-entrancy guard: firing SceneChanged or InvalidateGraphicsView can lead the engine to
        /// report another scene change, which this flag ignores.
        /// </summary>
        private bool m_isInSceneChangeEvent = false;
        private void m_engine_SceneChanged()
        {
            // Skipped while selection work is in progress, while already inside this handler, and
            // while a transform batch is being processed, because FireObjectTransform sends its
            // own InvalidateGraphicsView at the end of the batch.
            if (!m_ignoreObjectTransform && !m_isInSceneChangeEvent && string.IsNullOrEmpty(m_handlingTransformIds))
            {
                m_isInSceneChangeEvent = true;
                this.FireSimpleEvent("SceneChanged", "");
                this.FireSimpleEvent("InvalidateGraphicsView", "");
                m_isInSceneChangeEvent = false;
            }
        }

        /// <summary>
        /// Forwarded without any of the guards SceneChanged uses; the following invalidation is
        /// still dropped by FireSimpleEvent when the system is unhooked.
        /// </summary>
        private void m_engine_NewScene()
        {
            this.FireSimpleEvent("NewScene", "");
            this.FireSimpleEvent("InvalidateGraphicsView", "");
        }

        private void m_engine_ObjectDeleted(string id)
        {
        }

        private void m_engine_ObjectDeselected(string id)
        {
        }

        private void m_engine_ObjectSelected(string id)
        {
        }

        /// <summary>
        /// Busy slot for transform batches: non-empty while a batch is being processed.
        /// m_engine_SceneChanged also reads it to stay quiet during that time.
        /// </summary>
        private string m_handlingTransformIds = "";
        private Queue<string> m_transformsWaiting;

        /// <summary>
        /// Serializes engine transform reports. The first call that finds the slot empty becomes
        /// the processor and drains the queue, and any call arriving meanwhile only enqueues its
        /// ids. Example: "a,b" arrives with the slot empty and is processed; during that, "c"
        /// arrives and is queued; the loop then processes "c", finds the queue empty, clears the
        /// slot and exits.
        /// </summary>
        private void m_engine_ObjectTransformed(string ids)
        {
            // Runs before the ignore check, so even an ignored report clears the engine selection.
            // FireObjectTransform re-selects from the document at the end of a processed batch.
            m_engine.DeselectAll();

            if (m_ignoreObjectTransform)
            {
                return;
            }
            bool doProcess = false;
            lock (m_transformLock)
            {
                if (string.IsNullOrEmpty(m_handlingTransformIds))
                {
                    m_handlingTransformIds = ids;
                    doProcess = true;
                }
                else
                {
                    m_transformsWaiting.Enqueue(ids);
                }
            }

            // A queued batch will be picked up by whichever call currently holds the slot.
            if (!doProcess)
            {
                return;
            }

            FireObjectTransform(ids);

            // The empty-queue check and the clearing of the slot happen under one lock, so an
            // arriving batch is either queued before the check or finds the slot empty afterwards
            // and processes itself; no batch is left stranded.
            while (true)
            {
                string nextId = string.Empty;
                lock (m_transformLock)
                {
                    if (m_transformsWaiting.Count > 0)
                    {
                        nextId = m_transformsWaiting.Dequeue();
                    }
                    else
                    {
                        m_handlingTransformIds = string.Empty;
                        break;
                    }
                }

                if (!string.IsNullOrEmpty(nextId))
                {
                    lock (m_transformLock)
                    {
                        // The slot tracks the batch in progress, so SceneChanged stays suppressed
                        // for each queued batch as well as the first.
                        m_handlingTransformIds = nextId;
                    }
                    FireObjectTransform(nextId);
                }
            }
        }

        /// <summary>
        /// Dispatches on CommandName. Most branches return, and names that match no branch fall
        /// through and do nothing. Several branches cast entries of args.Data directly, so the
        /// expected keys and value types must be present.
        /// </summary>
        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            if (args.CommandName == "Open" || args.CommandName == "Import")
            {
                Dictionary<string, object> openData = args.Data;

                // Open and Import need an engine and a Status entry; without either, the command
                // is ignored.
                if (m_engine == null || openData == null || !openData.ContainsKey("Status"))
                {
                    return;
                }

                // OpenStart clears the selection and unhooks while loading. OpenEnd
                // removes and re-adds the handlers, leaving them off during a long operation.
                // Idle hooks only if nothing has done so already, then clears the selection
                // and redraws.
                switch ((OpenStatus)openData["Status"])
                {
                    case OpenStatus.OpenStart:
                        m_engine.DeselectAll();
                        removeHooks();
                        break;

                    case OpenStatus.OpenEnd:
                        removeHooks();
                        if (!m_insideLongOperation)
                        {
                            addHooks();
                        }
                        break;

                    case OpenStatus.Idle:
                        // if already hooked, ignore
                        // if not hooked add hooks on complete
                        if (!m_isHooked)
                        {
                            if (!m_insideLongOperation)
                            {
                                addHooks();
                                m_engine.DeselectAll();
                                this.FireSimpleEvent("InvalidateGraphicsView", "");
                            }
                        }
                        break;
                }
                return;
            }
            // Rebuilds a legacy document synchronously. The document is detached from its parent
            // first, and the EndGeometryRefresh fired at the end is the command whose branch
            // clears m_insideLongOperation, re-adds the parent to the application and re-hooks.
            if (args.CommandName == "CreateFromLegacy")
            {
                IGeometryDocument legacyGeomDoc = (IGeometryDocument)GuidComm.GetComm((string)args.Data["GraphicsDocument"], args.Context);
                // Requesting the document that is already current does nothing, which also
                // prevents detaching a document that is in use.
                if (legacyGeomDoc != m_currentDoc)
                {
                    m_insideLongOperation = true;
                    removeHooks();
                    m_currentDoc = legacyGeomDoc;
                    m_lastParent = legacyGeomDoc.Parent;
                    if (m_lastParent != null)
                    {
                        m_lastParent.Remove(m_currentDoc);
                    }

                    // keepLegacy is true unless the variable is exactly "0"; an unset variable
                    // returns null, which is not "0", so legacy data is kept by default.
                    bool keepLegacy = Environment.GetEnvironmentVariable("COOLSIM_KEEP_LEGACY") != "0";
                    legacyGeomDoc.CreateFromLegacy(keepLegacy, args.Context);
                    FireSimpleEvent("EndGeometryRefresh", legacyGeomDoc.GUID);
                }
                return;
            }
            // Asynchronous variant. Hooks are removed and the engine is dropped before the task
            // starts, so no engine event can reach this class while the document is rebuilt on
            // another thread.
            if (args.CommandName == "CreateFromLegacyThreaded")
            {
                m_insideLongOperation = true;
                removeHooks();

                IGeometryDocument currentGeomDoc = (IGeometryDocument)GuidComm.GetComm((string)args.Data["GraphicsDocument"], args.Context);

                if (currentGeomDoc.Parent != null)
                {
                    currentGeomDoc.Parent.RemoveFromParent();
                }
                m_engine = null;

                m_waitingForGuid = currentGeomDoc.GUID;

                // Registers the per-document completion item so the task's TaskCompleted command
                // reaches this system; the TaskCompleted branch then matches it by TaskId.
                args.Context.CurrentApplication.GetDataSystem(args.Context).AddDataItem(m_waitingForGuid + ".TaskCompleted", "GraphicsComm", GUID, args.Context);

                CalculateLegacyComm calculateIt = new CalculateLegacyComm();
                calculateIt.Name = "CalculateLegacy";

                // The task's GUID and name are recorded before AddAndRun so a fast completion can
                // already be matched.
                m_waitingForId = calculateIt.GUID;
                m_waitingForIdName = calculateIt.Name;

                args.Context.CurrentApplication.ThreadHandler.AddAndRun(calculateIt, currentGeomDoc, args.Context);

                FireSimpleEvent("StartGeometryRefresh", currentGeomDoc.GUID);

                return;
            }
            // Re-emits the request as StartGeometryRequest, moving the document id from the
            // "GraphicsDocument" key into the "Id" key that FireSimpleEvent fills and the
            // StartGeometryRequest branch reads.
            if (args.CommandName == "RefreshGeometryDocument")
            {
                FireSimpleEvent("StartGeometryRequest", (string)args.Data["GraphicsDocument"]);

                return;
            }
            // A viewer is given the engine only when no long operation is running, hooks are
            // attached and an engine exists; otherwise it receives nothing here and is expected to
            // get one later.
            if (args.CommandName == "ViewerReadyForEngine")
            {
                if (!m_insideLongOperation)
                {
                    if (m_isHooked)
                    {
                        if (m_engine != null)
                        {
                            IGraphicsViewport viewerComm = (IGraphicsViewport)GuidComm.GetComm((string)args.Data["Id"], args.Context);
                            if (viewerComm.Engine != m_engine)
                            {
                                viewerComm.Engine = m_engine;
                            }
                        }
                    }
                }
                return;
            }
            // Switches to the engine of a document whose graphics are ready. The long-operation
            // flag is saved and restored, so hooks are re-added only when no load or calculation
            // is running.
            if (args.CommandName == "GraphicsDocumentReady")
            {
                bool insideLongOperation = m_insideLongOperation;
                m_insideLongOperation = true;

                removeHooks();

                IGeometryDocument currentGeomDoc = (IGeometryDocument)GuidComm.GetComm((string)args.Data["Id"], args.Context);
                m_engine = currentGeomDoc.GraphicsEngine;
                m_currentDoc = currentGeomDoc;

                m_insideLongOperation = insideLongOperation;
                if (!m_insideLongOperation)
                {
                    addHooks();
                }
                this.FireSimpleEvent("InvalidateGraphicsView", "");
                return;
            }
            // Starts a background geometry calculation: unhooks, detaches the document's parent
            // from its own parent, drops the engine, creates an engine for the document if it has
            // none, registers the completion item, then runs the task.
            if (args.CommandName == "StartGeometryRequest")
            {
                m_insideLongOperation = true;
                removeHooks();

                IGeometryDocument currentGeomDoc = (IGeometryDocument)GuidComm.GetComm((string)args.Data["Id"], args.Context);

                if (currentGeomDoc.Parent != null)
                {
                    currentGeomDoc.Parent.RemoveFromParent();
                }
                m_engine = null;

                m_waitingForGuid = currentGeomDoc.GUID;

                // The document gets an engine before the task runs; the EndGeometryRefresh branch
                // later adopts this engine as m_engine.
                if (currentGeomDoc.GraphicsEngine == null)
                {
                    currentGeomDoc.InitializeEngine(args.Context);
                }

                args.Context.CurrentApplication.GetDataSystem(args.Context).AddDataItem(currentGeomDoc.GUID + ".TaskCompleted", "GraphicsComm", GUID, args.Context);

                CalculateGeometryComm calculateIt = new CalculateGeometryComm();
                calculateIt.Name = "CalculateGeometry";

                m_waitingForId = calculateIt.GUID;
                m_waitingForIdName = calculateIt.Name;

                args.Context.CurrentApplication.ThreadHandler.AddAndRun(calculateIt, currentGeomDoc, args.Context);

                FireSimpleEvent("StartGeometryRefresh", currentGeomDoc.GUID);

                return;
            }
            else if (args.CommandName == "TaskCompleted" && !string.IsNullOrEmpty(m_waitingForGuid))
            {
                IGeometryDocument geomDoc = (IGeometryDocument)GuidComm.GetComm(m_waitingForGuid, args.Context);
                if (args.Data.ContainsKey("TaskId") && ((string)args.Data["TaskId"]) == m_waitingForId)
                {
                    if (m_waitingForIdName == "CalculateGeometry")
                    {
                        m_waitingForGuid = "";
                        m_waitingForId = "";
                        FireSimpleEvent("EndGeometryRefresh", geomDoc.GUID);
                        return;
                    }
                    else if (m_waitingForIdName == "CalculateLegacy")
                    {
                        // The legacy path does not create an engine before its task runs, so one
                        // is created here before EndGeometryRefresh hands it to this class.
                        geomDoc.InitializeEngine(CurrentContext);

                        m_waitingForGuid = "";
                        m_waitingForId = "";
                        FireSimpleEvent("EndGeometryRefresh", geomDoc.GUID);
                        return;
                    }
                }
            }
            else if (args.CommandName == "EndLongOperation")
            {
                if (args.Data.ContainsKey("ErrorString"))
                {
                    Console.WriteLine(args.Data["RawException"].ToString());
                    return;
                }
                if (args.Context.CurrentRootDocument is IGeometryDocument)
                {
                    ((IGeometryDocument)args.Context.CurrentRootDocument).RefreshPending(args.Context);
                    return;
                }
            }
            else if (args.CommandName == "EndAllBusy")
            {
                this.FireSimpleEvent("EndSuspendAllGraphicsViews", "");
                return;
            }
            else if (args.CommandName == "StartAllBusy")
            {
                this.FireSimpleEvent("StartSuspendAllGraphicsViews", "");
                return;
            }
            else if (args.CommandName == "NewProject")
            {
                this.FireSimpleEvent("StartSuspendAllGraphicsViews", "");
                removeHooks();
                m_engine = null;
                
                IGeometryDocument newGeomDoc = (IGeometryDocument)args.Context.CurrentRootDocument;
                newGeomDoc.RefreshGeometry(args.Context);
                args.Context.CurrentApplication.Session.CurrentContext.CurrentPackage.IsModified = false;
                m_currentDoc = newGeomDoc;
                args.Context.CurrentApplication.Session.CurrentContext.CurrentRootDocument = newGeomDoc;
                m_engine = newGeomDoc.GraphicsEngine;
                // Unlike the open and refresh paths, this re-hooks without checking
                // m_insideLongOperation.
                addHooks();
                

                this.FireSimpleEvent("EndSuspendAllGraphicsViews", "");
                this.FireSimpleEvent("InvalidateGraphicsView", "");
                return;
            }
            else if (args.CommandName == "StartGeometryRefresh")
            {
                return;
            }
            else if (args.CommandName == "EndGeometryRefresh")
            {
                m_insideLongOperation = false;
                IGeometryDocument geomDoc = (IGeometryDocument)GuidComm.GetComm((string)args.Data["Id"], args.Context);
                this.CurrentContext.CurrentMainApplication.Add(geomDoc.Parent);
                m_engine = geomDoc.GraphicsEngine;
                addHooks();
                m_engine.DeselectAll();

                if (args.Context.CurrentApplication.Contains("Graphics"))
                {
                    (args.Context.CurrentApplication["Graphics"] as IGuiSpecSystem).ApplyDefaults(args.Context);
                    (args.Context.CurrentApplication["Graphics"] as IGuiSpecSystem).Refresh(args.Context);
                    (args.Context.CurrentApplication["Graphics"] as IGuiSpecSystem).ApplyState(args.Context);
                }

                this.FireSimpleEvent("EndGeometryRequest", geomDoc.GUID);
                this.FireSimpleEvent("InvalidateGraphicsView", "");
                return;
            }
            else if (args.CommandName == "PropertyChange")
            {
                IGeometryComm geomComm = sender.GetCommParent<IGeometryComm>();
                return;
            }
            else if (args.CommandName == "AlignSelected")
            {
                string selectionGroup = ((!args.Data.ContainsKey("SelectionGroup")) ? SelectionName : (string)args.Data["SelectionGroup"]);
                FireSimpleEvent("StartSuspendAllGraphicsViews", "");
                m_engine.DeselectAll();
                ISelectionComm selection = ((IGeometryDocument)(args.Context.CurrentApplication.Session.CurrentContext.CurrentRootDocument)).GetSelection(selectionGroup, true, args.Context);
                if (selection != null)
                {
                    foreach (ISelectionComm s in selection.GetCommChildren<ISelectionComm>(false))
                    {
                        m_engine.Select(s.DataPath);
                    }
                }
                m_engine.GroupSelected();
                m_engine.AlignSelected(Welvoro.Graphics.Base.AlignFaces.Left);
                FireSimpleEvent("EndSuspendAllGraphicsViews", "");
                return;
            }
            else if (args.CommandName == "CloseGapsOnSelected" || args.CommandName == "GroupSelected" || args.CommandName == "UnGroupSelected")
            {
                return;
            }
            else if (args.CommandName == "RequestDisplaySelectionGroup")
            {
                IGeometryDocument doc = (IGeometryDocument)(args.Context.CurrentApplication.Session.CurrentContext.CurrentRootDocument);
                string selectionGroup = ((!args.Data.ContainsKey("SelectionGroup")) ? SelectionName : (string)args.Data["SelectionGroup"]);
                FireSimpleEvent("StartSuspendAllGraphicsViews", "");
                m_ignoreObjectTransform = true;
                m_engine.DeselectAll();
                ISelectionComm selection = doc.GetSelection(selectionGroup, true, args.Context);
                if (selection != null)
                {
                    foreach (ISelectionComm s in selection.GetCommChildren<ISelectionComm>(false))
                    {
                        m_engine.Select(s.DataPath);
                    }
                }
                m_ignoreObjectTransform = false;
                FireSimpleEvent("EndSuspendAllGraphicsViews", "");
                return;
            }
            else if (args.CommandName == "RequestDeselectGroup")
            {
                IGeometryDocument doc = (IGeometryDocument)(args.Context.CurrentApplication.Session.CurrentContext.CurrentRootDocument);
                string selectionGroup = ((!args.Data.ContainsKey("SelectionGroup")) ? "Graphics" : (string)args.Data["SelectionGroup"]);
                FireSimpleEvent("StartSuspendAllGraphicsViews", "");
                m_ignoreObjectTransform = true;
                m_engine.DeselectAll();
                doc.GetSelection(selectionGroup, true, args.Context).ClearAll();
                m_ignoreObjectTransform = false;
                FireSimpleEvent("EndSuspendAllGraphicsViews", "");
                return;
            }
            else if (args.CommandName == "RequestSelectObject" || args.CommandName == "RequestAddSelectObject" || args.CommandName == "RequestDeselectObject" || args.CommandName == "RequestToggleSelectObject" || args.CommandName == "RequestSelectMultipleObject" || args.CommandName == "RequestDeselectMultipleObject")
            {
                FireSimpleEvent("SelectionRequestStarted", "");
                if (!m_insideLongOperation)
                {
                    // The target document is chosen in order: the system's own current root
                    // document, then the command's current document, then the command's root
                    // document, taking the first that is a geometry document.
                    IRootDocumentComm doc = CurrentContext.CurrentRootDocument;
                    if (!(doc is IGeometryDocument) && (args.Context.CurrentDocument is IGeometryDocument))
                    {
                        doc = (IRootDocumentComm)args.Context.CurrentDocument;
                    }
                    if (!(doc is IGeometryDocument) && (args.Context.CurrentRootDocument is IGeometryDocument))
                    {
                        doc = args.Context.CurrentRootDocument;
                    }
                    if (doc is IGeometryDocument && args.Data.ContainsKey("SelectedId"))
                    {
                        IGeometryDocument geomDoc = (IGeometryDocument)doc;
                        string selectedId = (string)args.Data["SelectedId"];
                        IGeometryComm geom = args.Context.CurrentApplication.FindObject<IGeometryComm>(selectedId, args.Context);
                        // A found object that cannot be selected individually is left alone. An id
                        // that resolves to nothing clears every selection, using the geometric
                        // root with removeAllSelections set.
                        if (geom != null)
                        {
                            if (geom.CanBeSelectedIndividually)
                            {
                                // Select replaces the current selection, Add keeps it, Toggle
                                // flips each affected object, and Deselect removes the object or
                                // its whole group.
                                if (args.CommandName == "RequestSelectObject")
                                {
                                    doSelection(geomDoc, geom, true, false, args.Context);
                                }
                                else if (args.CommandName == "RequestAddSelectObject")
                                {
                                    doSelection(geomDoc, geom, false, false, args.Context);
                                }
                                else if (args.CommandName == "RequestToggleSelectObject")
                                {
                                    doSelection(geomDoc, geom, false, true, args.Context);
                                }
                                else if (args.CommandName == "RequestDeselectObject")
                                {
                                    doDeselection(geomDoc, geom, false, args.Context);
                                }
                            }
                        }
                        if (geom == null)
                        {
                            doDeselection(geomDoc, geomDoc.GetGeometricRoot(args.Context), true, args.Context);
                        }
                    }
                    else if (doc is IGeometryDocument && args.Data.ContainsKey("SelectedIds"))
                    {
                        if (args.CommandName == "RequestSelectMultipleObject")
                        {
                            List<string> selectedIds = (List<string>)args.Data["SelectedIds"];
                            doMultipleObjectSelection(selectedIds, true, args.Context);
                        }
                        else if (args.CommandName == "RequestDeselectMultipleObject")
                        {
                            List<string> selectedIds = (List<string>)args.Data["SelectedIds"];
                            doMultipleObjectSelection(selectedIds, false, args.Context);
                        }
                    }
                }
                FireSimpleEvent("SelectionRequestCompleted", "");
                return;
            }
            else if (args.CommandName == "RequestClearAllSelection")
            {
                IGeometryDocument doc = (IGeometryDocument)(args.Context.CurrentApplication.Session.CurrentContext.CurrentRootDocument);
                string selectionGroup = ((!args.Data.ContainsKey("SelectionGroup")) ? "Graphics" : (string)args.Data["SelectionGroup"]);
                FireSimpleEvent("StartSuspendAllGraphicsViews", "");
                m_engine.DeselectAll();
                doc.GetSelection(selectionGroup, true, args.Context)?.ClearAll();
                FireSimpleEvent("EndSuspendAllGraphicsViews", "");
                return;
            }
            else if (args.CommandName == "AddNewGraphicsObject")
            {
                if (m_insideLongOperation)
                {
                    return;
                }
                removeHooks();
                m_engine.DeselectAll();
                IGeometryComm geoComm = null;
                string newFrom = (string)args.Data["NewFrom"];
                double posX = (double)args.Data["PositionX"];
                double posY = (double)args.Data["PositionY"];
                double posZ = (double)args.Data["PositionZ"];
                string newGeometryGuid = String.Empty;
                IGeometryComm geoCommfromGuid = null;

                // A library object is copied when NewGeometryGuid resolves to geometry; otherwise
                // ReferenceTypeId creates one from a type. With neither, geoComm stays null and
                // only postAddObject, the re-hook and the redraw run.
                if (args.Data.ContainsKey("NewGeometryGuid"))
                {
                    newGeometryGuid = (string)args.Data["NewGeometryGuid"];
                    geoCommfromGuid = SearchManager.Instance.GetGuidById<IGeometryComm>(newGeometryGuid, args.Context);
                }
                IGeometryDocument doc = (IGeometryDocument)args.Context.CurrentApplication.Session.CurrentContext.CurrentRootDocument;
                if (!String.IsNullOrEmpty(newGeometryGuid) && geoCommfromGuid != null)
                {
                    if (geoCommfromGuid != null)
                    {
                        // The copy is marked non-archival so it is treated as a model object
                        // rather than a library item.
                        geoComm = (IGeometryComm)geoCommfromGuid.DuplicateAsInherited(geoCommfromGuid.Type, null, null, true, null, args.Context);
                        geoComm.IsArchivalItem = false;
                        // The copy's children (a row's racks) still name the library part as their
                        // parent, and the view drew none of them; they are joined to the copy.
                        geoComm.RefreshGeometriesFromContainers(new List<IGeometryContainer>(), geoComm, args.Context);
                        var bndComm = geoCommfromGuid.Transform;
                        var transComm = geoComm.Transform;
                        // The copy's own translation is set to the drop point before it is added
                        // to the document.
                        transComm.Translation.X.Value = posX;
                        transComm.Translation.Y.Value = posY;
                        transComm.Translation.Z.Value = posZ;
                        TripletComm diffComm = new TripletComm();
                        // For a group copy, the offset to move its members is the drop point minus
                        // the center of the members' combined bounds. Example: drop X 10 and
                        // member center X 4 give an X offset of 6, which ArrangGroupItemfromGroup
                        // adds to each member's X.
                        if (geoCommfromGuid is IGeometryGroup)
                        {
                            var center = UpdateGeometryProperties(geoComm as IGeometryGroup, args.Context);
                            diffComm.X.Value = transComm.Translation.X.Value - center.First.X;
                            diffComm.Y.Value = center.First.Y;
                            diffComm.Z.Value = transComm.Translation.Z.Value - center.First.Z;
                        }
                        // The object is added before its members are shifted, so the members are
                        // found through the document when they are moved.
                        doc.AddGeometryObject(geoComm, true, true, false, args.Context);
                        if (geoCommfromGuid is IGeometryGroup)
                        {
                            ArrangGroupItemfromGroup(geoComm, doc, args.Context, diffComm);
                            geoComm.Repair(null, args.Context);
                        }
                        geoComm.ResetName();
                    }
                }
                else if (args.Data.ContainsKey("ReferenceTypeId"))
                {
                    string typeId = (string)args.Data["ReferenceTypeId"];
                    geoComm = doc.AddGeometryObjectFromType(typeId, new CBTriplet<double, double, double>(posX, posY, posZ), true, true, args.Context);
                }
                postAddObject(doc, geoComm, args.Context);
                if (geoComm != null)
                {
                    geoComm.RefreshObject(args.Context);
                    // Gives each quantity-bearing value the application's preferred unit. The
                    // preferred unit is looked up once per quantity and cached, so ten length
                    // values cost one lookup.
                    Dictionary<string, string> preferredUnitsByQuantity = new Dictionary<string, string>();
                    foreach (DoubleComm doubleComm in geoComm.GetCommChildren<DoubleComm>(true))
                    {
                        if (!String.IsNullOrEmpty(doubleComm.Quantity))
                        {
                            string destUnits = doubleComm.PreferredUnits;
                            if (!preferredUnitsByQuantity.ContainsKey(doubleComm.Quantity))
                            {
                                preferredUnitsByQuantity[doubleComm.Quantity] = args.Context.CurrentMainApplication.GetPreferredUnitsForQuantity(doubleComm.Quantity, args.Context);
                            }
                            if (destUnits != preferredUnitsByQuantity[doubleComm.Quantity])
                            {
                                doubleComm.PreferredUnits = preferredUnitsByQuantity[doubleComm.Quantity];
                            }
                        }
                    }
                    // The new object replaces the current selection. An editor is opened only when
                    // the "Open Editor On Drag" preference is true, and OpenEditor does nothing in
                    // this class.
                    doSelection(doc, geoComm, true, false, args.Context);
                    if (((IPreferencesComm)args.Context.CurrentApplication["Preferences"]).GetPreferenceAsBool("General", "Open Editor On Drag", args.Context))
                    {
                        OpenEditor(doc, geoComm, args.Context);
                    }
                }
                addHooks();

                this.FireSimpleEvent("InvalidateGraphicsView", "");
                if (geoComm != null)
                {
                    this.FireSimpleEvent("ObjectRecentlyAdded", geoComm.GUID);
                }
            }

            else if (args.CommandName == "GeometryAdded")
            {
            }
            else if (args.CommandName == "SelectGraphicsObjects")
            {
                string forObjType = (string)args.Data["ForObjectType"];

                IGeometryDocument doc = (IGeometryDocument)(args.Context.CurrentApplication.Session.CurrentContext.CurrentRootDocument);
                IGeometryComm geomRoot = doc.GetGeometricRoot(args.Context);

                List<IGeometryComm> geomToSelect = new List<IGeometryComm>();
                foreach (IGeometryComm child in geomRoot.GetAllGeometryChildren(args.Context))
                {
                    if (
                            CommFactory.IsOfType(child.GetType(), forObjType)
                        )
                    {
                        geomToSelect.Add(child);
                    }
                }

                ISelectionComm selection = doc.GetSelection("Graphics", true, args.Context);

                // The method returns before suspending the views, so no unmatched
                // EndSuspendAllGraphicsViews is sent.
                if (selection == null)
                {
                    return;
                }
                selection.ClearAll();
                FireSimpleEvent("StartSuspendAllGraphicsViews", "");
                m_ignoreObjectTransform = true;
                foreach (IGeometryComm geom in geomToSelect)
                {
                    AddSelectionToDoc(doc, geom, false, false, args.Context);
                }
                m_ignoreObjectTransform = false;
                FireSimpleEvent("EndSuspendAllGraphicsViews", "");
                this.FireSimpleEvent("InvalidateGraphicsView", "");
                return;
            }
            else if (args.CommandName == "DeselectGraphicsObjects")
            {
                string forObjType = (string)args.Data["ForObjectType"];

                IGeometryDocument doc = (IGeometryDocument)(args.Context.CurrentApplication.Session.CurrentContext.CurrentRootDocument);
                IGeometryComm geomRoot = doc.GetGeometricRoot(args.Context);

                List<IGeometryComm> geomToSelect = new List<IGeometryComm>();
                FireSimpleEvent("StartSuspendAllGraphicsViews", "");
                foreach (IGeometryComm child in geomRoot.GetAllGeometryChildren(args.Context))
                {
                    if (
                            CommFactory.IsOfType(child.GetType(), forObjType)
                        )
                    {
                        geomToSelect.Add(child);
                    }
                }

                foreach (IGeometryComm geom in geomToSelect)
                {
                    doc.RemoveSelection(geom, SelectionName, args.Context);
                }
                FireSimpleEvent("EndSuspendAllGraphicsViews", "");
                this.FireSimpleEvent("InvalidateGraphicsView", "");
                return;
            }
            else if (args.CommandName == "DeleteGraphicsObjects")
            {
                return;
            }
            else if (args.CommandName == "GeometryTransformed")
            {
                string id = (string)args.Data["Id"];
                IGuidComm guidComm = SearchManager.Instance.GetGuidById(id, args.Context);

                if (!(guidComm is IGeometryComm))
                {
                    return;
                }

                double newTranslateX = (double)args.Data["Transform X"];
                double newTranslateY = (double)args.Data["Transform Y"];
                double newTranslateZ = (double)args.Data["Transform Z"];

                IGeometryComm geomComm = (IGeometryComm)guidComm;
                double oldTranslateX = geomComm.Transform.Translation.X.Value;
                double oldTranslateY = geomComm.Transform.Translation.Y.Value;
                double oldTranslateZ = geomComm.Transform.Translation.Z.Value;
                geomComm.OldTranslation.X.Value = oldTranslateX;
                geomComm.OldTranslation.Y.Value = oldTranslateY;
                geomComm.OldTranslation.Z.Value = oldTranslateZ;

                // The undo operation is optional. Passing the same operation from
                // FireObjectTransform makes all members of a group move, or all moves of one drag,
                // a single Undo step.
                UndoReduOperation undoOperation = (args.Data.ContainsKey("UndoOperation")) ? args.Data["UndoOperation"] as UndoReduOperation : null;

                // Take snapshot before transform
                if (!geomComm.IsParentableGeom)
                {
                    args.Context.CurrentApplication.GetRecycleLibrary().TakeSnapShot(geomComm.RootDocument, geomComm, null, new Dictionary<string, object>(), args.Context, undoOperation);
                }
                else
                {
                    IGeometryComm geomparent  = geomComm.GetGeometryParent(args.Context);
                    if (geomparent.Type == "Room")
                    {
                        args.Context.CurrentApplication.GetRecycleLibrary().TakeSnapShot(geomComm.RootDocument, geomComm, null, new Dictionary<string, object>(), args.Context, undoOperation);
                    }
                    if (geomparent.doSnap)
                    {
                        args.Context.CurrentApplication.GetRecycleLibrary().TakeSnapShot(geomparent.RootDocument, geomparent, null, new Dictionary<string, object>(), args.Context, undoOperation);
                        geomparent.doSnap = false;
                    }
                }


                // Only X and Z come from the command; Y keeps the object's current value, so moves
                // stay in the horizontal plane. The values are then read back because the setter
                // may adjust them.
                geomComm.SetTranslation(newTranslateX, oldTranslateY, newTranslateZ);
                newTranslateX = geomComm.Transform.Translation.X.Value;
                newTranslateY = geomComm.Transform.Translation.Y.Value;
                newTranslateZ = geomComm.Transform.Translation.Z.Value;

                Dictionary<string, object> tableParamsComm = new Dictionary<string, object>();
                tableParamsComm["OriginalX"] = oldTranslateX;
                tableParamsComm["OriginalY"] = oldTranslateY;
                tableParamsComm["OriginalZ"] = oldTranslateZ;
                tableParamsComm["NewX"] = newTranslateX;
                tableParamsComm["NewY"] = newTranslateY;
                tableParamsComm["NewZ"] = newTranslateZ;
                tableParamsComm["SkipEngineUpdates"] = true;

                // Repair receives the original and new positions with engine updates suppressed.
                // If it moves the object again, for example X 5 becoming 4.8, the engine is
                // updated and the document is marked changed; an unchanged result needs no engine
                // update because the engine already shows the moved position.
                geomComm.Repair(tableParamsComm, args.Context);

                if (geomComm.Transform.Translation.X.Value != newTranslateX || geomComm.Transform.Translation.Z.Value != newTranslateZ)
                {
                    geomComm.UpdateEngine(args.Context, true);
                    ((IGeometryDocument)(args.Context.CurrentApplication.Session.CurrentContext.CurrentRootDocument)).DocumentHasChanged(args.Context);
                }

                this.FireSimpleEvent("InvalidateGraphicsView", "");
                return;
            }
            else if (args.CommandName == "EditorChange")
            {
                string id = (string)args.Data["Id"];
                IGuidComm guidComm = SearchManager.Instance.GetGuidById(id, args.Context);

                if (guidComm is IGeometryComm)
                {
                    IGeometryComm geomComm = (IGeometryComm)guidComm;

                    if ((string)args.Data["EditorChangeType"] == "ApplyData" && !m_insideLongOperation && m_engine != null)
                    {
                        m_ignoreObjectTransform = true;
                        m_ignoreObjectTransform = false;
                        var context = this.CurrentContext.CurrentApplication.Session.CurrentContext;
                        IGeometryDocument doc = (IGeometryDocument)(context.CurrentRootDocument);
                        doSelection(doc, geomComm, true, false, context);
                    }
                    this.FireSimpleEvent("InvalidateGraphicsView", "");
                }
            }
            else if (args.CommandName == "ObjectRemoved")
            {
                if (((string)args.Data["RemovedObjectType"] != "MessageComm") && (!string.IsNullOrEmpty((string)args.Data["RemovedObjectGuid"])))
                {

                    IGuidComm guidComm = SearchManager.Instance.GetGuidById((string)args.Data["RemovedObjectGuid"], args.Context);

                    if (guidComm is IGeometryComm)
                    {
                        IGeometryComm geomToClose = (IGeometryComm)guidComm;

                        geomToClose.CloseOut(args.Context);

                        ICommBase container = findDirectEditEditor(guidComm.GUID, args.Context);
                        if (container != null)
                        {
                            container.CloseOut(args.Context);
                        }
                    }
                    this.FireSimpleEvent("InvalidateGraphicsView", "");
                    return;
                }
            }
            else if (args.CommandName == "Undo" || args.CommandName == "UndoCommand")
            {
                if (args.Data.ContainsKey("HasPerformedUndo") && string.Equals(Convert.ToString(args.Data["HasPerformedUndo"]), "True", StringComparison.OrdinalIgnoreCase) == true)
                {
                    this.FireSimpleEvent("InvalidateGraphicsView", "");
                    return;
                }
                else
                {
                    return;
                }
            }
            else if (args.CommandName == "Redo" || args.CommandName == "RedoCommand")
            {
                if (args.Data.ContainsKey("HasPerformedRedo") && string.Equals(Convert.ToString(args.Data["HasPerformedRedo"]), "True", StringComparison.OrdinalIgnoreCase) == true)
                {
                    this.FireSimpleEvent("InvalidateGraphicsView", "");
                    return;
                }
                else
                {
                    return;
                }
            }
        }

        /// <summary>
        /// Turns one batch of engine-moved ids into model updates. It raises
        /// GeometryTransformedBegin, suspends views, sends one GeometryTransformed per moved group
        /// and per single object, raises GeometryTransformedEnd, resumes and redraws, then
        /// re-selects the document selection in the engine. One dictionary, makeTheArgs, is reused
        /// for every event it raises.
        /// </summary>
        public virtual void FireObjectTransform(string ids)
        {
            Dictionary<string, object> makeTheArgs = new Dictionary<string, object>();
            makeTheArgs["Ids"] = ids;
            CommandEventArgs preTransformArgs = new CommandEventArgs("GeometryTransformedBegin", this, this.CurrentContext, makeTheArgs, "", CommandMode.Targeted);
            this.RaiseEvent(this, preTransformArgs);
            this.FireSimpleEvent("StartSuspendAllGraphicsViews", "");
            ICommContext context = this.CurrentContext.CurrentApplication.Session.CurrentContext;
            IGeometryDocument doc = (IGeometryDocument)(context.CurrentRootDocument);
            List<string> idsToSearch = StringUtilities.SplitByComma(ids);
            HashSet<IGeometryGroup> groups = new HashSet<IGeometryGroup>();
            HashSet<string> singeObject = new HashSet<string>();
            IRootDocumentComm currentDoc = context.CurrentApplication.Session.CurrentContext.CurrentRootDocument;
            // Takes the first GeometryGroupContainer child of the root document; the root document
            // must have one, or the indexer fails.
            IGeometryContainer container = (IGeometryContainer)currentDoc.GetCommChildrenByType("GeometryGroupContainer", false)[0];
            if (container.Count > 0)
            {
                // Each id is matched to the first group that contains it, and the HashSet keeps a
                // group from being processed twice. Example: ids "a,b,c" with a and b in group G1
                // give groups {G1} and single objects {c}.
                foreach (var id in idsToSearch)
                {
                    IGeometryGroup existGroup = null;
                    foreach (IGeometryGroup group in container)
                    {
                        if (group.ContainsItem(id))
                        {
                            existGroup = group;
                            break;
                        }
                    }
                    if (existGroup != null)
                    {
                        groups.Add(existGroup);
                    }
                    else
                    {
                        singeObject.Add(id);
                    }

                }
            }
            else // on initial project open there are no geometry groups, so any transformation has to be based on single selection id
            {
                foreach (var id in idsToSearch)
                {
                    singeObject.Add(id);
                }
            }
            foreach (IGeometryGroup group in groups)
            {
                Vec3<double> trans = new Vec3<double>();
                double rot = 0;
                var groupChilds = group.GetAllItems();
                Vec3<double> ofssetTransform = new Vec3<double>();
                int count = 0;
                // All member snapshots of a group share one undo operation: the running drag's
                // operation when set, otherwise a new one per group.
                var undoGroup = DragOperation ?? new UndoReduOperation();
                updateGroupStructure(group, CurrentContext, false);
                CBTuple<DoubleTriple> boundsGroup = default;
                foreach (IGeometryGroup child in groupChilds)
                {
                    IGeometryComm geomChild = (IGeometryComm)SearchManager.Instance.GetGuidById(child.DataPath.Value, CurrentContext);
                    if (geomChild != null)
                    {
                        // The engine's position for each member is copied into the model (X and Z
                        // only), and the member's bounds are folded into the group bounds. The
                        // first member starts the union, which is why count is checked.
                        if (m_engine.GetObjectTransform(child.DataPath.Value, out trans, out Vec3<double> scale, out Vec3<double> layerOffset, out rot))
                        {
                            this.CurrentContext.CurrentApplication.GetRecycleLibrary().TakeSnapShot(geomChild.RootDocument, geomChild, null, new Dictionary<string, object>(), CurrentContext, undoGroup);
                            geomChild.SetTranslation(trans.X, geomChild.Transform.Translation.Y.Value, trans.Z);

                            if (count == 0)
                            {
                                boundsGroup = geomChild.GetBounds(CurrentContext);
                            }
                            else
                            {
                                boundsGroup = NumericUtilities.GetUnionBoundingBox(boundsGroup, geomChild.GetBounds(CurrentContext));
                            }
                            count++;
                        }
                        else
                        {
                            MessageLibrary messageLibrary = (MessageLibrary)this.CurrentContext.CurrentApplication["Messages"];
                            messageLibrary.AddError("No Transform Data", String.Format("Cannot get transform information from engine {0}, with {1}", this, child.DataPath.Value), this.CurrentContext.CurrentApplication.Session.CurrentContext);
                        }
                    }
                }
                updateGroupStructure(group, CurrentContext);
                // The group is reported as moved to the center of its members' combined bounds,
                // with the shared undo operation attached; the operation is removed again so the
                // single-object events below do not inherit it.
                var groupCenter = NumericUtilities.GetCenterAndSizeFromBoundingBox(boundsGroup);
                makeTheArgs["Transform X"] = groupCenter.First.X;
                makeTheArgs["Transform Y"] = groupCenter.First.Y;
                makeTheArgs["Transform Z"] = groupCenter.First.Z;
                makeTheArgs["Id"] = ((IGeometryComm)group).GUID;
                makeTheArgs["UndoOperation"] = undoGroup;
                CommandEventArgs arg = new CommandEventArgs("GeometryTransformed", this, this.CurrentContext, makeTheArgs, "", CommandMode.Targeted);
                this.RaiseEvent(this, arg);
                makeTheArgs.Remove("UndoOperation");

                // The group's resulting translation is written back into the shared arguments, so
                // GeometryTransformedEnd carries it when no single object follows.
                if (group is IGeometryComm)
                {
                    IGeometryComm groupRecComm = (IGeometryComm)group;
                    trans.X = groupRecComm.Transform.Translation.X.Value;
                    makeTheArgs["Transform X"] = trans.X;
                    trans.Y = groupRecComm.Transform.Translation.Y.Value;
                    makeTheArgs["Transform Y"] = trans.Y;
                    trans.Z = groupRecComm.Transform.Translation.Z.Value;
                    makeTheArgs["Transform Z"] = trans.Z;
                }
            }
            // Single objects use the drag's operation, which is null when no drag is in progress.
            makeTheArgs["UndoOperation"] = DragOperation;
            foreach (var singeId in singeObject)
            {
                double rot = 0;
                Vec3<double> trans = new Vec3<double>();
                if (m_engine.GetObjectTransform(singeId, out trans, out Vec3<double> scale, out Vec3<double> layerOffset, out rot))
                {
                    IGeometryComm geomComm = (IGeometryComm)SearchManager.Instance.GetGuidById(singeId, CurrentContext);
                    makeTheArgs["Transform X"] = trans.X;
                    makeTheArgs["Transform Y"] = trans.Y;
                    makeTheArgs["Transform Z"] = trans.Z;
                    makeTheArgs["Id"] = singeId;
                    CommandEventArgs arg = new CommandEventArgs("GeometryTransformed", this, this.CurrentContext, makeTheArgs, "", CommandMode.Targeted);
                    this.RaiseEvent(this, arg);

                    // After the GeometryTransformed handler has run, the object's final
                    // translation, possibly adjusted by Repair, replaces the engine values in
                    // trans and in the shared arguments; the editor sync below uses these values.
                    if (geomComm != null)
                    {
                        trans.X = geomComm.Transform.Translation.X.Value;
                        makeTheArgs["Transform X"] = trans.X;
                        trans.Y = geomComm.Transform.Translation.Y.Value;
                        makeTheArgs["Transform Y"] = trans.Y;
                        trans.Z = geomComm.Transform.Translation.Z.Value;
                        makeTheArgs["Transform Z"] = trans.Z;
                    }
                    // An object with attached lines has each line detached, and a path is then
                    // rebuilt from the object to each object it is attached to.
                    GeometryComm groupRecComm = geomComm as GeometryComm;
                    if (groupRecComm != null && groupRecComm.AttachedLinesGUID != null && groupRecComm.AttachedLinesGUID.Count > 0)
                    {
                        foreach (var lineAttached in groupRecComm.AttachedLinesGUID)
                        {
                            lineAttached.DetachObject(true, context);
                        }
                        // Create the CadLine again
                        if (groupRecComm.AttachedObjectsList != null && groupRecComm.AttachedObjectsList.Count > 0)
                        {
                            List<DoubleTriple> currentAnnotation = new List<DoubleTriple>();
                            var currentBounds = groupRecComm.GetBounds(context);


                            // Four anchor points at top height, one per side of the object's
                            // bounds, each halfway along that side. Example: bounds (0,0,0) to
                            // (4,2,6) with size (4,2,6) give (2,2,0), (0,2,3), (4,2,3) and
                            // (2,2,6).
                            DoubleTriple aFPoint = new DoubleTriple();
                            aFPoint.X = currentBounds.First.X + groupRecComm.Size.X.Value * 0.5;
                            aFPoint.Y = currentBounds.First.Y + groupRecComm.Size.Y.Value;
                            aFPoint.Z = currentBounds.First.Z;

                            DoubleTriple aSPoint = new DoubleTriple();
                            aSPoint.X = currentBounds.First.X;
                            aSPoint.Y = currentBounds.First.Y + groupRecComm.Size.Y.Value;
                            aSPoint.Z = currentBounds.First.Z + groupRecComm.Size.Z.Value * 0.5;

                            DoubleTriple bFPoint = new DoubleTriple();
                            bFPoint.X = currentBounds.Second.X;
                            bFPoint.Y = currentBounds.Second.Y;
                            bFPoint.Z = currentBounds.Second.Z - groupRecComm.Size.Z.Value * 0.5;

                            DoubleTriple bSPoint = new DoubleTriple();
                            bSPoint.X = currentBounds.Second.X - groupRecComm.Size.X.Value * 0.5;
                            bSPoint.Y = currentBounds.Second.Y;
                            bSPoint.Z = currentBounds.Second.Z;

                            currentAnnotation.Add(aFPoint);
                            currentAnnotation.Add(aSPoint);
                            currentAnnotation.Add(bFPoint);
                            currentAnnotation.Add(bSPoint);


                            List<DoubleTriple> lineEnds = new List<DoubleTriple>();
                            // With one attached object a single path is built; with more, one path
                            // is built per attached object, skipping ids that no longer resolve.
                            // lineEnds is cleared before each so the anchors do not accumulate.
                            if (groupRecComm.AttachedObjectsList.Count == 1)
                            {
                                var attachedGuid = (StringComm)groupRecComm.AttachedObjectsList[0];
                                GeometryComm attComm = (GeometryComm)SearchManager.Instance.GetGuidById(attachedGuid.DisplayValue, CurrentContext);
                                var boundsATT = attComm.GetBounds(context);

                                DoubleTriple aATFPoint = new DoubleTriple();
                                aATFPoint.X = boundsATT.First.X + attComm.Size.X.Value * 0.5;
                                aATFPoint.Y = boundsATT.First.Y + attComm.Size.Y.Value;
                                aATFPoint.Z = boundsATT.First.Z;

                                DoubleTriple aATSPoint = new DoubleTriple();
                                aATSPoint.X = boundsATT.First.X;
                                aATSPoint.Y = boundsATT.First.Y + attComm.Size.Y.Value;
                                aATSPoint.Z = boundsATT.First.Z + attComm.Size.Z.Value * 0.5;

                                DoubleTriple bATFPoint = new DoubleTriple();
                                bATFPoint.X = boundsATT.Second.X;
                                bATFPoint.Y = boundsATT.Second.Y;
                                bATFPoint.Z = boundsATT.Second.Z - attComm.Size.Z.Value * 0.5;

                                DoubleTriple bATSPoint = new DoubleTriple();
                                bATSPoint.X = boundsATT.Second.X - attComm.Size.X.Value * 0.5;
                                bATSPoint.Y = boundsATT.Second.Y;
                                bATSPoint.Z = boundsATT.Second.Z;

                                lineEnds.Add(aATFPoint);
                                lineEnds.Add(aATSPoint);
                                lineEnds.Add(bATFPoint);
                                lineEnds.Add(bATSPoint);
                                CanvasLineManager.Instance.CreateLinePath(currentAnnotation, lineEnds, currentBounds, boundsATT, groupRecComm, attComm, arg.Context);
                            }

                            if (groupRecComm.AttachedObjectsList.Count > 1)
                            {
                                foreach (StringComm attachedGm in groupRecComm.AttachedObjectsList)
                                {
                                    GeometryComm attComm = (GeometryComm)SearchManager.Instance.GetGuidById(attachedGm.DisplayValue, CurrentContext);
                                    if (attComm == null)
                                    {
                                        continue;
                                    }
                                    var boundsATT = attComm.GetBounds(context);

                                    DoubleTriple aATFPoint = new DoubleTriple();
                                    aATFPoint.X = boundsATT.First.X + attComm.Size.X.Value * 0.5;
                                    aATFPoint.Y = boundsATT.First.Y + attComm.Size.Y.Value;
                                    aATFPoint.Z = boundsATT.First.Z;

                                    DoubleTriple aATSPoint = new DoubleTriple();
                                    aATSPoint.X = boundsATT.First.X;
                                    aATSPoint.Y = boundsATT.First.Y + attComm.Size.Y.Value;
                                    aATSPoint.Z = boundsATT.First.Z + attComm.Size.Z.Value * 0.5;

                                    DoubleTriple bATFPoint = new DoubleTriple();
                                    bATFPoint.X = boundsATT.Second.X;
                                    bATFPoint.Y = boundsATT.Second.Y;
                                    bATFPoint.Z = boundsATT.Second.Z - attComm.Size.Z.Value * 0.5;

                                    DoubleTriple bATSPoint = new DoubleTriple();
                                    bATSPoint.X = boundsATT.Second.X - attComm.Size.X.Value * 0.5;
                                    bATSPoint.Y = boundsATT.Second.Y;
                                    bATSPoint.Z = boundsATT.Second.Z;

                                    lineEnds.Clear();
                                    lineEnds.Add(aATFPoint);
                                    lineEnds.Add(aATSPoint);
                                    lineEnds.Add(bATFPoint);
                                    lineEnds.Add(bATSPoint);
                                    CanvasLineManager.Instance.CreateLinePath(currentAnnotation, lineEnds, currentBounds, boundsATT, groupRecComm, attComm, arg.Context);
                                }
                            }
                        }
                    }


                    // An open editor for the object gets the new X and Z written into both its
                    // working copy and its default copy, and its parent view refreshes. When no
                    // editor is open, a direct-edit dialog for the object is invalidated instead.
                    IEditorViewSpec currentGroupEditor = findEditor(singeId, context);
                    if (currentGroupEditor != null && currentGroupEditor != null)
                    {
                        IGeometryComm editorCopyComm = (IGeometryComm)currentGroupEditor.GetGuiAid().GetFrontCopy(context);
                        IGeometryComm editorDefaultComm = (IGeometryComm)currentGroupEditor.GetGuiAid().GetFrontDefault(context);
                        if (editorCopyComm != null && editorDefaultComm != null)
                        {
                            double transX = editorCopyComm.Transform.Translation.X.Value = editorDefaultComm.Transform.Translation.X.Value = trans.X;
                            double transZ = editorCopyComm.Transform.Translation.Z.Value = editorDefaultComm.Transform.Translation.Z.Value = trans.Z;

                            if (currentGroupEditor.Parent != null)
                            {
                                (currentGroupEditor.Parent as IViewSpec).RefreshValues(context, true);
                            }
                        }
                    }
                    else if (currentGroupEditor == null)
                    {
                        ICommBase directEditDialog = findDirectEditEditor(singeId, context);

                        if (directEditDialog != null)
                        {
                            directEditDialog.Invalidate();
                        }
                    }
                }
                else
                {
                    MessageLibrary messageLibrary = (MessageLibrary)this.CurrentContext.CurrentApplication["Messages"];
                    messageLibrary.AddError("No Transform Data", String.Format("Cannot get transform information from engine {0}, with {1}", this, singeId), this.CurrentContext.CurrentApplication.Session.CurrentContext);
                }
            }

            // The end event is targeted through buildTarget and carries whatever values the last
            // group or object left in the shared arguments.
            CommandEventArgs endTransformArgs = new CommandEventArgs("GeometryTransformedEnd", buildTarget("GeometryTransformedEnd", context), this.CurrentContext, makeTheArgs, "", CommandMode.Targeted);
            this.RaiseEvent(this, endTransformArgs);
            this.FireSimpleEvent("EndSuspendAllGraphicsViews", "");
            this.FireSimpleEvent("InvalidateGraphicsView", "");

            // Select from the CurrentRootDocument geometry group selection object
            if (m_engine.Locked)
            {
                return;
            }
            var docSelections = currentDoc.GetSelections(SelectionName, context);
            m_engine.DeselectAll();
            // Rebuilds the engine selection from the document: a selected item inside a group
            // brings in every member of that group, each group expanded once, and items outside
            // groups are selected directly.
            foreach (string key in docSelections.Keys)
            {
                HashSet<IGeometryGroup> selectedGroups = new HashSet<IGeometryGroup>();
                HashSet<IDocumentComm> itemsToSelect = new HashSet<IDocumentComm>();
                foreach (IDocumentComm dComm in docSelections[key])
                {
                    if (container.Count > 0)
                    {
                        IGeometryGroup existGroup = null;
                        foreach (IGeometryGroup group in container)
                        {
                            if (group != null)
                            {
                                if (group.ContainsItem(dComm.GUID))
                                {
                                    existGroup = group;
                                    break;
                                }
                            }
                        }
                        if (existGroup != null)
                        {
                            if (selectedGroups.Contains(existGroup))
                            {
                                continue;
                            }
                            else
                            {
                                selectedGroups.Add(existGroup);
                            }
                        }
                        if (existGroup == null)
                        {
                            itemsToSelect.Add(dComm);
                        }
                    }
                    else
                    {
                        itemsToSelect.Add(dComm);
                    }
                }
                foreach (IGeometryGroup selectedGroup in selectedGroups)
                {
                    var groupItems = selectedGroup.GetAllItems();
                    foreach (IGeometryGroup groupItem in groupItems)
                    {
                        IGeometryComm memberGeom = doc.FindObject<IGeometryComm>(groupItem.DataPath.Value, CurrentContext);
                        if (memberGeom != null)
                        {
                            itemsToSelect.Add(memberGeom);
                        }
                    }
                }
                foreach (IDocumentComm id in itemsToSelect)
                {
                    m_engine.Select(id.GUID);
                }
            }
        }
        /// <summary>
        /// Asks this system, through its own prefixed target, to add one object to the selection
        /// without clearing the others.
        /// </summary>
        public virtual void FireSelectAddGraphicsObject(string guid)
        {
            Dictionary<string, object> selectArgs = new Dictionary<string, object>();
            selectArgs["SelectedId"] = guid;
            var targ = buildTarget("RequestAddSelectObject", CurrentContext);
            CommandEventArgs arg = new CommandEventArgs("RequestAddSelectObject", targ, this.CurrentContext, selectArgs, "", CommandMode.Targeted);
            this.RaiseEvent(this, arg);
        }

        /// <summary>
        /// InvalidateGraphicsView is dropped while unhooked; other names are sent as targeted
        /// commands.
        /// </summary>
        public virtual void FireSimpleEvent(string nameId, string value)
        {
            if (nameId == "InvalidateGraphicsView" && !m_isHooked)
            {
                return;
            }
            FireSimpleEvent(nameId, value, CommandMode.Targeted);
        }

        /// <summary>
        /// The value travels under the "Id" key, which is why the StartGeometryRequest,
        /// GraphicsDocumentReady and EndGeometryRefresh branches read args.Data["Id"].
        /// </summary>
        public virtual void FireSimpleEvent(string nameId, string value, CommandMode mode)
        {
            Dictionary<string, object> makeTheArgs = new Dictionary<string, object>();
            makeTheArgs["Id"] = value;
            var targ = buildTarget(nameId, CurrentContext);
            CommandEventArgs arg = new CommandEventArgs(nameId, targ, this.CurrentContext, makeTheArgs, "", mode);
            this.RaiseEvent(this, arg);
        }

        /// <summary>
        /// Searches the "EditorDialogs" container under the first "Dialogs" entry for the first
        /// editor whose first data item has the given GUID. Editors with no data are skipped, and
        /// null is returned when none match.
        /// </summary>
        protected IEditorViewSpec findEditor(string guid, ICommContext context)
        {
            List<IEditorViewSpec> directEditList =
                ((IContainerComm)((IContainerComm)((IContainerComm)context.CurrentApplication["Dialogs"])[0])["EditorDialogs"]).GetCommChildren<IEditorViewSpec>(true);
            IEditorViewSpec rvSpec = null;
            foreach (var editor in directEditList)
            {
                List<ICommBase> dataList = editor.GetData(context);
                if (dataList.Count > 0)
                {
                    ICommBase commBase = dataList[0];
                    if (commBase is IGuidComm && ((IGuidComm)commBase).GUID == guid)
                    {
                        rvSpec = editor;
                        break;
                    }
                }
            }
            return rvSpec;
        }
        /// <summary>
        /// Matches direct-edit dialogs by the GUID of the object stored in their Tag; dialogs with
        /// no Tag or a Tag that is not a GUID object are skipped.
        /// </summary>
        protected ICommBase findDirectEditEditor(string guid, ICommContext context)
        {
            List<ICommBase> directEditList = ((IContainerComm)((IContainerComm)((IContainerComm)context.CurrentApplication["Dialogs"])[0])["DirectEditDialogs"]).GetCommChildren<ICommBase>(true);
            ICommBase rvSpec = null;
            foreach (var editor in directEditList)
            {
                if(editor.Tag != null)
                {
                    ICommBase current = editor.Tag as ICommBase;
                    if(current is IGuidComm && ((IGuidComm)current).GUID == guid)
                    {
                        rvSpec = editor;
                        break;
                    }
                }
            }
            return rvSpec;
        }
        /// <summary>
        /// Prefixes the command name with SelectionName, except for StartLongOperation and
        /// EndLongOperation. Example: "InvalidateGraphicsView" becomes
        /// "Graphics.InvalidateGraphicsView" with the default SelectionName.
        /// </summary>
        protected string buildTarget(string key, ICommContext context)
        {
            string GlobalName = this.GUID;
            if (key != "StartLongOperation" && key != "EndLongOperation")
            {
                key = SelectionName + "." + key;
            }

            return CommUtilities.BuildTarget(this, key, context);

        }
        /// <summary>
        /// Extension point called after AddNewGraphicsObject's creation step; it can receive a null
        /// geometry when nothing was created.
        /// </summary>
        protected virtual void postAddObject(IGeometryDocument doc, IGeometryComm geom, ICommContext context) { }
        /// <summary>
        /// Wraps RemoveSelectionFromDoc with suspended views and the ignore flag, so engine events
        /// from the deselection are not treated as edits, then redraws.
        /// </summary>
        protected virtual void doDeselection(IGeometryDocument doc, IGeometryComm geom, bool removeAllSelections, ICommContext context)
        {
            FireSimpleEvent("StartSuspendAllGraphicsViews", "");
            m_ignoreObjectTransform = true;

            RemoveSelectionFromDoc(doc, geom, removeAllSelections, context);

            m_ignoreObjectTransform = false;
            FireSimpleEvent("EndSuspendAllGraphicsViews", "");
            this.FireSimpleEvent("InvalidateGraphicsView", "");
        }
        /// <summary>
        /// Same wrapping for AddSelectionToDoc; deselectAll replaces the selection and toggle flips
        /// each affected object.
        /// </summary>
        protected virtual void doSelection(IGeometryDocument doc, IGeometryComm geom, bool deselectAll, bool toggle, ICommContext context)
        {
            FireSimpleEvent("StartSuspendAllGraphicsViews", "");
            m_ignoreObjectTransform = true;
            AddSelectionToDoc(doc, geom, deselectAll, toggle, context);
            m_ignoreObjectTransform = false;
            FireSimpleEvent("EndSuspendAllGraphicsViews", "");
            this.FireSimpleEvent("InvalidateGraphicsView", "");
        }
        /// <summary>
        /// Sets the selection state of a list of ids. Each id expands to its whole row when it is a
        /// Rack or Tile and to its whole group when grouped. The current selection is then
        /// gathered, changed, and written back.
        /// </summary>
        protected virtual void doMultipleObjectSelection(List<string> guids, bool selectionState, ICommContext context)
        {
            FireSimpleEvent("StartSuspendAllGraphicsViews", "");
            m_ignoreObjectTransform = true;

            IRootDocumentComm roDoc = CurrentContext.CurrentRootDocument;
            if (!(roDoc is IGeometryDocument) && (context.CurrentDocument is IGeometryDocument))
            {
                roDoc = (IRootDocumentComm)context.CurrentDocument;
            }
            if (!(roDoc is IGeometryDocument) && (context.CurrentRootDocument is IGeometryDocument))
            {
                roDoc = context.CurrentRootDocument;
            }

            IGeometryDocument doc = (IGeometryDocument)roDoc;

            HashSet<IGeometryComm> idsToSearch = new HashSet<IGeometryComm>();

            IContainerComm container = (IContainerComm)doc.GetCommChildrenByType("GeometryGroupContainer", false)[0];


            foreach (string id in guids)
            {
                IGeometryComm cadItem = doc.FindObject<IGeometryComm>(id, context);
                if ((cadItem.Type == "Rack")|| (cadItem.Type == "Tile"))
                {
                    IGeometryComm rowItem = cadItem.GetGeometryParent(context);
                    var allGeoChildren = rowItem.GetAllGeometryChildren(context);
                    foreach (IGeometryComm geom in allGeoChildren)
                    {
                        idsToSearch.Add(geom);
                    }
                }
                else
                {
                    idsToSearch.Add(cadItem);
                }
                
                foreach (IGeometryGroup currentGroup in container)
                {
                    if (currentGroup.ContainsItem(id))
                    {
                        foreach (IGeometryGroup itemGr in currentGroup.GetAllItems())
                        {
                            IGeometryComm groupMember = doc.FindObject<IGeometryComm>(itemGr.DataPath.Value, context);
                            idsToSearch.Add(groupMember);
                        }
                    }
                }
            }
            List<IGeometryComm> idsSelected = new List<IGeometryComm>();

            // Get already Selections
            var selections = doc.GetSelections(SelectionName, context);
            foreach (string key in selections.Keys)
            {
                foreach (IDocumentComm item in selections[key])
                {
                    IGeometryComm geomC = doc.FindObject<IGeometryComm>(item.GUID, context);
                    idsSelected.Add(geomC);
                }
            }
            // Example: with {A} selected, selecting {B} gives {A,B}, and deselecting {A} gives {}.
            // Objects already in the requested state are left as they are.
            foreach (IGeometryComm geom in idsToSearch)
            {
                if (idsSelected.Contains(geom) && !selectionState)
                {
                    idsSelected.Remove(geom);
                }
                else if (!idsSelected.Contains(geom) & selectionState)
                {
                    idsSelected.Add(geom);
                }
            }

            // The document selection is cleared and rebuilt from the computed list, then the
            // engine is re-selected from the document, so both end up with the same set.
            doc.RemoveSelections(SelectionName, context);
            m_engine.DeselectAll();
            foreach (IGeometryComm geom in idsSelected)
            {
                doc.AddSelection(geom, SelectionName, false, context);
            }
            // Get Final Selections
            var selectionsFinal = doc.GetSelections(SelectionName, context);
            foreach (string key in selectionsFinal.Keys)
            {
                foreach (IDocumentComm item in selectionsFinal[key])
                {
                    m_engine.Select(item.GUID);
                }
            }


            m_ignoreObjectTransform = false;
            FireSimpleEvent("EndSuspendAllGraphicsViews", "");
            this.FireSimpleEvent("InvalidateGraphicsView", "");
        }
        /// <summary>
        /// Extension point; does nothing in this class, so AddNewGraphicsObject's preference check
        /// has no effect unless a subclass overrides it.
        /// </summary>
        public virtual void OpenEditor(IGeometryDocument doc, IGeometryComm geom, ICommContext context)
        {
        }
        public void updateGroupStructure(IGeometryGroup group, ICommContext context, bool grouped = true)
        {
        }
        /// <summary>
        /// Adds one pick to the named selection, widening it first. A grouped object brings in
        /// every group member; a RackRow or TileRow is looked up in the groups by its first rack or
        /// tile, when the property's runtime type name matches; and rows and ducts are replaced by,
        /// or for ducts joined by, all their geometry children. The result is then mirrored into
        /// the engine.
        /// </summary>
        public void AddSelectionToDoc(IGeometryDocument doc, IGeometryComm geom, bool deselectAll, bool toggle, ICommContext context)
        {
            IContainerComm container = (IContainerComm)doc.GetCommChildrenByType("GeometryGroupContainer", false)[0];
            HashSet<IGeometryGroup> groups = new HashSet<IGeometryGroup>();
            HashSet<IGeometryComm> geomsToSelect = new HashSet<IGeometryComm>();
            HashSet<IGeometryComm> showAllItems = new HashSet<IGeometryComm>();
            if (container.Count > 0)
            {
                string cId = geom.GUID;
                if (geom.Type == "RackRow")
                {
                    var cont = geom.GetProperty("Racks");
                    if (cont.GetType().FullName == "Welvoro.CoolSim.Comms.RackContainer")
                    {
                        cId = ((IGeometryComm)((IContainerComm)cont)[0]).GUID;
                    }
                    showAllItems.Add(geom);
                }
                else if (geom.Type == "TileRow")
                {
                    var cont = geom.GetProperty("Tiles");
                    if (cont.GetType().FullName == "Welvoro.CoolSim.Comms.TileContainer")
                    {
                        cId = ((IGeometryComm)((IContainerComm)cont)[0]).GUID;
                    }
                    showAllItems.Add(geom);
                }
                IGeometryGroup existGroup = null;
                foreach (IGeometryGroup group in container)
                {
                    if (group.ContainsItem(cId))
                    {
                        existGroup = group;
                        break;
                    }
                }
                if (existGroup != null)
                {
                    var groupItems = existGroup.GetAllItems();
                    foreach (IGeometryGroup child in groupItems)
                    {
                        IGeometryComm cChild = doc.FindObject<IGeometryComm>(child.DataPath.Value, context);
                        if (cChild != null)
                        {
                            geomsToSelect.Add(cChild);
                        }
                    }
                    groups.Add(existGroup);
                }
                else
                {
                    if ((geom.Type == "RackRow") || (geom.Type == "TileRow") || (geom.Type == "NewDuct"))
                    {
                        showAllItems.Add(geom);
                    }
                    geomsToSelect.Add(geom);
                }
            }
            else
            {
                if ((geom.Type == "RackRow") || (geom.Type == "TileRow") || (geom.Type == "NewDuct"))
                {
                    showAllItems.Add(geom);
                }
                geomsToSelect.Add(geom);
            }

            // Rows are removed and their children added, so a row is represented in the selection
            // by its racks or tiles. A NewDuct stays selected together with its children.
            foreach (var cGeom in showAllItems)
            {
                if (cGeom.Type != "NewDuct")
                {
                    geomsToSelect.Remove(cGeom);
                }
                var allGeoChildren = cGeom.GetAllGeometryChildren(context);
                foreach (IGeometryComm geomC in allGeoChildren)
                {
                    geomsToSelect.Add(geomC);
                }
            }
            if (deselectAll)
            {
                doc.RemoveSelections(SelectionName, context);
                m_engine.DeselectAll();
            }
            // Toggle works per object. Example: a row of three racks with one already selected
            // ends with that one removed and the other two added.
            foreach (var cGeom in geomsToSelect)
            {
                if (toggle)
                {
                    if (!doc.GetIsSelected(cGeom, SelectionName, context))
                    {
                        doc.AddSelection(cGeom, SelectionName, false, context);
                    }
                    else
                    {
                        doc.RemoveSelection(cGeom, SelectionName, context);
                    }
                }
                else
                {
                    doc.AddSelection(cGeom, SelectionName, false, context);
                }
            }
            // Get Final Selections
            var selections = doc.GetSelections(SelectionName, context);
            m_engine.DeselectAll();
            foreach (string key in selections.Keys)
            {
                foreach (IDocumentComm item in selections[key])
                {
                    if (item.Type == "Baffle")
                    {
                        item.SetPropertyOrAtomValue("Highlight Baffle Rotation Edge", true);
                        (item as IGeometryComm).RefreshObject(CurrentContext);
                    }
                    m_engine.Select(item.GUID);
                }
            }
        }
        /// <summary>
        /// Removes a pick, or everything when removeAllSelections is set, from the named selection.
        /// Group and row lookup matches AddSelectionToDoc. The previous selection is recorded
        /// first, unless the pick is a Room, and whatever remains of it is re-selected in the
        /// engine at the end.
        /// </summary>
        public void RemoveSelectionFromDoc(IGeometryDocument doc, IGeometryComm geom, bool removeAllSelections, ICommContext context)
        {
            IContainerComm container = (IContainerComm)doc.GetCommChildrenByType("GeometryGroupContainer", false)[0];
            HashSet<IGeometryGroup> groups = new HashSet<IGeometryGroup>();
            HashSet<IGeometryComm> geomsToSelect = new HashSet<IGeometryComm>();
            if (container.Count > 0)
            {
                // Check if Item that contained within the group Container
                string cId = geom.GUID;
                if (geom.Type == "RackRow")
                {
                    var Pcont = geom.GetProperty("Racks");
                    if (Pcont.GetType().FullName == "Welvoro.CoolSim.Comms.RackContainer")
                    {
                        cId = ((IGeometryComm)((IContainerComm)Pcont)[0]).GUID;
                    }
                }
                else if (geom.Type == "TileRow")
                {
                    var Pcont = geom.GetProperty("Tiles");
                    if (Pcont.GetType().FullName == "Welvoro.CoolSim.Comms.TileContainer")
                    {
                        cId = ((IGeometryComm)((IContainerComm)Pcont)[0]).GUID;
                    }
                }
                IGeometryGroup existGroup = null;
                foreach (IGeometryGroup group in container)
                {
                    if (group.ContainsItem(cId))
                    {
                        existGroup = group;
                        break;
                    }
                }
                if (existGroup != null)
                {
                    var groupItems = existGroup.GetAllItems();
                    foreach (IGeometryGroup child in groupItems)
                    {
                        IGeometryComm cChild = doc.FindObject<IGeometryComm>(child.DataPath.Value, context);
                        geomsToSelect.Add(cChild);
                    }
                    groups.Add(existGroup);
                }
                else
                {
                    geomsToSelect.Add(geom);
                }
            }
            else
            {
                geomsToSelect.Add(geom);
            }

            List<string> idsToShow = new List<string>();
            if (geom.Type != "Room")
            {
                var selections = doc.GetSelections(SelectionName, context);
                foreach (string key in selections.Keys)
                {
                    foreach (IDocumentComm item in selections[key])
                    {
                        idsToShow.Add(item.GUID);
                    }
                }
            }
            // Remove Single Object from the selection from document
            if (removeAllSelections)
            {
                doc.RemoveSelections(SelectionName, context);
                m_engine.DeselectAll();
            }
            else if (geom != null)
            {
                // Because selecting a row selects its racks or tiles instead, deselecting a row
                // also removes its selected racks and tiles, whether or not the row itself is in
                // the selection.
                foreach (var cGeom in geomsToSelect)
                {
                    // first Deselect the geomRows objects to not account for them on the next step (if they are going to be in the list)
                    if (doc.GetIsSelected(cGeom, SelectionName, context))
                    {
                        if ((cGeom.Type == "RackRow") || (cGeom.Type == "TileRow"))
                        {
                            var rowChildren = cGeom.GetAllGeometryChildren(context);
                            foreach (IGeometryComm geomC in rowChildren)
                            {
                                if ((geomC.Type == "Rack") || (geomC.Type == "Tile"))
                                {
                                    if (doc.GetIsSelected(geomC, SelectionName, context))
                                    {
                                        doc.RemoveSelection(geomC, SelectionName, context);
                                        m_engine.Deselect(geomC.GUID);
                                    }
                                    if (idsToShow.Contains(geomC.GUID))
                                    {
                                        idsToShow.Remove(geomC.GUID);
                                    }
                                }
                            }
                        }
                        doc.RemoveSelection(cGeom, SelectionName, context);
                        m_engine.Deselect(cGeom.GUID);
                        if (idsToShow.Contains(cGeom.GUID))
                        {
                            idsToShow.Remove(cGeom.GUID);
                        }
                    }
                    else if ((cGeom.Type == "RackRow") || (cGeom.Type == "TileRow"))
                    {
                        var rowChildren = cGeom.GetAllGeometryChildren(context);
                        foreach (IGeometryComm geomC in rowChildren)
                        {
                            if ((geomC.Type == "Rack") || (geomC.Type == "Tile"))
                            {
                                if (doc.GetIsSelected(geomC, SelectionName, context))
                                {
                                    doc.RemoveSelection(geomC, SelectionName, context);
                                    m_engine.Deselect(geomC.GUID);
                                }
                                if (idsToShow.Contains(geomC.GUID))
                                {
                                    idsToShow.Remove(geomC.GUID);
                                }
                            }
                        }
                    }
                }
            }

            // Reselect any objects that should stay selected
            m_engine.DeselectAll();
            // idsToShow has had every removed GUID taken out, so the engine ends with the objects
            // that stay selected.
            foreach (string guid in idsToShow)
            {
                m_engine.Select(guid);
            }
        }
        /// <summary>
        /// Shifts every member of a group by the offset in X and Z; Y is left unchanged. Example:
        /// an offset of (6, y, -2) moves a member at X 1, Z 5 to X 7, Z 3.
        /// </summary>
        public void ArrangGroupItemfromGroup(IGeometryComm comm, IGeometryDocument doc, ICommContext context, TripletComm diffComm)
        {
            var groupChilds = (comm as IGeometryGroup).GetAllItems();
            foreach (IGeometryGroup child in groupChilds)
            {
                IGeometryComm geomChild = doc.FindObject<IGeometryComm>(child.DataPath.Value, context);
                geomChild.Transform.Translation.X.Value = geomChild.Transform.Translation.X.Value + diffComm.X.Value;
                geomChild.Transform.Translation.Z.Value = geomChild.Transform.Translation.Z.Value + diffComm.Z.Value;
            }

        }
        /// <summary>
        /// Returns the center and size of the combined bounding box of the group's geometry
        /// members. With fewer than two geometry members, it returns the default value instead of a
        /// center.
        /// </summary>
        public CBTuple<DoubleTriple> UpdateGeometryProperties(IGeometryGroup group, ICommContext context)
        {
            IGeometryDocument doc = (IGeometryDocument)(context.CurrentRootDocument);
            CBTuple<DoubleTriple> boundsGroup = default;
            var groupChilds = group.GetAllItems();
            List<IGeometryComm> geomChilds = new List<IGeometryComm>();
            foreach (IGeometryGroup child in groupChilds)
            {
                ICommBase geomChild = doc.FindObject<ICommBase>(child.DataPath.Value, CurrentContext);
                if (geomChild is IGeometryComm)
                {
                    geomChilds.Add(geomChild as IGeometryComm);
                }
            }
            if (geomChilds.Count > 1)
            {
                return NumericUtilities.GetCenterAndSizeFromBoundingBox(GeometryComm.GetBoundingBox(geomChilds));
            }
            return boundsGroup;
        }
    }
}

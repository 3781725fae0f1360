/*
 * Backs a 3D graphics viewport in the view-spec tree. It keeps render settings and forwards them
 * to the live control, and it turns commands arriving at HandleCommandEvent into viewport actions
 * and outgoing targeted events. Render properties store a field and push it to ControlProxy when a
 * control exists, so values set before the control appears are kept and reapplied by the appliers
 * listed in the constructor. HandleCommandEvent dispatches by command name: suspend counting,
 * drops that add objects at a hit point, toolbar buttons, view menu choices, double-click editing,
 * and mouse actions that hit-test, box-select or link two picked objects with a line path.
 * Selection and add requests leave through the Fire methods, while the static LastPressed and
 * IsLineModeOn are shared by every instance.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui.ViewSpecs;
using System.ComponentModel;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Graphics.Interfaces;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Extensions;
using Welvoro.Graphics.Base;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Graphics.Setup;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Graphics.ViewSpec;


namespace Welvoro.Comm.Graphics.ViewSpecs
{
    /// <summary>
    /// Derives from NodeViewSpec and also implements IGraphicsViewport, so the spec offers the same
    /// operations as the control it wraps; most of those operations cast ControlProxy and delegate
    /// to it.
    /// </summary>
    public class GraphicsViewportViewSpec : NodeViewSpec, IGraphicsViewport
    {
        /// <summary>
        /// Returns the viewport that last received a mouse button down, or null when none has or
        /// that viewport has since been collected; the weak reference keeps this static from
        /// holding the instance alive.
        /// </summary>
        static public GraphicsViewportViewSpec LastPressed
        {
            get
            {
                GraphicsViewportViewSpec last;
                if (s_lastPressed != null && s_lastPressed.TryGetTarget(out last))
                    return last;
                else
                    return null;
            }
        }

        /// <summary>
        /// Shared by all viewports: while true, a plain click on a qualifying object is taken as a
        /// line endpoint; the handler clears it when a drag release without Ctrl runs a region
        /// test.
        /// </summary>
        static public bool IsLineModeOn
        {
            get { return m_isLineModeOn; }
            set { m_isLineModeOn = value; }
        }

        [StateProperty(FieldTypes.Boolean)]
        [Category("GraphicsViewportViewSpec")]
        [Description("If true, the viewport is not updating.")]
        virtual public bool Suspended
        {
            get { return m_isSuspended; }
            // Forwards the flag only when the control implements the graphics viewport interface;
            // the stored value is what the command handler tests to skip button and mouse work
            // while suspended.
            set
            {
                m_isSuspended = value;
                if (ControlProxy is Interfaces.IGraphicsViewport)
                    ((Interfaces.IGraphicsViewport)ControlProxy).Suspended = m_isSuspended;

            }
        }

        [StateProperty(FieldTypes.Boolean)]
        [Category("GraphicsViewportViewSpec")]
        [Description("If true, the viewport has lighting enabled.")]
        virtual public bool HasLighting
        {
            get { return m_hasLighting; }
            // Stores the value and pushes it to the control when one exists; with no control the
            // field is kept, and HasLighting is one of the properties listed in ApplierProperties
            // for later reapplying.
            set
            {
                m_hasLighting = value;
                if (ControlProxy != null)
                    ((Interfaces.IGraphicsViewport)ControlProxy).HasLighting = m_hasLighting;
            }
        }

        [StateProperty(FieldTypes.Boolean)]
        [Category("GraphicsViewportViewSpec")]
        [Description("If true, the viewport has shadows enabled.")]
        virtual public bool HasShadows
        {
            get { return m_hasShadows; }
            // Cleared by every Toggle Lighting press, and set from the Toggle Shadows button's
            // checked state.
            set
            {
                m_hasShadows = value;
                if (ControlProxy != null)
                    ((Interfaces.IGraphicsViewport)ControlProxy).HasShadows = m_hasShadows;
            }
        }

        [StateProperty(FieldTypes.Boolean)]
        [Category("GraphicsViewportViewSpec")]
        [Description("If true, show text on the objects.")]
        virtual public bool ShowObjectTexts
        {
            get { return m_showTexts; }
            // Set from the Show Object Names preference in InitializeSpec and by the ShowNames and
            // HideNames commands.
            set
            {
                m_showTexts = value;
                if (ControlProxy != null)
                    ((Interfaces.IGraphicsViewport)ControlProxy).ShowObjectTexts = m_showTexts;
            }
        }

        [StateProperty(FieldTypes.Boolean)]
        [Category("GraphicsViewportViewSpec")]
        [Description("If true, scribe.")]
        virtual public bool Scribe
        {
            get { return m_scribe; }
            // Driven by the checked state of the Toggle Outlines button.
            set
            {
                m_scribe = value;
                if (ControlProxy != null)
                    ((Interfaces.IGraphicsViewport)ControlProxy).Scribe = m_scribe;
            }
        }

        [StateProperty(FieldTypes.Boolean)]
        [Category("GraphicsViewportViewSpec")]
        [Description("If true, show is ortho.")]
        virtual public bool IsOrtho
        {
            get { return m_isOrtho; }
            // True for the six axis views chosen from the View menu and false for Perspective; the
            // Toggle Perspective button sets it to the opposite of its checked state.
            set
            {
                m_isOrtho = value;
                if (ControlProxy != null)
                    ((Interfaces.IGraphicsViewport)ControlProxy).IsOrtho = m_isOrtho;
            }
        }

        [StateProperty(FieldTypes.Integer)]
        [Category("GraphicsViewportViewSpec")]
        [Description("Antialiasing samples.")]
        virtual public int AASamples
        {
            get { return m_aaSamples; }
            // Read from the Antialiasing Samples preference in InitializeSpec, whose registered
            // range is 0 to 9.
            set
            {
                m_aaSamples = value;
                if (ControlProxy != null)
                    ((Interfaces.IGraphicsViewport)ControlProxy).AASamples = m_aaSamples;
            }
        }

        [Category("GraphicsViewportViewSpec")]
        [Description("The initial view type.")]
        [StateProperty(FieldTypes.Text)]
        public StandardView InitialView
        {
            get { return m_initialView; }
            // Besides turning the camera when a control exists, the stored value steers box
            // selection: outside Perspective, partly boxed rack, tile and duct families are
            // dropped rather than completed.
            set
            {
                m_initialView = value;
                if (ControlProxy != null)
                    SetStandardView(m_initialView);
            }
        }

        public IGraphicsEngineWithEvents Engine
        {
            get { return m_engine; }
            // Uses an is check before forwarding, so assigning null also clears the control's
            // engine; RefreshValues hands this engine to a control that has none.
            set
            {
                m_engine = value;
                if (ControlProxy is IGraphicsViewport)
                    ((IGraphicsViewport)ControlProxy).Engine = m_engine;
            }
        }

        #region Atom Spec Accessors
        /// <summary>
        /// Child specs added in the constructor under these keys; each cast assumes the entry still
        /// holds an axis label spec.
        /// </summary>
        public GraphicsViewportAxisLabelViewSpec XAxisLabel
        {
            get { return (GraphicsViewportAxisLabelViewSpec)this["XAxisLabel"]; }
        }

        public GraphicsViewportAxisLabelViewSpec ZAxisLabel
        {
            get { return (GraphicsViewportAxisLabelViewSpec)this["ZAxisLabel"]; }
        }
    
        /// <summary>
        /// These four line-mode properties, together with FirstBBox and SecondBBox, hold the first
        /// pick until a pick on another object lets a line path be drawn; they are reset after
        /// drawing.
        /// </summary>
        public List<DoubleTriple> FirstObjectMidPoints { get; set; }  // midpoints of first object
        public List<DoubleTriple> SecondObjectMidPoints { get; set; } // midpoints of second object
        public IGeometryComm FirstGeom { get; set; }    // first object clicked on
        public IGeometryComm SecondGeom { get; set; }   // second object clicked on
        public string DataMapFirstObject { get; set; }
        public List<string> MappedObjectList { get; set; }  // list of mapped objects

        public CBTuple<DoubleTriple> FirstBBox
        {
            get { return m_firstBBox; }
            set { m_firstBBox = value; }
        }

        public CBTuple<DoubleTriple> SecondBBox
        {
            get { return m_secondBBox; }
            set { m_secondBBox = value; }
        }

        #endregion 
        #region variables

        /// <summary>
        /// Current number of samples
        /// </summary>
        int m_aaSamples = 1;


        bool m_hasLighting = true;
        bool m_hasShadows;
        bool m_showTexts;
        bool m_scribe;
        bool m_isOrtho;
        bool m_isSuspended;
        StandardView m_initialView;
        
        /// <summary>
        /// Set false when a drag starts and true when it ends; Dropped and GuidsDropped are ignored
        /// while it is true.
        /// </summary>
        bool m_stopDrops;
        /// <summary>
        /// True when Ctrl is held on the current mouse action; a release away from the press point
        /// then runs a box selection.
        /// </summary>
        bool m_doRubberBand;

        /// <summary>
        /// Last viewport mouse position from Move or MoveDown, or -1 after Leave;
        /// RequestMouseInViewerEvent hit-tests only when both differ from -1.
        /// </summary>
        int m_mousePosX = -1;
        int m_mousePosY = -1;
        bool m_hasPerformedUndo = false;

        static bool m_isLineModeOn = false; // decides if mouse up/down click should make line
        /// <summary>
        /// Set on every button down and cleared when line mode uses a click, so one press and its
        /// release record at most one endpoint.
        /// </summary>
        bool m_isObjectSelected = false; // set when a mouse button goes down
        /// <summary>
        /// Kept between GetMidpointAxis calls, so a call where neither X nor Z matches returns the
        /// previous result, or the enum default on the first call.
        /// </summary>
        Axis m_axis;

        static WeakReference<GraphicsViewportViewSpec> s_lastPressed;
        
        CBTuple<DoubleTriple> m_firstBBox;
        CBTuple<DoubleTriple> m_secondBBox;

        List<DoubleTriple> m_firstMdPtsList;
        List<DoubleTriple> m_secondMdPtsList;
        #endregion
        IGraphicsEngineWithEvents m_engine;
        /// <summary>
        /// Nesting count for suspend requests: each start adds one and each end removes one, and
        /// the viewport resumes only on the end that finds the count at 1 or less.
        /// </summary>
        int m_suspendDepth;
        
        /// <summary>
        /// Sets the control type, enables drops and lists the properties that appliers reapply at
        /// PostRefreshValues; the sample count is 0 until InitializeSpec reads the preference.
        /// </summary>
        public GraphicsViewportViewSpec()
        {
            m_aaSamples = 0;

            m_type = ControlTypes.GraphicsViewport;
            DropEnabled = true;

            AppliersRunAt = "PostRefreshValues";
            ApplierProperties = "HasLighting,Scribe,IsOrtho,InitialView,HasShadows";

            // Two axis label children that differ only in IsXDirection; the accessors above read
            // them back by these keys.
            this.Add("XAxisLabel", new GraphicsViewportAxisLabelViewSpec() { IsXDirection = true });
            this.Add("ZAxisLabel", new GraphicsViewportAxisLabelViewSpec() { IsXDirection = false });
        }

        /// <summary>
        /// Set standard view (top, front, back, etc)
        /// </summary>
        /// <param name="view"></param>
        public void SetStandardView(StandardView view)
        {
            ((Interfaces.IGraphicsViewport)ControlProxy).SetStandardView(view);
        }

        /// <summary>
        /// Set the viewport to the Home position
        /// </summary>
        public void SetHome()
        {
            ((Interfaces.IGraphicsViewport)ControlProxy).SetHome();
        }
        
        /// <summary>
        /// Zoom around all objects in the viewport.
        /// </summary>
        public void FitView()
        {
            ((Interfaces.IGraphicsViewport)ControlProxy).FitView();
        }
       
        /// <summary>
        /// Opens the shared save-picture dialog found by path and sets its DataPath to this GUID;
        /// the SavePicture command later captures only when ViewToCaptureFrom equals this GUID.
        /// Nothing happens when the path does not resolve to a file dialog.
        /// </summary>
        public void CaptureImage(ICommContext context)
        {
            ICommBase dlg = PathComm.FindObject("$(CurrentApplication)/Dialogs/[0]/CommonDialogs/SavePicture", context);
            if (dlg is FileDialogViewSpec)
            {
                ((FileDialogViewSpec)dlg).DataPath = this.GUID;
                ((FileDialogViewSpec)dlg).Activate(context, true);
            }
        }

        /// <summary>
        /// Writes the current image through the control with the given file name and extension; a
        /// control must be present.
        /// </summary>
        public void CaptureImage(string filename, string ext)
        {
            ((IGraphicsViewport)ControlProxy).CaptureImage(filename, ext);
        }

        /// <summary>
        /// Sends the current image to printing through the control.
        /// </summary>
        public void PrintImage()
        {
            ((IGraphicsViewport)ControlProxy).PrintImage();
        }


        /// <summary>
        ///  returns a list of graphics intersected 
        ///  with a 3D point mapped from x, y mouse location  
        ///  down at the current state on the screen.
        /// </summary>
        /// <param name="x">x on view.</param>
        /// <param name="y">y on view.</param>
        /// <returns></returns>
        public List<KeyValuePair<string, Vec3<double>>> GetIntersections(int x, int y)
        {
            // Each entry pairs a hit id, which may carry a Child: prefix, with its 3D hit point;
            // callers strip the prefix to find the geometry and treat null as no hit.
            return ((IGraphicsViewport)ControlProxy).GetIntersections(x, y);
        }

        /// <returns>returns a list of intersects</returns>
        public List<string> GetIntersections (int startX, int startY, int endX, int endY)
        {
            // Region form used by box selection and by line mode; it returns hit ids only, without
            // points.
            return ((IGraphicsViewport)ControlProxy).GetIntersections(startX, startY, endX, endY);
        }
          

        /// <summary>
        /// Tells which side of a bounding box a clicked point lies on by exact comparison: matching
        /// either box X gives X, otherwise matching either box Z gives Z. Example: box X from 2 to
        /// 6 and a click at X 6 gives X; a click at X 4 whose Z equals a box edge gives Z.
        /// </summary>
        public Axis GetMidpointAxis(TripletComm clikedPt, CBTuple<DoubleTriple> bBox)
        {
            if (clikedPt.X.Value == bBox.First.X || clikedPt.X.Value == bBox.Second.X)
                m_axis = Axis.X;
            else if (clikedPt.Z.Value == bBox.First.Z || clikedPt.Z.Value == bBox.Second.Z)
                m_axis = Axis.Z;
            // When neither side matches, m_axis is left as it was, so the previous result is
            // returned.
            return m_axis;
        }

        /// <summary>
        /// Distance in the X–Z plane only; Y is ignored. Example: (0,5,0) and (3,9,4) give sqrt(9 +
        /// 16) = 5.
        /// </summary>
        public double CalculateDistance (DoubleTriple mp1, DoubleTriple mp2)
        {
            return Math.Sqrt(Math.Pow((mp1.X - mp2.X), 2) + Math.Pow((mp1.Z - mp2.Z), 2));
        }


        /// <summary>
        /// Dispatches one command by name; the first matching branch wins. The final else holds the
        /// mouse, invalidate, engine and name commands and falls back to the base handler. Most
        /// branches need ControlProxy, since hit tests and view changes go through the control.
        /// </summary>
        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            // Every command, whatever its name, first replaces the shared data map dictionary with
            // an empty one.
            DataMappingManager.DataMapDict = new Dictionary<string, List<string>>();

            if (ControlProxy != null && args.CommandName == "SavePicture")
            {
                // Only the viewport named by ViewToCaptureFrom writes the file; a SavePicture for
                // another view falls through to the later branches.
                if (args.Data.ContainsKey("ViewToCaptureFrom") && (string)args.Data["ViewToCaptureFrom"] == GUID)
                {
                    CaptureImage((string)args.Data["FileName"], (string)args.Data["ChosenExt"]);
                    return;
                }
            }

            // Drag starts and explicit suspend requests share one counter, so nested starts need
            // the same number of ends before the view resumes.
            if (ControlProxy != null && (args.CommandName == "DragStarted" || args.CommandName == "StartSuspendAllGraphicsViews"))
            {
                if (args.CommandName == "DragStarted")
                    m_stopDrops = false;

                if (!Suspended)
                    Suspended = true;

                // Example: two starts make the depth 2; the first end sees 2 and stays suspended,
                // and the second sees 1, resumes and leaves 0.
                m_suspendDepth++;
            }
            else if (ControlProxy != null && (args.CommandName == "DragEnded" || args.CommandName == "EndSuspendAllGraphicsViews"))
            {
                if (args.CommandName == "DragEnded")
                    m_stopDrops = true;

                // The depth is tested before it is decremented, so the resume happens on the
                // outermost end.
                if (Suspended && m_suspendDepth <= 1)
                    Suspended = false;

                m_suspendDepth--;

                // Refresh and layout run after every end, nested or not, so values set while
                // suspended reach the control.
                RefreshValues(args.Context, true);
                PerformLayout(args.Context, true);
            }
            else if (!m_stopDrops && args.CommandName == "Dropped" &&
                     sender == this &&
                     ControlProxy != null)
            {
                // A drop on this viewport is announced before the object is added.
                FireViewUpdatedEvent(true);

                int x = (int)args.Data["DraggedToX"];
                int y = (int)args.Data["DraggedToY"];

                // The first search result is taken as the dragged spec; its ReferenceTypeId
                // decides between creating by type and creating from its data path.
                IViewSpec drag = (IViewSpec)SearchManager.Instance.UnscriptedPathSearch((string)args.Data["DraggedFrom"], args.Context)[0];

                // Hit testing needs an active view, so suspension is lifted around the
                // GetIntersections call.
                bool susp = Suspended;
                if (susp)
                    Suspended = false;
                m_stopDrops = false;

                List<KeyValuePair<string, Vec3<double>>> KeyValueList = GetIntersections(x, y);
                if (KeyValueList == null)
                    return;

                if (susp)
                    Suspended = true;



                // The last hit in the list gives the drop point; an empty list adds nothing.
                int lastItem = KeyValueList.Count - 1;
                if (0 <= lastItem)
                {
                    // Change to N-space
                    CBTriplet<double, double, double> mouseData = new CBTriplet<double, double, double>(KeyValueList[lastItem].Value.X, KeyValueList[lastItem].Value.Y, KeyValueList[lastItem].Value.Z);

                    if (!String.IsNullOrEmpty(drag.ReferenceTypeId))
                        // It's an apparatus wizard
                        FireAddNewGraphicsObjectFromType(drag, drag.ReferenceTypeId, mouseData, true);
                    else
                        // It's a user defined spec
                        FireAddNewGraphicsObject(drag, drag.DataPath, mouseData, true);
                }
            }
            else if (args.CommandName == "GuidsDropped")
            {
                // Drops are ignored while drags are stopped, without a control, or when the sender
                // is another spec.
                if (m_stopDrops || args.CommandName != "GuidsDropped"
                      || ControlProxy == null || sender != this)
                    return;


                int x = (int)args.Data["DraggedToX"];
                int y = (int)args.Data["DraggedToY"];

                IViewSpec drag = (IViewSpec)SearchManager.Instance.UnscriptedPathSearch((string)args.Data["DraggedFrom"], args.Context)[0];
                // Comma-separated GUIDs; each one is added as its own object at the same hit
                // point.
                string guids = (string)args.Data["DraggedGuids"];

                // Temporarily turn off suspension.
                bool wasSuspended = Suspended;
                if (wasSuspended)
                    Suspended = false;

                List<KeyValuePair<string, Vec3<double>>> KeyValueList = GetIntersections(x, y);

                if (wasSuspended)
                    Suspended = true;

                // An empty or missing hit list returns after suspension is restored.
                if (KeyValueList == null || KeyValueList.Count == 0)
                    return;

                // As with Dropped, the last hit gives the shared position for every added object.
                int lastItem = KeyValueList.Count - 1;
                //Change to N-space
                CBTriplet<double, double, double> mouseData = new CBTriplet<double, double, double>(KeyValueList[lastItem].Value.X, KeyValueList[lastItem].Value.Y, KeyValueList[lastItem].Value.Z);


                foreach (string guid in StringUtilities.SplitByComma(guids))
                    FireAddNewGraphicsObject(drag, guid, mouseData, true);
            }
            else if (args.CommandName == "Pressed" && sender is ButtonViewSpec &&
                     ((ButtonViewSpec)sender).BuddyId == GUID &&
                     ControlProxy != null &&
                     !Suspended)
            {
                // Buttons are matched by name and must carry this viewport's GUID as BuddyId; a
                // press from such a button while suspended or without a control is caught by the
                // first test in the final else and ignored.
                ButtonViewSpec bvspec = (ButtonViewSpec)sender;

                switch (bvspec.Name)
                {
                    case "Print":
                        PrintImage();
                        break;

                    case "Save Image":
                        CaptureImage(args.Context);
                        break;

                    case "Home Position":
                        SetHome();
                        break;

                    case "Fit to Window":
                        FitView();
                        break;

                    case "Toggle Outlines":
                        // Scribe
                        Scribe = bvspec.Checked;
                        break;

                    case "Toggle Perspective":
                        // The button is checked for perspective, so its state is inverted into
                        // IsOrtho.
                        IsOrtho = !bvspec.Checked;
                        break;

                    case "Toggle Lighting":
                        // get the toggle lighting
                        HasLighting = bvspec.Checked;
                        // The shadow toggle is looked up by name under the same parent; its
                        // enabled state follows lighting.
                        ButtonViewSpec toggleShadow = bvspec.Parent["Toggle Shadows"] as ButtonViewSpec;

                        if (HasLighting)
                            toggleShadow.Enabled = true;
                        else
                            toggleShadow.Enabled = false;
                        // Shadows are cleared on every lighting toggle, on or off, so they must be
                        // turned on again afterwards.
                        HasShadows = false;
                        break;

                    case "Toggle Shadows":
                        HasShadows = bvspec.Checked;
                        break;

                    case "Undo":
                        // Undo and redo run with a null sender and this button's arguments.
                        new UndoCommand().Run(null, args);
                        break;

                    case "Redo":
                        new RedoCommand().Run(null, args);
                        break;
                }

                if (ControlProxy != null) // if Refresh isn't done
                {
                    // Reset runs after every button handled here, including ones that only open a
                    // dialog or print.
                    ControlProxy.Reset();
                }

                if (!Suspended)
                    FireViewUpdatedEvent(true);

            }
            else if (args.CommandName == "Selected" && sender is ButtonViewSpec &&
                     ((ButtonViewSpec)sender).BuddyId == GUID)
            {
                ButtonViewSpec menu = (ButtonViewSpec)sender;

                if (menu.Name == "View")
                {
                    // The menu reports the GUID of the chosen item; that item's Name selects the
                    // view.
                    string viewMenuItemGuid = menu.SelectedId;
                    string viewId = SearchManager.Instance.GetGuidById<MenuItemViewSpec>(viewMenuItemGuid, args.Context).Name;

                    switch (viewId)
                    {
                        // Perspective turns orthographic projection off and lighting on; every
                        // axis view below uses orthographic projection without lighting. Setting
                        // InitialView also turns the camera when a control exists.
                        case "Perspective":
                            IsOrtho = false;
                            HasLighting = true;
                            InitialView = StandardView.Perspective;
                            break;

                        case "Top":
                            IsOrtho = true;
                            HasLighting = false;
                            InitialView = StandardView.Top;
                            break;

                        case "Bottom":
                            IsOrtho = true;
                            HasLighting = false;
                            InitialView = StandardView.Bottom;
                            break;

                        case "Front":
                            IsOrtho = true;
                            HasLighting = false;
                            InitialView = StandardView.Front;
                            break;

                        case "Back":
                            IsOrtho = true;
                            HasLighting = false;
                            InitialView = StandardView.Back;
                            break;

                        case "Left":
                            IsOrtho = true;
                            HasLighting = false;
                            InitialView = StandardView.Left;
                            break;

                        case "Right":
                            IsOrtho = true;
                            HasLighting = false;
                            InitialView = StandardView.Right;
                            break;
                    }

                    doLayout(args.Context);
                    doLayout(args.Context);

                    if (ControlProxy != null) // if Refresh isn't done
                    {
                        ControlProxy.Reset();
                    }

                    if (!Suspended)
                        FireViewUpdatedEvent(true);


                }
            }
            else if (args.CommandName == "DoubleClicked" && args.Data.ContainsKey("X") && args.Data.ContainsKey("Y") && args.Data.ContainsKey("Location") && args.Data.ContainsKey("WasMoving") && !(bool)args.Data["WasMoving"])
            {
                // A double-click without movement opens the property editor for the geometry under
                // the cursor, chosen as for a single click: the first selectable visible hit,
                // otherwise the last other geometry hit.
                CBPair<IGeometryComm, Vec3<double>> retValue = new CBPair<IGeometryComm, Vec3<double>>(null, new Vec3<double>());
                CBPair<IGeometryComm, Vec3<double>> candidate = new CBPair<IGeometryComm, Vec3<double>>(null, new Vec3<double>());
                CBPair<IGeometryComm, Vec3<double>> fallback = new CBPair<IGeometryComm, Vec3<double>>(null, new Vec3<double>());

                List<int> loc = new List<int> { ((int)args.Data["X"]), ((int)args.Data["Y"]) };
                List<KeyValuePair<string, Vec3<double>>> KeyValueList = null;

                KeyValueList = GetIntersections(loc[0], loc[1]);

                if (KeyValueList != null)
                {
                    Dictionary<string, IGeometryComm> geometries = new Dictionary<string, IGeometryComm>();
                    // Example: hits A (hidden), B (visible, selectable) and C (visible,
                    // selectable) give candidate B and fallback C, since C arrives after the
                    // candidate is taken.
                    foreach (KeyValuePair<string, Vec3<double>> KeyValPair in KeyValueList)
                    {
                        // Hit keys for child parts carry a Child: prefix; removing it yields the
                        // GUID that PathComm resolves. Hits that are not geometry are skipped.
                        var geomGuid = KeyValPair.Key.Replace("Child:", "");
                        ICommBase commBase = PathComm.GetFromGUID(geomGuid, args.Context);
                        if (!(commBase is IGeometryComm))
                            continue;

                        var geom = geometries[geomGuid] = (IGeometryComm)commBase;
                        if (isLikelyCandidate(geom) && candidate.First == null)
                        {
                            candidate.First = geom;
                            candidate.Second = KeyValPair.Value;
                        }
                        else
                        {
                            fallback.First = geom;
                            fallback.Second = KeyValPair.Value;
                        }
                    }

                    if (candidate.First != null)
                        retValue = candidate;
                    else if (fallback.First != null)
                        retValue = fallback;
                }

                if (retValue.First != null)
                {
                    // Casts the current root document to a geometry document; the editor is opened
                    // by the application's graphics engine object.
                    IGeometryDocument geometryDocument = (IGeometryDocument)args.Context.CurrentRootDocument;
                    // Open Property editor
                    ((GraphicsComm)args.Context.CurrentApplication["GraphicsEngine"]).OpenEditor(geometryDocument, retValue.First, args.Context);
                }
            }
            else 
            {
                if (args.CommandName == "Pressed" && sender is ButtonViewSpec &&
                        ((ButtonViewSpec)sender).BuddyId == GUID)
                {
                    // Button presses for this viewport that the button branch above did not take,
                    // because of suspension or no control, end here instead of reaching the base
                    // handler.
                    return;

                }
                else if (!Suspended && args.CommandName == "MouseAction" && sender == this && (MouseActions)args.Data["MouseType"] != MouseActions.Move &&
                                               (MouseActions)args.Data["MouseType"] != MouseActions.WheelUp &&
                                               (MouseActions)args.Data["MouseType"] != MouseActions.WheelDown &&
                                               (MouseActions)args.Data["MouseType"] != MouseActions.X1Release &&
                                               (MouseActions)args.Data["MouseType"] != MouseActions.X2Release &&
                                               (MouseActions)args.Data["MouseType"] != MouseActions.Leave)
                {

                    // Set only for MoveDown: a drag in progress skips every hit test below and
                    // ends at the null-hit return.
                    bool mouseAction = false;
                    // Any button down records this viewport as LastPressed, arms the line-mode
                    // click flag and gives the engine a new UndoReduOperation as its
                    // DragOperation.
                    if ((MouseActions)args.Data["MouseType"] == MouseActions.LeftDown ||
                        (MouseActions)args.Data["MouseType"] == MouseActions.MiddleDown ||
                        (MouseActions)args.Data["MouseType"] == MouseActions.RightDown ||
                        (MouseActions)args.Data["MouseType"] == MouseActions.X1Down ||
                        (MouseActions)args.Data["MouseType"] == MouseActions.X2Down)
                    {
                        m_isObjectSelected = true;
                        s_lastPressed = new WeakReference<GraphicsViewportViewSpec>(this);
                        ((GraphicsComm)args.Context.CurrentApplication["GraphicsEngine"]).DragOperation = new UndoReduOperation();
                    }

                    {
                        // MoveDown marks a drag in progress. Hit testing is skipped for it. Only
                        // the first MoveDown of a drag (WasMoving false) clears the selection
                        // when Ctrl is held and announces that movement has started.
                        if ((MouseActions)args.Data["MouseType"] == MouseActions.MoveDown)
                        {
                            mouseAction = true;
                            if (!(bool)args.Data["WasMoving"])
                            {
                                // Clear ALL
                                if (args.Data.ContainsKey("CtrlPressed"))
                                    FireClearSelection(true);
                                FireSendMouseMovingStartedEvent(true);
                            }


                        }
                        else if ((MouseActions)args.Data["MouseType"] == MouseActions.LeftRelease ||
                                 (MouseActions)args.Data["MouseType"] == MouseActions.RightRelease)
                        {
                            // A release that ends a drag (WasMoving) tells listeners the move
                            // ended; the engine's DragOperation is cleared on every left or right
                            // release.
                            if ((bool)args.Data["WasMoving"])
                                FireSendMouseReleaseEvent(true);
                            ((GraphicsComm)args.Context.CurrentApplication["GraphicsEngine"]).DragOperation = null;
                        }
                    }

                    // Ctrl on this action arms box selection; the flag is recomputed on every
                    // mouse action.
                    if (args.Data.ContainsKey("CtrlPressed"))
                    {
                        // Rubber Band selection
                        m_doRubberBand = true;
                    }
                    else
                        m_doRubberBand = false;

                    List<KeyValuePair<string, Vec3<double>>> KeyValueList = null;

                    // retValue ends as the chosen hit; candidate holds the first selectable
                    // visible geometry and fallback the last other geometry.
                    CBPair<IGeometryComm, Vec3<double>> retValue = new CBPair<IGeometryComm, Vec3<double>>(null, new Vec3<double>());
                    CBPair<IGeometryComm, Vec3<double>> candidate = new CBPair<IGeometryComm, Vec3<double>>(null, new Vec3<double>());
                    CBPair<IGeometryComm, Vec3<double>> fallback = new CBPair<IGeometryComm, Vec3<double>>(null, new Vec3<double>());
                    // First find if there's something to select
                    if (!mouseAction)
                    {
                        // Needs both the press and the current position; without them no hit test
                        // runs and the handler returns at the null-hit check.
                        if (args.Data.ContainsKey("MouseX") && args.Data.ContainsKey("MouseY") &&
                            args.Data.ContainsKey("MouseLocationStartX") && args.Data.ContainsKey("MouseLocationStartY"))
                        {
                            List<int> locStart = new List<int> { ((int)args.Data["MouseLocationStartX"]), ((int)args.Data["MouseLocationStartY"]) };
                            List<int> loc = new List<int> { ((int)args.Data["MouseX"]), ((int)args.Data["MouseY"])};
                            // The same press and current point count as a click and are hit-tested
                            // at that pixel; otherwise Ctrl gives a box selection and line mode a
                            // region test.
                            if (locStart[0] == loc[0] && locStart[1] ==loc[1])
                                KeyValueList = GetIntersections(loc[0], loc[1]);
                            else if (m_doRubberBand)
                            {
                                // Cleared before use, so one drag gives at most one box selection.
                                m_doRubberBand = false;
                                List<string> returnList = GetIntersections(locStart[0], locStart[1], loc[0], loc[1]);

                                if (returnList != null)
                                {
                                    // We have a list of intersections
                                    // We need to figure out which one we want
                                    List<string> listGeomGuids = new List<string>();

                                    foreach (var hitId in returnList)
                                    {
                                        var geomGuid = hitId.Replace("Child:", "");
                                        ICommBase commBase = PathComm.GetFromGUID(geomGuid, args.Context);
                                        if (!(commBase is IGeometryComm))
                                            continue;

                                        IGeometryComm geom = (IGeometryComm)commBase;
                                        // Only selectable visible geometries enter the box list.
                                        if (isLikelyCandidate(geom))
                                            listGeomGuids.Add(geomGuid);
                                    }

                                    if (listGeomGuids.Count > 0)
                                    {
                                        IGeometryDocument geomDoc = (IGeometryDocument)args.Context.CurrentRootDocument;
                                        
                                        GraphicsComm gcomm = ((GraphicsComm)args.Context.CurrentApplication["GraphicsEngine"]);

                                        // Dragging downward (release Y greater than press Y)
                                        // applies containment rules: groups, rack and tile parents
                                        // and duct families are trimmed unless wholly boxed.
                                        // Dragging upward instead pulls in whole duct families.
                                        if (locStart[1] < loc[1])   // Second point has a larger Y than the first
                                        {
                                            // Takes the first GeometryGroupContainer child of the
                                            // document.
                                            IContainerComm groupCont = (IContainerComm)geomDoc.GetCommChildrenByType("GeometryGroupContainer", false)[0];
                                            
                                            List<string> removeObjectsWithinGrp = new List<string>();

                                            try
                                            {
                                                // For each boxed object, every group containing it
                                                // is checked; if any visible member of that group is
                                                // outside the box, all of the group's members are
                                                // queued for removal. Example: group {A, B, C} with
                                                // A and B boxed and C visible outside removes A, B
                                                // and C.
                                                foreach (string currGuid in listGeomGuids)
                                                {
                                                    foreach (IGeometryGroup geomGrp in groupCont)
                                                    {
                                                        if (geomGrp.ContainsItem(currGuid))
                                                        {
                                                            bool allVisibleMembersInBox = true;
                                                            List<IGeometryGroup> groupChildren = geomGrp.GetAllItems();
                                                            foreach (IGeometryGroup child in groupChildren)
                                                            {
                                                                var childGeom = geomDoc.FindObject<IGeometryComm>(child.DataPath.Value, args.Context);
                                                                // Hidden members never count against a group, so a
                                                                // group whose only outside members are invisible is
                                                                // kept.
                                                                if(childGeom.IsGeometryVisible)
                                                                if (!listGeomGuids.Contains(child.DataPath.Value))
                                                                {
                                                                    allVisibleMembersInBox = false;
                                                                    break;
                                                                }
                                                            }
                                                            if (!allVisibleMembersInBox)
                                                            {
                                                                foreach (IGeometryGroup child in groupChildren)
                                                                {
                                                                    removeObjectsWithinGrp.Add(child.DataPath.Value);
                                                                }

                                                            }
                                                        }
                                                    }
                                                }
                                            }
                                            catch (Exception)
                                            {
                                                // Any exception during the group scan shows a
                                                // message and abandons the box selection before the
                                                // old selection is cleared, so the previous
                                                // selection stays.
                                                DaylightMessageBox.Show("Too many items are selected.\nSelect fewer items and try again.");
                                                return;
                                            }
                                            foreach (string item in removeObjectsWithinGrp)
                                                listGeomGuids.Remove(item);

                                            List<string> removeFromListItemsInDontMoveList = new List<string>();

                                            List<string> parentEndPtItemsLeftInList = new List<string>();

                                            foreach (string currGuid in listGeomGuids)
                                            {
                                                IGeometryComm geom = geomDoc.FindObject<IGeometryComm>(currGuid, args.Context);
                                                

                                                // Rack and tile objects are judged by their geometry
                                                // parent: when every child of that parent is boxed
                                                // the set stays; otherwise, outside Perspective, all
                                                // of that parent's children are dropped.
                                                if (geom.Type == "Rack" || geom.Type == "Tile")
                                                {
                                                    // get overall children, should treat the parent children as a whole -- it the 
                                                    //   whole is in the list then keep it
                                                    var children4Parent = (geom.GetGeometryParent(args.Context)).GetAllGeometryChildren(args.Context);

                                                    bool removeParentItem = true;
                                                    foreach (IGeometryComm child in children4Parent)
                                                    {
                                                        if (!(listGeomGuids.Contains(child.GUID)))
                                                        {
                                                            removeParentItem = false;
                                                            break;
                                                        }
                                                    }

                                                    if (!(m_initialView == StandardView.Perspective || removeParentItem == true))
                                                    {
                                                        // !perspective and can't remove parent 
                                                        // therefore, remove all children in parent list that have the same parent
                                                        foreach (IGeometryComm child in children4Parent)
                                                        {
                                                            removeFromListItemsInDontMoveList.Add(child.GUID);
                                                        }

                                                    }
                                                }
                                                else if (geom.Type == "NewDuct" || geom.Type == "Diffuser")
                                                {
                                                    // For ducts and diffusers the end parent is found
                                                    // first; the family counts as wholly boxed only if
                                                    // that parent and all its children are in the list.
                                                    IGeometryComm parent = getObjectEndGeometryParent(geom, args.Context);
                                                    var children4Parent = parent.GetAllGeometryChildren(args.Context);
                                                    bool removeParentItem = true;
                                                    if (!listGeomGuids.Contains(parent.GUID))
                                                    {
                                                        removeParentItem = false;
                                                    }

                                                    if (removeParentItem)
                                                    {
                                                        
                                                        foreach (IGeometryComm child in children4Parent)
                                                        {
                                                            if (!listGeomGuids.Contains(child.GUID))
                                                            {
                                                                removeParentItem = false;
                                                                // Outside perspective, only the duct itself is marked here. The sibling
                                                                // loop stops at the first sibling outside the box.
                                                                if (m_initialView != StandardView.Perspective)
                                                                    removeFromListItemsInDontMoveList.Add(geom.GUID) ;
                                                                break;
                                                            }
                                                        }
                                                    }
                                                    
                                                    if (m_initialView != StandardView.Perspective)
                                                    {
                                                        if (!removeParentItem)
                                                        {
                                                             // !perspective and can't remove parent 
                                                            // therefore, remove all children in parent list that have the same parent
                                                            foreach (IGeometryComm child in children4Parent)
                                                            {
                                                                removeFromListItemsInDontMoveList.Add(child.GUID);// remove the child
                                                            }
                                                        }
                                                    }

                                                    else // m_initialView == StandardView.Perspective
                                                    {
                                                        // In Perspective a partly boxed duct family is
                                                        // completed instead: the parent and any missing
                                                        // children are queued to be added.
                                                        if (!((listGeomGuids).Contains(parent.GUID)))
                                                        {
                                                            parentEndPtItemsLeftInList.Add(parent.GUID);
                                                        }

                                                        foreach (IGeometryComm child in children4Parent)
                                                        {
                                                            if (!listGeomGuids.Contains(child.GUID)) 
                                                            {
                                                                parentEndPtItemsLeftInList.Add(child.GUID);
                                                            }
                                                        }

                                                    }
                                                }
                                            }
                                            // Additions are applied before removals, so an item
                                            // both queued and marked for removal has its first
                                            // occurrence removed.
                                            foreach (string lookAtItem in parentEndPtItemsLeftInList)
                                            {
                                                listGeomGuids.Add(lookAtItem);
                                            }

                                            foreach (string item in removeFromListItemsInDontMoveList)
                                                listGeomGuids.Remove(item);
                                        }
                                        else
                                        {
                                            // For ducts, also select the rest of their end parent and its children
                                            List<string> ductFamilyItemsToAdd = new List<string>();
                                            // Upward drag: each boxed NewDuct brings in its end
                                            // parent and that parent's children not already
                                            // listed; diffusers are not expanded here.
                                            foreach(string currGuid in listGeomGuids)
                                            {
                                                IGeometryComm currGeom = geomDoc.FindObject<IGeometryComm>(currGuid, args.Context);
                                                if(currGeom.Type =="NewDuct")
                                                {
                                                    IGeometryComm parent = getObjectEndGeometryParent(currGeom, args.Context);
                                                    var children4Parent = parent.GetAllGeometryChildren(args.Context);

                                                    foreach(IGeometryComm comm in children4Parent)
                                                    {
                                                        if (!listGeomGuids.Contains(comm.GUID)) 
                                                        ductFamilyItemsToAdd.Add(comm.GUID);
                                                    }

                                                    if(!listGeomGuids.Contains(parent.GUID))
                                                        ductFamilyItemsToAdd.Add(parent.GUID);
                                                }
                                            }
                                            foreach (string item in ductFamilyItemsToAdd)
                                                 listGeomGuids.Add(item);
                                        }


                                        // The old selection in the engine's selection group is
                                        // cleared before the new set is sent, and stays cleared
                                        // when filtering emptied the list.
                                        geomDoc.RemoveSelections(gcomm.SelectionName, args.Context);

                                        if (listGeomGuids.Count > 0)
                                        {
                                            // The new selection action
                                            FireSelectMultipleGraphicsObject(listGeomGuids, true);
                                            // Derived classes can react to a box selection through
                                            // this hook, which does nothing here.
                                            FireObjectSelectedByBoxSelection(args.Context);
                                        }
                                    }
                                }
                            }
                            else if (IsLineModeOn)
                            {
                                m_isLineModeOn = false;

                                // Line mode is switched off first; the region result is not used.
                                GetIntersections(loc[0], loc[1], loc[0], loc[1]);
                            }
                        }
                    }
                    // Only click-style hits reach here, since box selection, region tests and
                    // moves leave KeyValueList null.
                    if (KeyValueList != null)
                    { 
                        List<int> loc = new List<int> { ((int)args.Data["MouseLocationStartX"]), ((int)args.Data["MouseLocationStartY"]) };
                        List<int> tempList = new List<int> { ((int)args.Data["MouseX"]), ((int)args.Data["MouseY"]) };
                        // Line mode takes the click on the button down, where m_isObjectSelected
                        // was just set; clearing it stops the release from recording the same pick
                        // again.
                        if (IsLineModeOn && m_isObjectSelected)
                        {
                            m_isObjectSelected = false;
                            var lineGeometries = new Dictionary<string, IGeometryComm>();
                            foreach (KeyValuePair<string, Vec3<double>> KeyValPair in KeyValueList)
                            {
                                var geomGuid = KeyValPair.Key.Replace("Child:", "");
                                ICommBase commBase = PathComm.GetFromGUID(geomGuid, args.Context);
                                if (!(commBase is IGeometryComm))
                                    continue;

                                var geom = lineGeometries[geomGuid] = (IGeometryComm)commBase;
                                if (isLikelyCandidate(geom) && candidate.First == null)
                                {
                                    candidate.First = geom;
                                    candidate.Second = KeyValPair.Value;
                                }
                                else
                                {
                                    fallback.First = geom;
                                    fallback.Second = KeyValPair.Value;
                                }
                            }
                            if (candidate.First != null)
                            {
                                // Only candidates whose Name contains one of these fragments take
                                // part in line drawing; others are handled as an ordinary click.
                                if (candidate.First.Name.Contains("Chiller") || candidate.First.Name.Contains("Pump") || candidate.First.Name.Contains("CoolingTower") || candidate.First.Name.Contains("CRAC"))
                                {
                                    var firstObject = candidate.First;
                                    var geomBB = firstObject.GetBounds(args.Context);
 
                                    List<DoubleTriple> midPoints = new List<DoubleTriple>();
                                    
                                    
                                    
                                    // First pick: both are unset, so FirstGeom is taken and, by
                                    // the next test, SecondGeom too; a later pick replaces only
                                    // SecondGeom.
                                    if(FirstGeom==null && SecondGeom ==null)
                                    {
                                        FirstGeom = firstObject;
                                    }
                                    
                                    if (FirstGeom!=null)
                                    {
                                        SecondGeom = firstObject;
                                    }
                                    
                                    {
                                        // MNP.1
                                        DoubleTriple bbMid1 = new DoubleTriple
                                        {
                                            X = geomBB.First.X + (firstObject.Size.X.Value * 0.5), 
                                            Y = geomBB.First.Y + firstObject.Size.Y.Value, 
                                            Z = geomBB.First.Z
                                        };
                                        // MNP.2
                                        DoubleTriple bbMid2 = new DoubleTriple 
                                        {
                                            X = geomBB.First.X, 
                                            Y = geomBB.First.Y + firstObject.Size.Y.Value, 
                                            Z = geomBB.First.Z + (firstObject.Size.Z.Value * 0.5)
                                        };
                                        // MNP.3
                                        DoubleTriple bbMid3 = new DoubleTriple
                                        {
                                            X = geomBB.Second.X, 
                                            Y = geomBB.Second.Y, 
                                            Z = geomBB.Second.Z - (firstObject.Size.Z.Value * 0.5)
                                        };
                                        // MNP.4
                                        DoubleTriple bbMid4 = new DoubleTriple
                                        {
                                            X = geomBB.Second.X - (firstObject.Size.X.Value * 0.5), 
                                            Y = geomBB.Second.Y, 
                                            Z = geomBB.Second.Z
                                        };
                                        
                                        // Four endpoints from the bounds and Size: two from the
                                        // minimum corner raised by the full Y height, two from the
                                        // maximum corner. Example: bounds (0,0,0)-(4,2,6) with
                                        // Size (4,2,6) give (2,2,0), (0,2,3), (4,2,3) and (2,2,6).
                                        midPoints.Add(bbMid1);
                                        midPoints.Add(bbMid2);
                                        midPoints.Add(bbMid3);
                                        midPoints.Add(bbMid4);
                                    }
                                    // calling BBs 
                                    if (FirstBBox.First.X == 0 && FirstBBox.First.Y == 0 && FirstBBox.First.Z == 0 && FirstBBox.Second.X == 0 && FirstBBox.Second.Y == 0 && FirstBBox.Second.Z == 0 &&
                                        SecondBBox.First.X == 0 && SecondBBox.First.Y == 0 && SecondBBox.First.Z == 0 && SecondBBox.Second.X == 0 && SecondBBox.Second.Y == 0 && SecondBBox.Second.Z == 0)
                                    {
                                        // An all-zero pair of boxes is the unset state; the first
                                        // pick copies its bounds into FirstBBox, and the next test
                                        // then puts the same bounds into SecondBBox.
                                        FirstBBox = geomBB;
                                    }
                                    if (!(FirstBBox.First.X == 0 && FirstBBox.First.Y == 0 && FirstBBox.First.Z == 0) &&
                                        !(FirstBBox.Second.X == 0 && FirstBBox.Second.Y == 0 && FirstBBox.Second.Z == 0))
                                        SecondBBox = geomBB;

                                    // calling object midpoints list
                                    if ((FirstObjectMidPoints == null || FirstObjectMidPoints.Count ==0) && (SecondObjectMidPoints == null || SecondObjectMidPoints.Count == 0))
                                    {
                                        // Midpoints follow the same pattern: the first pick makes
                                        // both properties refer to one list.
                                        FirstObjectMidPoints = midPoints;
                                    }
                                    if (FirstObjectMidPoints != null)
                                    {
                                        SecondObjectMidPoints = midPoints;
                                    }
                                    // Reference comparison: on the first pick both name the same
                                    // list, so nothing is drawn; the second pick gives
                                    // SecondObjectMidPoints a new list, and a path from the first
                                    // object to the second is created.
                                    if (FirstObjectMidPoints != SecondObjectMidPoints)
                                    {
                                        CanvasLineManager.Instance.CreateLinePath(FirstObjectMidPoints, SecondObjectMidPoints, FirstBBox, SecondBBox, FirstGeom, SecondGeom, args.Context, true);
                                    
                                        // After drawing, the boxes are zeroed in place and the
                                        // midpoint lists emptied, which the tests above read as
                                        // unset, so the next pick starts a new pair.
                                        m_firstBBox.First.X  = 0;
                                        m_firstBBox.First.Y = 0;
                                    
                                        m_firstBBox.First.Z = 0;
                                        m_firstBBox.Second.X = 0;
                                        m_firstBBox.Second.Y = 0;
                                        m_firstBBox.Second.Z = 0;
                                        m_secondBBox.First.X = 0;
                                        m_secondBBox.First.Y = 0;
                                        m_secondBBox.First.Z = 0;
                                        m_secondBBox.Second.X = 0;
                                        m_secondBBox.Second.Y = 0;
                                        m_secondBBox.Second.Z = 0;
                                        FirstObjectMidPoints.Clear();
                                        SecondObjectMidPoints.Clear();
                                        FirstGeom = null;
                                        SecondGeom = null;
                                    }
                                }
                            }
                        }
                        // Ordinary pick for every click, including those line mode used; a
                        // candidate already set by the line-mode loop is kept.
                        var geometries = new Dictionary<string, IGeometryComm>();
                        foreach (KeyValuePair<string, Vec3<double>> KeyValPair in KeyValueList)
                        {
                            var geomGuid = KeyValPair.Key.Replace("Child:", "");
                            ICommBase commBase = PathComm.GetFromGUID(geomGuid, args.Context);
                            if (!(commBase is IGeometryComm))
                                continue;

                            var geom = geometries[geomGuid] = (IGeometryComm)commBase;
                            if (isLikelyCandidate(geom) && candidate.First == null)
                            {
                                candidate.First = geom;
                                candidate.Second = KeyValPair.Value;
                            }
                            else
                            {
                                fallback.First = geom;
                                fallback.Second = KeyValPair.Value;
                            }
                        }

                        if (candidate.First != null)
                            retValue = candidate;
                        else if (fallback.First != null)
                            retValue = fallback;
                    }
                    // Nothing was hit, or hit testing was skipped, so no selection work is done.
                    if (retValue.First == null)
                        return;

                    Vec3<double> pos = retValue.Second;

                    // The hit point is stored on the geometry, and the geometry becomes the
                    // engine's Tag, on every action that reaches here, button down included.
                    retValue.First.CurrentClickedPosition = new CBTriplet<double, double, double>(pos.X, pos.Y, pos.Z);

                    ((GraphicsComm)args.Context.CurrentApplication["GraphicsEngine"]).Tag = retValue.First;

                    IRootDocumentComm geometryDocument = args.Context.CurrentRootDocument;
                    if (geometryDocument == null && args.Context.CurrentDocument is IGeometryDocument)
                        geometryDocument = args.Context.CurrentRootDocument;

                    if (geometryDocument is IGeometryDocument)
                    {
                        ((IGeometryDocument)geometryDocument).GetIsSelected(retValue.First, "Graphics", args.Context);
                    }

                    // A left click without movement: objects that cannot be selected clear the
                    // selection; Shift adds, Ctrl toggles, and no modifier replaces. The engine
                    // then raises its clicked notification.
                    if ((MouseActions)args.Data["MouseType"] == MouseActions.LeftRelease && !(bool)args.Data["WasMoving"])
                    {
                        if (!retValue.First.CanBeSelectedInViewer)
                        {
                            FireDeselectGraphicsObject("", true);
                        }
                        else if (args.Data.ContainsKey("ShiftPressed"))
                        {
                            FireSelectAddGraphicsObject(retValue.First.GUID, true);
                        }
                        else if (args.Data.ContainsKey("CtrlPressed"))
                        {
                            FireSelectToggleGraphicsObject(retValue.First.GUID, true);
                        }
                        else
                        {
                            FireSelectGraphicsObject(retValue.First.GUID, true);
                        }
                        
                        ((GraphicsComm)args.Context.CurrentApplication["GraphicsEngine"]).RaiseGeometryClicked(retValue.First);
                    }
                    else if ((MouseActions)args.Data["MouseType"] == MouseActions.RightRelease && !(bool)args.Data["WasMoving"])
                    {
                        if (!retValue.First.CanBeSelectedInViewer)
                        {
                            FireDeselectGraphicsObject("", true);
                        }
                        else
                        {
                            // Right click keeps a multi-selection: when the group's selection
                            // holds exactly one item it is replaced by the clicked object,
                            // otherwise the object is added.
                            String selectionGroup = (args.Data.ContainsKey("SelectionGroup")) ? (String)args.Data["SelectionGroup"] : "Graphics";
                            var selctionList = ((IGeometryDocument)args.Context.CurrentApplication.Session.CurrentContext.CurrentRootDocument)
                                                            .GetSelection(selectionGroup, true, args.Context);

                            if (selctionList != null)
                            {
                                if (selctionList.GetCommChildren<ISelectionComm>(false).Count == 1)
                                    FireSelectGraphicsObject(retValue.First.GUID, true);
                                else
                                    FireSelectAddGraphicsObject(retValue.First.GUID, true);
                            }
                        }

                        // Picks what the task menu acts on from the current selection; an empty
                        // result falls back to the clicked object.
                        string guid = getSelectedGuid(retValue.First.GUID, args.Context);

                        if (guid == "")
                            guid = retValue.First.GUID;

                        // Screen coordinates, not viewport ones, place the task menu.
                        FireShowObjectTasks(this, guid, new CBPair<double, double>((int)args.Data["ScreenMouseX"], (int)args.Data["ScreenMouseY"]), true);
                    }
                    // On button down over an object with a transform, a Room clears the selection
                    // and any other object goes to the dynamic-select hook.
                    if (((MouseActions)args.Data["MouseType"] == MouseActions.LeftDown ||
                    (MouseActions)args.Data["MouseType"] == MouseActions.MiddleDown ||
                    (MouseActions)args.Data["MouseType"] == MouseActions.RightDown ||
                    (MouseActions)args.Data["MouseType"] == MouseActions.X1Down ||
                    (MouseActions)args.Data["MouseType"] == MouseActions.X2Down) && retValue.First.Transform != null)
                    {
                        if(retValue.First.Type != "Room")
                        FireObjectSelectDynamically(retValue, args.Context);
                        else
                        FireClearSelection(true);
                    }
                    
                }
                else if (args.CommandName == "InvalidateGraphicsView" && args.Data.ContainsKey("Id"))
                {
                    // An empty Id addresses every viewport; other Ids must equal this GUID, and
                    // requests for other viewports go to the base handler.
                    if (((string)args.Data["Id"]).Length == 0 || (string)args.Data["Id"] == GUID)
                    {
                        IRootDocumentComm geomDoc = args.Context.CurrentRootDocument;

                        if (geomDoc != null)
                        {
                            // The viewport is bound to the current document, as when it is ready.
                            DataPath = geomDoc.GUID;
                            // A different engine is assigned; the same engine is re-initialized on
                            // the control instead. Without a document the engine is dropped.
                            if (Engine != ((IEngineHolder)(IGeometryDocument)geomDoc).GraphicsEngine)
                                Engine = ((IEngineHolder)(IGeometryDocument)geomDoc).GraphicsEngine;
                            else if (Engine != null && ControlProxy is Interfaces.IGraphicsViewport)
                            {
                                ((Interfaces.IGraphicsViewport)ControlProxy).InitializeEngine();
                            }
                        }
                        else
                        {
                            if (Engine != null)
                            {
                                Engine = null;
                            }

                        }

                        RefreshValues(args.Context, true);
                        PerformLayout(args.Context, true);
                    }
                    else
                    {
                        base.HandleCommandEvent(sender, args);
                    }
                }
                else if (ControlProxy != null && !Suspended && args.CommandName == "RequestMouseInViewerEvent")
                {
                    // Only while the mouse is over the viewer, and not after its view was closed
                    // out (no control is left to hit). The try block swallows the index
                    // error that an empty hit list would cause, so no event is sent then.
                    if (m_mousePosX != -1 && m_mousePosY != -1)
                    {
                        // The last hit gives the world position sent along with the mouse pixel
                        // position.
                        var KeyValueList = GetIntersections(m_mousePosX, m_mousePosY);
                        if (KeyValueList == null)
                            return;

                        int lastItem = KeyValueList.Count - 1;
                        //Change to N-space
                        try
                        {
                            CBTriplet<double, double, double> mouseData = new CBTriplet<double, double, double>(KeyValueList[lastItem].Value.X, KeyValueList[lastItem].Value.Y, KeyValueList[lastItem].Value.Z);
                            FireSendMouseInViewerEvent(m_mousePosX, m_mousePosY, mouseData.First, mouseData.Second, mouseData.Third, true);
                        }
                        catch (Exception)
                        {
                        }
                    }
                }

                else if (args.CommandName == "InvalidateGraphicsEngine")
                {
                    // Detaches the control from its engine; the spec's own Engine reference is
                    // kept.
                    if (ControlProxy is Interfaces.IGraphicsViewport)
                        ((Interfaces.IGraphicsViewport)ControlProxy).UnhookEngine();
                }
                else if (args.CommandName == "GraphicsDocumentReady")
                {
                    // The document named by Id supplies the engine, and the viewport is bound to
                    // it before refresh and layout.
                    var geometryDocument = (IGeometryDocument)GuidComm.GetComm((string)args.Data["Id"], args.Context);

                    Engine = geometryDocument.GraphicsEngine;
                    DataPath = geometryDocument.GUID;

                    RefreshValues(args.Context, true);
                    PerformLayout(args.Context, true);
                }
                else if (args.CommandName == "ShowNames")
                {
                    ShowObjectTexts = true;

                    RefreshValues(args.Context, true);
                    PerformLayout(args.Context, true);
                }
                else if (args.CommandName == "HideNames")
                {
                    ShowObjectTexts = false;

                    RefreshValues(args.Context, true);
                    PerformLayout(args.Context, true);
                }
                else
                {
                    base.HandleCommandEvent(sender, args);
                }
            }
        }

        /// <summary>
        /// Selection rule shared by click, double-click, box selection and line mode: only
        /// selectable and visible geometry counts as a candidate. Derived viewports can override
        /// it.
        /// </summary>
        protected virtual bool isLikelyCandidate (IGeometryComm geom)
        {
            return geom.CanBeSelectedInViewer && geom.IsGeometryVisible;
        }

        public override void InitializeSpec(ICommContext context, bool recurse)
        {
            // Registers this viewport's GUID under Viewport for each listed data item.
            IDataSystem dataSystem = context.CurrentApplication.GetDataSystem(context);

            dataSystem.AddDataItem("Graphics.EndSuspendAllGraphicsViews", "Viewport", GUID, context);
            dataSystem.AddDataItem("Graphics.InvalidateGraphicsView", "Viewport", GUID, context);
            dataSystem.AddDataItem("Graphics.StartSuspendAllGraphicsViews", "Viewport", GUID, context);
            dataSystem.AddDataItem("DragStarted", "Viewport", GUID, context);
            dataSystem.AddDataItem("DragEnded", "Viewport", GUID, context);
            dataSystem.AddDataItem("SavePicture", "Viewport", GUID, context);
            dataSystem.AddDataItem("KeyStrokeAction", "Viewport", GUID, context);
            dataSystem.AddDataItem("RequestMouseInViewerEvent", "Viewport", GUID, context);
            dataSystem.AddDataItem("InvalidateGraphicsEngine", "Viewport", GUID, context);
            dataSystem.AddDataItem("Graphics.GraphicsDocumentReady", "Viewport", GUID, context);
            dataSystem.AddDataItem("ShowNames", "Viewport", GUID, context);
            dataSystem.AddDataItem("HideNames", "Viewport", GUID, context);

            var preferences = (PreferencesComm)context.CurrentApplication["Preferences"];
            // RangeMin 0 and RangeMax 9 bound the antialiasing preference, and 4 is passed as its
            // value when it is added.
            StateApplierContainer limits = new StateApplierContainer();
            StateApplierProperty minLimit = new StateApplierProperty();
            minLimit.PropertyName = "RangeMin";
            minLimit.PropertyValue = "0";
            limits.Add(minLimit);
            StateApplierProperty maxLimit = new StateApplierProperty();
            maxLimit.PropertyName = "RangeMax";
            maxLimit.PropertyValue = "9";
            limits.Add(maxLimit);

            preferences.AddPreferenceValueWithProperties("Graphics", "Antialiasing Samples", 4, limits, false, context);
            // Reads the preference back into AASamples, whose setter pushes it to the control if
            // present.
            AASamples = preferences.GetPreferenceAsInt("Graphics", "Antialiasing Samples", context);

            preferences.AddPreferenceBooleanValue("Graphics", "Show Object Names", true, false, context);
            ShowObjectTexts = preferences.GetPreferenceAsBool("Graphics", "Show Object Names", context);

            // Base initialization runs last, after the preferences have set the properties.
            base.InitializeSpec(context, recurse);
        }

        #region Command Firer
        /// <summary>
        /// Most Fire methods follow one pattern: a data dictionary, a target built from the event
        /// name in CurrentContext, targeted CommandEventArgs, and FireEvent with the fireEvent
        /// flag. This one sends no data.
        /// </summary>
        public virtual void FireViewUpdatedEvent(bool fireEvent)
        {
            Dictionary<string, object> data = new Dictionary<string, object>();
            string target = buildTarget("ViewUpdated", CurrentContext);
            // Events fired here go to the targets built for their name.
            CommandEventArgs fireMe = new CommandEventArgs("ViewUpdated", target, CurrentContext, data, "", CommandMode.Targeted);

            FireEvent(fireMe, fireEvent);
        }

        /// <summary>
        /// Reports a hit on the ground plane: Y is fixed at 0 and only X and Z come from the
        /// caller.
        /// </summary>
        virtual public void FireYZeroIntersectedEvent(double x, double z, bool fireEvent)
        {
            Dictionary<string, object> data = new Dictionary<string, object>();
            data["PositionX"] = x;
            data["PositionY"] = 0;
            data["PositionZ"] = z;
            string target = buildTarget("YZeroIntersected", CurrentContext);
            CommandEventArgs fireMe = new CommandEventArgs("YZeroIntersected", this, CurrentContext, data, "", CommandMode.Targeted);

            FireEvent(fireMe, fireEvent);
        }

        /// <summary>
        /// Calls to add a new graphics object. This method will be called with the
        /// name of the spec which is in the left hand column.
        /// </summary>
        /// <param name="from">Spec which is requesting the add.</param>
        /// <param name="guid">Guid of the spec to add.</param>
        /// <param name="coordinates">Coordinates for this object.</param>
        virtual public void FireAddNewGraphicsObject(IViewSpec from, string guid, CBTriplet<double, double,double> coordinates, bool fireEvent)
        {
            // Used for drops of specs without a ReferenceTypeId: NewGeometryGuid carries the
            // spec's data path or a dropped GUID, and the position is the hit point.
            Dictionary<string, object> data = new Dictionary<string, object>();
            data["NewFrom"] = from.GUID;
            data["NewGeometryGuid"] = guid;
            data["PositionX"] = coordinates.First;
            data["PositionY"] = coordinates.Second;
            data["PositionZ"] = coordinates.Third;

            string target = buildTarget("AddNewGraphicsObject", CurrentContext);
            CommandEventArgs fireMe = new CommandEventArgs("AddNewGraphicsObject", target, CurrentContext, data, "", CommandMode.Targeted);

            FireEvent(fireMe, fireEvent);
        }

        /// <summary>
        /// Traverse left from The guid in the right hand columns and select the item which is in the left
        /// hand column of the tree.
        /// </summary>
        /// <param name="guid">Guid of the item in the right hand column.</param>
        virtual public void FireSelectGraphicsObject(string guid, bool fireEvent)
        {
            // Replaces the selection with one object; the single-object requests below differ from
            // it only in the command name.
            Dictionary<string, object> data = new Dictionary<string, object>();
            data["SelectedId"] = guid;

            string target = buildTarget("RequestSelectObject", CurrentContext);
            CommandEventArgs fireMe = new CommandEventArgs("RequestSelectObject", target, CurrentContext, data, "", CommandMode.Targeted);

            FireEvent(fireMe, fireEvent);
        }



        virtual public void FireSelectToggleGraphicsObject(string guid, bool fireEvent)
        {
            // Ctrl-click path: asks listeners to flip the object's selected state.
            Dictionary<string, object> data = new Dictionary<string, object>();
            data["SelectedId"] = guid;

            string target = buildTarget("RequestToggleSelectObject", CurrentContext);
            CommandEventArgs fireMe = new CommandEventArgs("RequestToggleSelectObject", target, CurrentContext, data, "", CommandMode.Targeted);

            FireEvent(fireMe, fireEvent);
        }

        /// <summary>
        /// Traverse left from The guid in the right hand columns and select the item which is in the left
        /// hand column of the tree.
        /// </summary>
        /// <param name="guid">Guid of the item in the right hand column.</param>
        /// <param name="fireEvent">True to fire the event.</param>

        virtual public void FireDeselectGraphicsObject(string guid, bool fireEvent)
        {
            // The click handlers pass an empty id here when the hit object cannot be selected.
            Dictionary<string, object> data = new Dictionary<string, object>();
            data["SelectedId"] = guid;

            string target = buildTarget("RequestDeselectObject", CurrentContext);
            CommandEventArgs fireMe = new CommandEventArgs("RequestDeselectObject", target, CurrentContext, data, "", CommandMode.Targeted);

            FireEvent(fireMe, fireEvent);
        }

        /// <summary>
        /// Traverse left from The guid in the right hand columns and select the item which is in the left
        /// hand column of the tree.
        /// </summary>
        /// <param name="guid">Guid of the item in the right hand column.</param>
        virtual public void FireSelectAddGraphicsObject(string guid, bool fireEvent)
        {
            // Shift-click and right-click path: adds the object to the existing selection.
            Dictionary<string, object> data = new Dictionary<string, object>();
            data["SelectedId"] = guid;

            string target = buildTarget("RequestAddSelectObject", CurrentContext);
            CommandEventArgs fireMe = new CommandEventArgs("RequestAddSelectObject", target, CurrentContext, data, "", CommandMode.Targeted);

            FireEvent(fireMe, fireEvent);
        }

        virtual public void FireSelectMultipleGraphicsObject(List<string> guids, bool fireEvent)
        {
            // Sends the whole list under SelectedIds; box selection uses it.
            Dictionary<string, object> data = new Dictionary<string, object>();
            data["SelectedIds"] = guids;

            string target = buildTarget("RequestSelectMultipleObject", CurrentContext);
            CommandEventArgs fireMe = new CommandEventArgs("RequestSelectMultipleObject", target, CurrentContext, data, "", CommandMode.Targeted);

            FireEvent(fireMe, fireEvent);
        }

        virtual public void FireDeselectMultipleGraphicsObject(List<string> guids, bool fireEvent)
        {
            // Same shape as the multiple select, with the deselect command name.
            Dictionary<string, object> data = new Dictionary<string, object>();
            data["SelectedIds"] = guids;

            string target = buildTarget("RequestDeselectMultipleObject", CurrentContext);
            CommandEventArgs fireMe = new CommandEventArgs("RequestDeselectMultipleObject", target, CurrentContext, data, "", CommandMode.Targeted);

            FireEvent(fireMe, fireEvent);
        }

        /// <summary>
        /// Calls to add a new graphics object. This method will be call with a class type. The class type
        /// indicates that a user defined graphics object was dropped.
        /// </summary>
        /// <param name="from">Spec which is requesting the add.</param>
        /// <param name="type">Class type which needs to be created and added to the graphics tree.</param>
        /// <param name="coordinates">Coordinates for this object.</param>
        virtual public void FireAddNewGraphicsObjectFromType(IViewSpec from, string type, CBTriplet<double, double, double> coordinates, bool fireEvent)
        {
            // Type-based add: ReferenceTypeId takes the place of NewGeometryGuid under the same
            // AddNewGraphicsObject command name.
            Dictionary<string, object> data = new Dictionary<string, object>();
            data["NewFrom"] = from.GUID;
            data["ReferenceTypeId"] = type;
            data["PositionX"] = coordinates.First;
            data["PositionY"] = coordinates.Second;
            data["PositionZ"] = coordinates.Third;

            string target = buildTarget("AddNewGraphicsObject", CurrentContext);
            CommandEventArgs fireMe = new CommandEventArgs("AddNewGraphicsObject", target, CurrentContext, data, "", CommandMode.Targeted);

            FireEvent(fireMe, fireEvent);
        }
        
        /// <summary>
        /// Hook called after a box selection is sent; does nothing here.
        /// </summary>
        public virtual void FireObjectSelectedByBoxSelection(ICommContext context)
        {
        }

        /// <summary>
        /// Hook called on button down over a non-Room object with a transform; it receives the
        /// geometry and its hit point and does nothing here.
        /// </summary>
        public virtual void FireObjectSelectDynamically(CBPair<IGeometryComm, Vec3<double>> geometryWithIPoint, ICommContext context)
        {
        }

        virtual public void FireClearSelection(bool fireEvent)
        {
            // FromViewer identifies which viewport asked for the clear.
            Dictionary<string, object> data = new Dictionary<string, object>();
            data["FromViewer"] = GUID;

            string target = buildTarget("RequestClearAllSelection", CurrentContext);
            CommandEventArgs fireMe = new CommandEventArgs("RequestClearAllSelection", target, CurrentContext, data, "", CommandMode.Targeted);

            FireEvent(fireMe, fireEvent);
        }

        virtual public void FireSendMouseMovingStartedEvent(bool fireEvent)
        {
            // Sent on the first MoveDown of a drag.
            Dictionary<string, object> data = new Dictionary<string, object>();
            data["FromViewer"] = GUID;

            string target = buildTarget("SendMouseMovingStarted", CurrentContext);
            CommandEventArgs fireMe = new CommandEventArgs("SendMouseMovingStarted", target, CurrentContext, data, "", CommandMode.Targeted);

            FireEvent(fireMe, fireEvent);
        }

        virtual public void FireSendMouseReleaseEvent(bool fireEvent)
        {
            // Sent on a left or right release that ends a drag.
            Dictionary<string, object> data = new Dictionary<string, object>();
            data["FromViewer"] = GUID;

            string target = buildTarget("SendMouseRelease", CurrentContext);
            CommandEventArgs fireMe = new CommandEventArgs("SendMouseRelease", target, CurrentContext, data, "", CommandMode.Targeted);

            FireEvent(fireMe, fireEvent);
        }

        virtual public void FireSendMouseInViewerEvent(int mouseX, int mouseY, double posX, double posY, double posZ, bool fireEvent)
        {
            // Carries both the pixel position and the world hit point.
            Dictionary<string, object> data = new Dictionary<string, object>();
            data["FromViewer"] = GUID;
            data["MouseX"] = mouseX;
            data["MouseY"] = mouseY;
            data["PositionX"] = posX;
            data["PositionY"] = posY;
            data["PositionZ"] = posZ;


            string target = buildTarget("SendMouseInViewerEvent", CurrentContext);
            CommandEventArgs fireMe = new CommandEventArgs("SendMouseInViewerEvent", target, CurrentContext, data, "", CommandMode.Targeted);

            FireEvent(fireMe, fireEvent);
        }

        public virtual void FireViewerReady(bool fireEvent)
        {
            // Asks for an engine when the control has none; the event is built without an explicit
            // command mode.
            Dictionary<string, object> data = new Dictionary<string, object>();
            data["Id"] = GUID;
            string target = buildTarget("ViewerReadyForEngine", CurrentContext);
            CommandEventArgs fireMe = new CommandEventArgs("ViewerReadyForEngine", target, CurrentContext, data);

            FireEvent(fireMe, fireEvent);
        }

        /// <summary>
        /// The base handler runs first. Move and drag-in-progress then record the position, and
        /// Leave resets it to -1,-1 so RequestMouseInViewerEvent does nothing.
        /// </summary>
        override public void FireMouseAction(MouseActions mouseType, Dictionary<string, object> data, bool fireEvent)
        {
            // The position is recorded after the base class has fired the action.
            base.FireMouseAction(mouseType, data, fireEvent);

            switch (mouseType)
            {
                case MouseActions.Move:
                case MouseActions.MoveDown:
                    m_mousePosX = (int)data["X"];
                    m_mousePosY = (int)data["Y"];
                    break;

                case MouseActions.Leave:
                    m_mousePosX = m_mousePosY = -1;
                    break;

                default:
                    break;
            }

        }
        #endregion

        /// <summary>
        /// Only a visible viewport that is not closing and not in a suspended tree checks the
        /// engine; the base refresh runs in every case.
        /// </summary>
        public override void RefreshValues(ICommContext context, bool recurse)
        {
            //Don't choose not to make the call if we are suspended.  There could be only 
            //a suspended parent that doesn't pass the notification along, or the suspended
            //parents part of the legacy suspend mode, and you still want the window to update
            //if it's showable.  In either event we need to perform this count to allow the
            //window to show up if it decides to show up.
            if (IsClosingOut == false && IsSuspended(context) == false) //Is not part of a suspended tree
            {
                if (Visible)  // And the objects showing
                {
                    // A control without an engine gets this spec's engine if known, or else the
                    // viewer-ready event asks for one.
                    if ((ControlProxy is IGraphicsViewport) && ((IGraphicsViewport)ControlProxy).Engine == null) // and the viewport has no engine yet
                    {
                        if (Engine != null)
                            ((IGraphicsViewport)ControlProxy).Engine = Engine; // hand over the engine we already have
                        else
                            FireViewerReady(true); //otherwise we tell the document to look for an engine
                    }
                }
            }

            base.RefreshValues(context, recurse);
        }

        /// <summary>
        /// Chooses the GUID the right-click task menu targets from the Graphics selections; an
        /// object inside a geometry group counts as that group. One group alone returns the group,
        /// one object returns that object. Several objects under one rack parent or one tile parent
        /// return that parent; only ducts and diffusers return the clicked GUID; other mixes create
        /// a MultiselectionComm tagged with the clicked GUID.
        /// </summary>
        private string getSelectedGuid(string guid, ICommContext context)
        {

            string groupGuid = "";

            HashSet<IGeometryGroup> selectedGroups = new HashSet<IGeometryGroup>();
            HashSet<IGeometryComm> selectedObjects = new HashSet<IGeometryComm>();

            IRootDocumentComm doc = context.CurrentRootDocument;

            var selections = doc.GetSelections("Graphics", context);

            // As in box selection, takes the first group container of the document.
            IContainerComm groupCont = (IContainerComm)doc.GetCommChildrenByType("GeometryGroupContainer", false)[0];

            if (groupCont.Count > 0)
            {
                foreach (string key in selections.Keys)
                {


                    foreach (IDocumentComm comm in selections[key])
                    {
                        IGeometryGroup geomGrp = null;
                        foreach (IGeometryGroup child in groupCont)
                        {
                            // An object is charged to the first group that contains it and is then
                            // not counted as an object.
                            if (child.ContainsItem(comm.GUID))
                            {
                                geomGrp = child;
                                break;
                            }
                        }

                        if (geomGrp != null)
                        {
                            selectedGroups.Add(geomGrp);
                            continue;
                        }

                        // When groups exist, selected items outside any group are cast to geometry
                        // directly.
                        selectedObjects.Add((IGeometryComm)comm);
                    }

                }
            }
            else
            {
                foreach (var key in selections.Keys)
                {
                    foreach (var documentComm in selections[key])
                    {
                        if (documentComm is IGeometryComm)
                            selectedObjects.Add((IGeometryComm)documentComm);
                    }
                }
            }

            if (selectedGroups.Count == 1 && selectedObjects.Count == 0)
                return ((IGeometryComm)selectedGroups.First()).GUID;
            else if (selectedGroups.Count == 0 && selectedObjects.Count == 1)
                return selectedObjects.First().GUID;

            else if (selectedObjects.Count > 0 && selectedGroups.Count == 0)
            {
                HashSet<string> racks = new HashSet<string>();
                HashSet<string> tiles = new HashSet<string>();
                HashSet<string> ducts = new HashSet<string>();
                HashSet<string> other = new HashSet<string>();

                foreach (IGeometryComm sObj in selectedObjects)
                {
                    // Racks and tiles are keyed by their GeometryParent, so two racks with one
                    // parent count once. Example: racks R1 and R2 both under P give racks = {P},
                    // and the method returns P.
                    if (sObj.Type == "Rack")
                        racks.Add(sObj.GeometryParent);
                    else if (sObj.Type == "Tile")
                        tiles.Add(sObj.GeometryParent);
                    else if (sObj.Type == "NewDuct" || sObj.Type == "Diffuser")
                        ducts.Add(sObj.GUID);
                    else
                        other.Add(sObj.GUID);
                }

                if (racks.Count == 1 && tiles.Count == 0 && ducts.Count == 0 && other.Count == 0)
                    return racks.First();
                else if (racks.Count == 0 && tiles.Count == 1 && ducts.Count == 0 && other.Count == 0)
                    return tiles.First();
                else if (racks.Count == 0 && tiles.Count == 0 && ducts.Count >= 1 && other.Count == 0)
                {
                    // With only ducts and diffusers selected, the clicked GUID is returned as is.
                    return guid;
                }
                else if (racks.Count >= 1 || tiles.Count >= 1 || ducts.Count >= 1 ||(other.Count > 1 ))
                    return (new MultiselectionComm() { Tag = guid }).GUID;
            }
            else if (selectedGroups.Count > 0 || selectedObjects.Count > 0)
                return (new MultiselectionComm() { Tag = guid }).GUID;

            // Empty string when nothing is selected; the caller then uses the clicked object's
            // GUID.
            return groupGuid;
        }
        
        /// <summary>
        /// Climbs through parents of ducts and diffusers: a duct or diffuser whose parent is a Room
        /// returns itself, otherwise the climb continues from the parent. Example: duct D1 under
        /// duct D2 under a Room returns D2. For any other type the object's own parent is returned,
        /// so D1 under a non-duct E returns E's parent.
        /// </summary>
        private IGeometryComm getObjectEndGeometryParent(IGeometryComm obj, ICommContext context)
        {
            IGeometryComm returnValue = null;
            if (obj.Type == "NewDuct" || obj.Type == "Diffuser")
            {
                returnValue = obj.GetGeometryParent(context);
                if (returnValue.Type != "Room")
                    return getObjectEndGeometryParent(returnValue, context);
                else
                    return obj;
            }

            return obj.GetGeometryParent(context);
        }

        /// <summary>
        /// IGraphicsViewport members that do nothing on the spec; the InvalidateGraphicsEngine and
        /// InvalidateGraphicsView commands call them on the control instead.
        /// </summary>
        public void UnhookEngine()
        {
        }

        public void InitializeEngine()
        {
        }
    }
}

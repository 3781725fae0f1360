/*
 * Hosts a graphics view control inside a Windows Forms panel and lets callers set rendering
 * options, camera views, image capture, printing and hit queries on it. The panel exists from
 * construction, but the graphics control held in m_container is only created when an engine is
 * assigned and InitializeEngine runs, and UnhookEngine tears it down again. Until then the option
 * and view setters, apart from Suspended, store their value in a field and raise a waiting flag.
 * InitializeEngine then applies the stored value instead of the view spec's default, and
 * UpdateValues carries out any pending home or fit. Handlers on the graphics control are attached
 * and detached in matching pairs, guarded by m_isGraphicsAttached.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;


using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Specs;
using Welvoro.Comm.Gui.WinProxy;
using Welvoro.Comm.Gui.UtilityControls;

using Welvoro.Comm.Graphics;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Graphics.ViewSpecs;
using Welvoro.Graphics.Interfaces;
using System.Drawing.Printing;

namespace Welvoro.Comm.Graphics.WinProxy
{
    /// <summary>
    /// Every cast of m_container to IGraphicsViewControl requires that field to hold either null or
    /// such a control; any other control stored there would make those casts throw.
    /// </summary>
    public class GraphicsViewportWinProxy : WinFormsProxy, IGraphicsViewport
    {
        #region Private Fields
        /// <summary>
        /// Holds the last image taken by CaptureImage or PrintImage; OnPrintPage reads it while
        /// printing, and each path disposes it once used.
        /// </summary>
        private System.Drawing.Image m_screenImage;
        /// <summary>
        /// Backing values for the option properties, returned only while no graphics control
        /// exists; after that the getters read the control itself.
        /// </summary>
        private bool m_isSuspended;
        private bool m_hasLighting;
        private bool m_hasShadows;
        private bool m_showObjectTexts;
        private bool m_scribe;
        private bool m_isOrtho;
        /// <summary>
        /// Waiting flags: true means the matching value was set while m_container was null and must
        /// be applied once the control exists. InitializeEngine consumes the option and view flags,
        /// and UpdateValues consumes the fit and home flags.
        /// </summary>
        private bool m_isWaitingOnFit;
        private bool m_isWaitingOnSetHome;
        private bool m_isWaitingOnSamples;
        private bool m_isWaitingOnOrtho;
        private bool m_isWaitingOnScribe;
        private bool m_isWaitingOnTexts;
        private bool m_isWaitingOnShadows;
        private bool m_isWaitingOnLighting;
        private bool m_isWaitingOnSetView;
        /// <summary>
        /// Sample count reported while no control exists; InitializeEngine replaces it with the
        /// spec's AASamples unless AASamples was set beforehand.
        /// </summary>
        private int m_aaSamples = 2;
        /// <summary>
        /// Used when the control is created only if SetStandardView was called before then;
        /// otherwise the spec's InitialView is applied.
        /// </summary>
        private StandardView m_initialView = StandardView.Top;
        /// <summary>
        /// Engine handed to the graphics control through SetEngine; UnhookEngine sets it back to
        /// null.
        /// </summary>
        private IGraphicsEngineWithEvents m_engine;
        /// <summary>
        /// Outer ExtendedPanel that serves as this proxy's m_control and parents the graphics
        /// control's BaseControl.
        /// </summary>
        private Panel m_panel;
        #endregion

        #region Public Properties
        /// <summary>
        /// Assigning a different engine first unhooks the current one, then stores and initializes
        /// the new one; assigning null only unhooks, which leaves m_engine null. Assigning the same
        /// engine skips the unhook, and InitializeEngine then returns at once if it has already
        /// run.
        /// </summary>
        public IGraphicsEngineWithEvents Engine 
        {
            get
            {
                return m_engine;
            }
            set
            {
                bool hasEngine = value != null;

                if (value != m_engine)
                    this.UnhookEngine();

                if (hasEngine)
                {
                    m_engine = value;
                    this.InitializeEngine();
                }
            }
        }
        /// <summary>
        /// Read-only view of m_isGraphicsAttached, grouped under DEBUG when shown in a property
        /// grid.
        /// </summary>
        [Category("DEBUG"), Description("Debugging information.")]
        public bool IsGraphicsAttached { get { return m_isGraphicsAttached; } }
        #endregion
        #region Private State
        /// <summary>
        /// Set by AttachEvents and cleared by DetachEvents, so handlers are never added or removed
        /// twice in a row.
        /// </summary>
        private bool m_isGraphicsAttached = false;
        /// <summary>
        /// Stops InitializeEngine from running twice. Only UnhookEngine clears it, and only when a
        /// graphics control existed; a run with no engine sets it without creating a control, so
        /// UnhookEngine then leaves it set.
        /// </summary>
        private bool m_hasEngineBeenInitialized = false;
        #endregion

        #region Public Override Properties
        /// <summary>
        /// Reports drag and drop support, but the panel's AllowDrop is only turned on when the spec
        /// enables dropping.
        /// </summary>
        public override bool CanHandleDragAndDrop { get { return true; } }
        /// <summary>
        /// Gets a boolean value indicating if the View receives mouse events.
        /// </summary>
        public override bool HasMouseEvents { get { return true; } }
        /// <summary>
        /// Gets a boolean value indicating if the View receives mouse move events.
        /// </summary>
        public override bool HasMouseMoveEvents { get { return true; } }
        /// <summary>
        /// Gets a boolean value indicating whether a View object typically supports keyboard events.
        /// </summary>
        public override bool HasKeyStrokeEvents { get { return true; } }
        /// <summary>
        /// Gets a boolean value indicating whether a View object can have a label.
        /// </summary>
        public override bool CanHaveLabel { get { return false; } }
        /// <summary>
        /// Gets a boolean value indicating if the View has a visibility property.
        /// </summary>
        public override bool HasVisible { get { return true; } }
        /// <summary>
        /// Gets a value indicating whether the View has a Enabled property.
        /// </summary>
        public override bool HasEnabled { get { return true; } }
        /// <summary>
        /// Gets a boolean value indicating if the View has an expanded property.
        /// </summary>
        public override bool HasExpanded { get { return false; } }
        /// <summary>
        /// Gets a boolean value indicating if the View has a checked property.
        /// </summary>
        public override bool HasChecked { get { return false; } }
        /// <summary>
        /// Gets a boolean value indicating if the View has a select property.
        /// </summary>
        public override bool HasSelected { get { return false; } }
        /// <summary>
        /// Gets a boolean value indicating if the View has a font property.
        /// </summary>
        public override bool HasTextFont { get { return false; } }
        /// <summary>
        /// Gets a boolean value indicating if the View has a text color property.
        /// </summary>
        public override bool HasTextColor { get { return false; } }
        /// <summary>
        /// Unlike the other options, Suspended raises no waiting flag, and InitializeEngine does
        /// not pass m_isSuspended on to a newly created control.
        /// </summary>
        public bool Suspended
        {
            get
            {
                if (m_container == null)
                    return m_isSuspended;
                else
                    return ((IGraphicsViewControl)m_container).SuspendRendering;
            }
            set 
            { m_isSuspended = value;
              if (m_container != null)
                  ((IGraphicsViewControl)m_container).SuspendRendering = value;
            }
        }
        /// <summary>
        /// Pattern shared by the option properties: the getter reads the control when one exists.
        /// The setter always stores the value, then either pushes it to the control and clears the
        /// waiting flag, or raises the flag when there is no control. Example: HasLighting = false
        /// before any engine leaves m_hasLighting false and m_isWaitingOnLighting true, so
        /// InitializeEngine applies false instead of viewSpec.HasLighting.
        /// </summary>
        public bool HasLighting
        {
            get
            {
                if (m_container == null)
                    return m_hasLighting;
                else
                    return ((IGraphicsViewControl)m_container).Lighting;
            }
            set 
            { m_hasLighting = value;
              if (m_container != null)
              {
                  ((IGraphicsViewControl)m_container).Lighting = value;
                  this.m_isWaitingOnLighting = false;
              }
              else
                  this.m_isWaitingOnLighting = true;
            }
        }
        public bool HasShadows 
        {
            get
            {
                if (m_container == null)
                    return m_hasShadows;
                else
                    return ((IGraphicsViewControl)m_container).Shadows;
            }
            set 
            { m_hasShadows = value;
              if (m_container != null)
              { 
                  ((IGraphicsViewControl)m_container).Shadows = value;
                  this.m_isWaitingOnShadows = false;
              }
              else
                  this.m_isWaitingOnShadows = true;
            }
        }
        public bool ShowObjectTexts 
        {
            get
            {
                if (m_container == null)
                    return m_showObjectTexts;
                else
                    return ((IGraphicsViewControl)m_container).ShowText;
            }
            set 
            { m_showObjectTexts = value;
              if (m_container != null)
              {
                  ((IGraphicsViewControl)m_container).ShowText = value;
                  this.m_isWaitingOnTexts = false;
              }
              else
                  this.m_isWaitingOnTexts = true;
            }
        }
        public bool Scribe 
        {
            get
            {
                if (m_container == null)
                    return m_scribe;
                else
                    return ((IGraphicsViewControl)m_container).Scribe;
            }
            set 
            { m_scribe = value;
              if (m_container != null)
              {
                  ((IGraphicsViewControl)m_container).Scribe = value;
                  this.m_isWaitingOnScribe = false;
              }
              else
                  this.m_isWaitingOnScribe = true;
            }
        }
        /// <summary>
        /// With a control present, changing the projection also calls Refresh, which runs the base
        /// refresh and turns the triad on.
        /// </summary>
        public bool IsOrtho 
        {
            get
            {
                if (m_container == null)
                    return m_isOrtho;
                else
                    return ((IGraphicsViewControl)m_container).Ortho;
            }
            set 
            { 
                m_isOrtho = value;
                if (m_container != null)
                {
                    ((IGraphicsViewControl)m_container).Ortho = value;
                    this.m_isWaitingOnOrtho = false;
                    this.Refresh();
                }
                else
                    this.m_isWaitingOnOrtho = true;
            }
        }
        /// <summary>
        /// Samples, like Scribe and ShowObjectTexts, are applied on every InitializeEngine run,
        /// including one that finds an existing control; lighting, shadows and ortho are applied
        /// only when the control is new.
        /// </summary>
        public int AASamples 
        {
            get
            {
                if (this.m_container == null)
                    return m_aaSamples;
                else
                    return ((IGraphicsViewControl)m_container).NumSamples;
            }
            set 
            { 
                m_aaSamples = value;
                if (this.m_container != null)
                {
                    ((IGraphicsViewControl)m_container).NumSamples = value;
                    this.m_isWaitingOnSamples = false;
                }
                else
                    this.m_isWaitingOnSamples = true;
            }
        }
        #endregion

        #region Base Overrides
        /// <summary>
        /// Constructs any windows forms objects that are required for this view object and adds any composite forms/views that
        /// are specified in the view's specification object member.
        /// </summary>
        protected override void constructControls()
        {
            // The panel is created here, but m_container stays null until InitializeEngine creates
            // the graphics control, so until then every option reads and writes its field.
            m_panel = new ExtendedPanel();
            m_control = m_panel;
            m_container = null;

            base.constructControls();
        }
        /// <summary>
        /// Initializes all winForms controls for this view.
        /// </summary>
        protected override void initializeControls()
        {
            base.initializeControls();
            // The cast requires ViewSpec to be a GraphicsViewportViewSpec; any other spec type
            // throws InvalidCastException here.
            GraphicsViewportViewSpec viewSpec = (GraphicsViewportViewSpec)ViewSpec;

            this.m_panel.Dock = DockStyle.Fill;
            // The name embeds the spec name; for example, a spec named Main gives
            // Viewport_Panel_Main.
            this.m_panel.Name = "Viewport_Panel_" + ViewSpec.Name;
            // Have to turn this on for it to work, it will complain if not on.
            if (ViewSpec.DropEnabled)
                this.m_panel.AllowDrop = true;
        }

        /// <summary>
        /// Relays the control's YZeroIntersected coordinates to the spec's event, always passing
        /// true as the third argument.
        /// </summary>
        private void control_YZeroIntersected(double x, double z)
        {
            ((GraphicsViewportViewSpec)this.ViewSpec).FireYZeroIntersectedEvent(x, z, true);
        }

        public override void PostAddControlToParent(IControlProxy parent)
        {
            base.PostAddControlToParent(parent);
        }

        /// <summary>
        /// Mirrors AttachEvents handler for handler. It acts only while handlers are attached and
        /// m_container is still a graphics control, which is why UnhookEngine calls it before
        /// clearing m_container.
        /// </summary>
        public override void DetachEvents(ControlProxyMethods detacher)
        {
            base.DetachEvents(detacher);
            if (this.CanDetach() && m_isGraphicsAttached && m_container is IGraphicsViewControl)
            {
                m_isGraphicsAttached = false;
                m_isActive = false;
                var control = ((IGraphicsViewControl)m_container);
                control.SceneUpdated -= control_SceneUpdated;
                control.YZeroIntersected -= control_YZeroIntersected;
                // MouseEnter, MouseHover and MouseLeave appear both in this block and the next, so
                // with both properties true each is removed twice, matching the two subscriptions
                // made in AttachEvents.
                if (this.HasMouseEvents)
                {
                    control.BaseControl.MouseDown -= control_MouseDown;
                    control.BaseControl.MouseUp -= control_MouseUp;
                    control.BaseControl.MouseWheel -= control_MouseWheel;
                    control.BaseControl.MouseEnter -= control_MouseEnter;
                    control.BaseControl.MouseHover -= control_MouseHover;
                    control.BaseControl.MouseLeave -= control_MouseLeave;
                    control.BaseControl.MouseDoubleClick -= control_MouseDoubleClick;
                }
                if (this.HasMouseMoveEvents)
                {
                    control.BaseControl.MouseEnter -= control_MouseEnter;
                    control.BaseControl.MouseHover -= control_MouseHover;
                    control.BaseControl.MouseLeave -= control_MouseLeave;
                    control.BaseControl.MouseMove -= control_MouseMove;
                }
                if (this.HasKeyStrokeEvents)
                {
                    control.BaseControl.KeyDown -= control_KeyDown;
                    control.BaseControl.KeyUp -= control_KeyUp;
                    control.BaseControl.KeyPress -= control_KeyPress;
                }
            }
        }
        /// <summary>
        /// While no graphics control exists only the base attach runs, and m_isGraphicsAttached
        /// stays false so a later call can still subscribe the handlers.
        /// </summary>
        public override void AttachEvents(ControlProxyMethods attacher)
        {
            base.AttachEvents(attacher);
            if (this.CanAttach() && !m_isGraphicsAttached && m_container is IGraphicsViewControl)
            {
                m_isGraphicsAttached = true;
                m_isActive = true;
                var control = ((IGraphicsViewControl)m_container);
                control.SceneUpdated += control_SceneUpdated;
                control.YZeroIntersected += control_YZeroIntersected;
                if (this.HasMouseEvents)
                {
                    control.BaseControl.MouseDown += control_MouseDown;
                    control.BaseControl.MouseUp += control_MouseUp;
                    control.BaseControl.MouseWheel += control_MouseWheel;
                    control.BaseControl.MouseEnter += control_MouseEnter;
                    control.BaseControl.MouseHover += control_MouseHover;
                    control.BaseControl.MouseLeave += control_MouseLeave;
                    control.BaseControl.MouseDoubleClick += control_MouseDoubleClick;
                }
                if (this.HasMouseMoveEvents)
                {
                    control.BaseControl.MouseEnter += control_MouseEnter;
                    control.BaseControl.MouseHover += control_MouseHover;
                    control.BaseControl.MouseLeave += control_MouseLeave;
                    control.BaseControl.MouseMove += control_MouseMove;
                }
                if (this.HasKeyStrokeEvents)
                {
                    control.BaseControl.KeyDown += control_KeyDown;
                    control.BaseControl.KeyUp += control_KeyUp;
                    control.BaseControl.KeyPress += control_KeyPress;
                }
            }
        }
        /// <summary>
        /// Tears the control down in a set order: detach handlers while m_container still names the
        /// control, clear m_container, disable labels, release the engine, select the panel, remove
        /// the control and redo the layout, then rerun the attach, which now finds no control.
        /// m_engine is cleared even when no control existed.
        /// </summary>
        public virtual void UnhookEngine()
        {
            if (m_container is IGraphicsViewControl)
            {
                var gv = (IGraphicsViewControl)m_container;
                // The view's handlers leave with the old control; the attach after its removal
                // finds no control, so the next attach puts them on the next engine's control.
                this.DetachEvents(ControlProxyMethods.InitializeEngine);
                this.m_container = null;
                gv.EnableColLabels(false);
                gv.EnableRowLabels(false);
                gv.SetEngine(null);
                // Under Mono a view left for a control that does not validate (a tool bar) waits
                // in the form's validation chain, and its removal from a split container then
                // throws in ContainerControl.RemoveFromValidationChain; the panel selected first
                // validates it and empties the chain.
                m_panel.Select();
                m_panel.Controls.Remove(gv.BaseControl);
                m_panel.PerformLayout();
                this.AttachEvents(ControlProxyMethods.InitializeEngine);
                // Clearing the flag lets the next InitializeEngine build a fresh control.
                this.m_hasEngineBeenInitialized = false;
            }
            this.m_engine = null;
        }
        /// <summary>
        /// Creates the graphics control when none exists. Each option comes from its stored value
        /// if a setter ran beforehand, or else from the view spec. The method then hands the engine
        /// to the control, docks its BaseControl in the panel, runs pending home and fit through
        /// UpdateValues and sets the initial view. With a control already present it only reapplies
        /// samples, scribe and texts and runs UpdateValues.
        /// </summary>
        public virtual void InitializeEngine()
        {
            if (m_hasEngineBeenInitialized)
                return;
            // The InitializeEngine entry is pushed before the early return, so even a call without an engine
            // records it.
            m_methods.Push(new PairC(DateTime.Now, ControlProxyMethods.InitializeEngine));
            m_hasEngineBeenInitialized = true;
            // Returning here leaves m_hasEngineBeenInitialized set and creates no control.
            if (m_engine == null)
                return;
            bool hasContainer = this.m_container != null;
            if (!hasContainer)
                m_container = new Welvoro.Graphics.Web.WebViewGraphicsControl();
            var graphics = (IGraphicsViewControl)m_container;
            GraphicsViewportViewSpec viewSpec = (GraphicsViewportViewSpec)ViewSpec;
            if (!hasContainer)
            {
                // These setters run after m_container is assigned, so each one pushes its value to
                // the new control and clears its waiting flag. IsOrtho also triggers a Refresh
                // here, before InitContext and SetEngine have run.
                if (this.m_isWaitingOnOrtho)
                    this.IsOrtho = this.m_isOrtho;
                else
                    this.IsOrtho = viewSpec.IsOrtho;
            }
            if (this.m_isWaitingOnSamples)
                this.AASamples = this.m_aaSamples;
            else
                this.AASamples = viewSpec.AASamples;
            if (!hasContainer)
            {
                // InitContext runs before SetEngine, and lighting and shadows are applied only
                // after both.
                graphics.InitContext();
                graphics.SetEngine(m_engine);
            }
            if (!hasContainer)
            {
                if (this.m_isWaitingOnLighting)
                    this.HasLighting = this.m_hasLighting;
                else
                    this.HasLighting = viewSpec.HasLighting;
                if (this.m_isWaitingOnShadows)
                    this.HasShadows = this.m_hasShadows;
                else
                    this.HasShadows = viewSpec.HasShadows;
            }
            if (this.m_isWaitingOnScribe)
                this.Scribe = this.m_scribe;
            else
                this.Scribe = viewSpec.Scribe;
            if (this.m_isWaitingOnTexts)
                this.ShowObjectTexts = this.m_showObjectTexts;
            else
                this.ShowObjectTexts = viewSpec.ShowObjectTexts;

            if (!hasContainer)
            {
                graphics.BaseControl.Cursor = System.Windows.Forms.Cursors.Default;
                graphics.BaseControl.Dock = System.Windows.Forms.DockStyle.Fill;
                graphics.BaseControl.Name = "GraphicsViewport3D";
                m_panel.Controls.Add(graphics.BaseControl);
            }

            // Carries out any SetHome or FitView requested while no control existed, now that the
            // control is in the panel.
            this.UpdateValues();
            if (!hasContainer)
            {
                // A view from an earlier SetStandardView call takes priority over the spec's
                // InitialView.
                if (this.m_isWaitingOnSetView)
                    this.SetStandardView(m_initialView);
                else
                    this.SetStandardView(viewSpec.InitialView);
            }
        }
        /// <summary>
        /// This view does not add children.
        /// </summary>
        public override void Add(IControlProxy child) { }
        /// <summary>
        /// Activates this view object based on the menu and tab panel entries in the view specification.
        /// </summary>
        public override bool ActivateElement() { return true; }
        /// <summary>
        /// The panel is selected before the controls leave the window, as in UnhookEngine, so a
        /// view waiting in Mono's pending validation chain is validated before its removal.
        /// </summary>
        public override void DestroyElement()
        {
            m_panel.Select();
            base.DestroyElement();
        }
        /// <summary>
        /// Subscribed in AttachEvents but performs no action.
        /// </summary>
        private void control_SceneUpdated() { }
        public override void Refresh()
        {
            base.Refresh();
            
            // Skipped when there is no control or the spec is hidden. Any exception raised while
            // setting the triad is recorded in the application's Messages library instead of being
            // propagated.
            if (m_container != null && ViewSpec.Visible)
            {                
                try
                {
                    GraphicsViewportViewSpec gvspec = (GraphicsViewportViewSpec)ViewSpec;
                    ((IGraphicsViewControl)m_container).ShowTriad = true;
                }
                catch (System.Exception ex)
                {
                    ((Welvoro.Comm.Extensions.MessageLibrary)((IContainerComm)ViewSpec.CurrentContext.CurrentApplication)["Messages"]).AddException(ex, ViewSpec.CurrentContext);
                }
            }
        }
        /// <summary>
        /// Axis labels are shown only for an orthographic control whose spec's initial view is Top;
        /// in every other case both label sets are turned off. Casting a null m_container yields
        /// null, so with no control the method returns before touching any labels.
        /// </summary>
        protected void RedoLabels()
        {
            GraphicsViewportViewSpec gvspec = (GraphicsViewportViewSpec)ViewSpec;
            var control = ((IGraphicsViewControl)m_container);
            if (control == null)
                return;
            if (gvspec.InitialView == StandardView.Top && control.Ortho)
            {
                control.EnableColLabels(gvspec.XAxisLabel.Visible);
                control.EnableRowLabels(gvspec.ZAxisLabel.Visible);

                if (gvspec.XAxisLabel.Visible)
                {
                    double hPos = gvspec.XAxisLabel.StartingOffset;
                    double hInc = gvspec.XAxisLabel.SpacingOffset;
                    int count = gvspec.XAxisLabel.NumberOfLabels;
                    // Labels are set only when spacing and count are both positive. Example:
                    // StartingOffset 0, SpacingOffset 10 and NumberOfLabels 5 pass, and the full
                    // Labels list goes to SetColLabels with a (0, 0, 0) colour. A spacing of 0
                    // leaves column labels enabled but not set.
                    if (hInc > 0 && count > 0)
                        control.SetColLabels(hPos, hInc, new Welvoro.Graphics.Base.Color(0, 0, 0), gvspec.XAxisLabel.Labels.ToArray());

                }
                if (gvspec.ZAxisLabel.Visible)
                {
                    double vPos = gvspec.ZAxisLabel.StartingOffset;
                    double vInc = gvspec.ZAxisLabel.SpacingOffset;
                    int count = gvspec.ZAxisLabel.NumberOfLabels;
                    if (vInc > 0 && count > 0)
                        control.SetRowLabels(vPos, vInc, new Welvoro.Graphics.Base.Color(0, 0, 0), gvspec.ZAxisLabel.Labels.ToArray());
                }
            }
            else
            {
                control.EnableColLabels(false);
                control.EnableRowLabels(false);
            }
        }
        /// <summary>
        /// UpdateValues runs before the base reset, so pending home and fit requests are carried
        /// out first.
        /// </summary>
        public override void Reset() 
        {
            this.UpdateValues();
            base.Reset(); 
        }
        /// <summary>
        /// Consumes pending requests once the control exists: home first, then fit, each followed
        /// by UpdateProjection and the clearing of its flag. With no control the flags stay set for
        /// a later call.
        /// </summary>
        public override void UpdateValues()
        {
            base.UpdateValues();
            if (m_container != null)
            {
                var control = ((IGraphicsViewControl)m_container);
                if (this.m_isWaitingOnSetHome)
                {
                    this.m_isWaitingOnSetHome = false;
                    control.HomeView();
                    control.UpdateProjection();
                }
                if (this.m_isWaitingOnFit)
                {
                    this.m_isWaitingOnFit = false;
                    control.FitView();
                    control.UpdateProjection();
                }
            }
        }
        /// <summary>
        /// With a control present, lets it grow and shrink with its contents, invalidates it, and
        /// then rebuilds the axis labels.
        /// </summary>
        public override void DoLayout()
        {
            base.DoLayout();
            if (m_container != null)
            {
                var control = ((IGraphicsViewControl)m_container);
                control.BaseControl.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
                control.BaseControl.AutoSize = true;
                control.InvalidateView();
                // Labels must be redone after InvalidateView() or they won't show up correctly.
                RedoLabels();
            }
        }
        #endregion
        #region Public Methods
        /// <summary>
        /// Always records the view in m_initialView, so a request made before the control exists is
        /// replayed by InitializeEngine.
        /// </summary>
        public void SetStandardView(StandardView view)
        {
            m_initialView = view;
            if (m_container != null)
            {
                this.m_isWaitingOnSetView = false;
                ((IGraphicsViewControl)m_container).SetView(view);
            }
            else
                this.m_isWaitingOnSetView = true;
        }
        /// <summary>
        /// Without a control the request waits. UpdateValues later fits the view and also updates
        /// the projection, which this direct path does not do.
        /// </summary>
        public void FitView()
        {
            if (m_container != null)
            {
                ((IGraphicsViewControl)m_container).FitView();
                this.m_isWaitingOnFit = false;
            }
            else
                this.m_isWaitingOnFit = true;
        }
        /// <summary>
        /// Takes the control's image and saves it only when a filename is given and the extension
        /// is recognised; the image is disposed either way. The extension is lower-cased and
        /// stripped of "*.", so "*.PNG" becomes "png", while "jpeg", "tiff" or "gif" match no case
        /// and nothing is written. A null image is reported to the Messages library, and with no
        /// control the call does nothing.
        /// </summary>
        public void CaptureImage(string filename, string ext)
        {
            if (m_container == null)
                return;
            IGraphicsViewControl control = (IGraphicsViewControl)m_container;
            m_screenImage = control.GetImage();
            if (m_screenImage != null)
            {
                if (!String.IsNullOrEmpty(filename))
                {
                    switch (ext.ToLower().Replace("*.", ""))
                    {
                        case "png": m_screenImage.Save(filename, System.Drawing.Imaging.ImageFormat.Png); break;
                        case "jpg": m_screenImage.Save(filename, System.Drawing.Imaging.ImageFormat.Jpeg); break;
                        case "bmp": m_screenImage.Save(filename, System.Drawing.Imaging.ImageFormat.Bmp); break;
                        case "tif": m_screenImage.Save(filename, System.Drawing.Imaging.ImageFormat.Tiff); break;
                        default:
                            break;
                    }
                }
                m_screenImage.Dispose();
            }
            else
                ((Welvoro.Comm.Extensions.MessageLibrary)((IContainerComm)this.ViewSpec.CurrentContext.CurrentApplication)["Messages"]).AddError("Image Save Error", "Error Capturing Image to Save", this.ViewSpec.CurrentContext);
        }
        /// <summary>
        /// Without a control the request waits for UpdateValues, which homes the view and then
        /// updates the projection.
        /// </summary>
        public void SetHome()
        {
            if (m_container != null)
            { 
                ((IGraphicsViewControl)m_container).HomeView();
                this.m_isWaitingOnSetHome = false;
            }
            else
                this.m_isWaitingOnSetHome = true;
        }
        /// <summary>
        /// Draws the captured image at the top-left of the page margins, scaled to the margin width
        /// with its aspect ratio kept. Example: an 800×600 image and a margin width of 650 give a
        /// height ratio of 0.75 and a 650×487.5 drawing. HasMorePages is left false, so one page
        /// prints, and the image is disposed after drawing it.
        /// </summary>
        protected void OnPrintPage(object sender, PrintPageEventArgs e)
        {
            if (m_container != null)
            {
                float leftMargin = e.MarginBounds.Left;
                float topMargin = e.MarginBounds.Top;
                float width = e.MarginBounds.Width;
                float pageWidth = width / (m_screenImage.Width * 100f / m_screenImage.HorizontalResolution);
                float height = (float) m_screenImage.Height / m_screenImage.Width;
                e.Graphics.DrawImage(m_screenImage, leftMargin, topMargin, width, width * height);
                m_screenImage.Dispose();
            }
        }
        /// <summary>
        /// Captures the image into m_screenImage and prints it through OnPrintPage only if the user
        /// confirms the print dialog; a null image is reported to the Messages library instead.
        /// </summary>
        public void PrintImage()
        {
            if (m_container == null)
                return;
            IGraphicsViewControl control = (IGraphicsViewControl)m_container;
            m_screenImage = control.GetImage();
            if (m_screenImage != null)
            {
                PrintDocument pd = new PrintDocument();
                pd.PrintPage += OnPrintPage;
                pd.DocumentName = "CoolSim Screen Capture";
                PrintDialog printDialog1 = new PrintDialog();
                printDialog1.Document = pd;
                if (printDialog1.ShowDialog() == DialogResult.OK)
                {
                    pd.Print();
                }
            }
            else
                ((Welvoro.Comm.Extensions.MessageLibrary)((IContainerComm)this.ViewSpec.CurrentContext.CurrentApplication)["Messages"]).AddError("Printing Error", "Error Capturing Image for Print", this.ViewSpec.CurrentContext);
        }
        /// <summary>
        /// With no control this returns an empty list rather than null; otherwise it forwards the
        /// screen point to the control.
        /// </summary>
        public List<KeyValuePair<string, Welvoro.Graphics.Base.Vec3<double>>> GetIntersections(int x, int y)
        {
            if (m_container == null)
                return new List<KeyValuePair<string, Welvoro.Graphics.Base.Vec3<double>>>();
            return ((IGraphicsViewControl)m_container).GetIntersections(x, y);
        }
        /// <summary>
        /// Box variant: forwards the start and end coordinates to the control's
        /// GetBoxIntersections, or returns an empty list when no control exists.
        /// </summary>
        public List<string> GetIntersections(int startX, int startY, int endX, int endY)
        {
            if (m_container == null)
                return new List<string>();
            return ((IGraphicsViewControl)m_container).GetBoxIntersections(startX, startY, endX, endY);
        }
        #endregion
    }
}

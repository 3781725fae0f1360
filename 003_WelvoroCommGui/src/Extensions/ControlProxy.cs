/*
 * Holds the per-control state behind one GUI element: values such as visibility, colors, margins
 * and sizes are pulled from an IViewSpec into fields, can be pinned by the caller, and are later
 * re-applied through virtual setters that subclasses can override to drive real controls. A
 * lifecycle runs InitializeProxy, ConstructElement, InitializeControls, Reset, Refresh and then
 * Layout or DoLayout. Each step logs itself and moves a stage number up from 1 to 6. Reset and
 * Refresh set the readiness flags that gate layout. Paired stacks record detach/attach and GUI
 * disable/enable calls, so the suppression ConstructElement opens is lifted by DoLayout. Parent
 * and child proxies are not stored; they are worked out on each access from the ViewSpec tree,
 * including linker specs that supply uplink and downlink proxies.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.ComponentModel;

using Welvoro.Comm.Base;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Utils;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Gui.Interfaces;

namespace Welvoro.Comm.Gui.Extensions
{
    /// <summary>
    /// The attributes drive property-grid display: Name is the default property, and the members in
    /// the DEBUG category below expose the lifecycle and event bookkeeping for inspection.
    /// </summary>
    [System.ComponentModel.DefaultProperty("Name")]
    [System.ComponentModel.Category("ControlProxy")]
    [System.ComponentModel.Description("ControlProxy class")]
    public class ControlProxy : IControlProxy
    {
        /*
          ====================================  M E M B E R S  ====================================
        */
        //
        // to use Name as correspondence to ViewSpec
        private string m_name;

        //
        // IObjectItemInfo reference
        protected IObjectItemInfo m_objectItemInfo = null;
        public virtual IObjectItemInfo DataInfo
        {
            get { return m_objectItemInfo; }
            set { m_objectItemInfo = value; }
        }

        protected ControlProxy m_buddy = null;
        public ControlProxy Buddy
        {
            get { return m_buddy; }
            set { m_buddy = value; }
        }

        /// <summary>
        /// These are the raw objects a subclass builds. The control is styled, sized, added and
        /// fires events. The container receives children and scrolls. The label and grouping
        /// objects are optional extras. Any of them may be null or the same object as another,
        /// which GetOrderedObjects and GetUpdateOrder account for.
        /// </summary>
        protected object m_control;
        protected object m_container;
        protected object m_label;
        protected object m_controlGrouping;

        protected int m_suspendedDepth;
        protected bool m_isLocSuspended = true;
        protected int m_suspendId = -1;

        /// <summary>
        /// The ViewSpec is the source for every value the PullDownValues family reads. Parent,
        /// Children, the pull-downs and GetAnalysisDetail all dereference it directly, so it must
        /// be assigned before they are used; only Name checks it for null.
        /// </summary>
        protected IViewSpec m_viewSpec;
        [System.ComponentModel.Browsable(false)]
        public IViewSpec ViewSpec
        {
            get { return m_viewSpec; }
            set { m_viewSpec = value; }
        }

        protected string m_labelStr;
        /// <summary>
        /// Each m_hasSetX flag, here and below, pins a value: the flag-gated pull-downs skip a
        /// value whose flag is true. Property setters clear their own flag, so a caller must set
        /// HasSetX after assigning the value for the pin to hold.
        /// </summary>
        protected bool m_hasSetLabel;
        protected bool m_objectIsReadyForLayout;
        protected bool m_objectIsUpdating;
        public virtual string Label
        {
            get
            {
                return m_labelStr;
            }
            set
            {
                // Like every value setter in this class, this records a pending change and clears
                // the pin flag, so the next pull-down may overwrite the value again.
                m_hasAnyChanges = true;
                m_hasSetLabel = false;
                m_labelStr = value;
            }
        }

        [System.ComponentModel.Browsable(false)]
        public IControlProxy Parent
        {
            // Worked out on each read rather than stored. A linker parent supplies its uplink
            // proxy for this spec's current context, and a plain view-spec parent supplies its own
            // proxy. Any other parent, or no parent, gives null.
            get 
            {
                // try ILinkerViewSpec
                ICommBase cbParent = ViewSpec.Parent;
                IControlProxy p = null;

                if (cbParent != null)
                {
                    // Tested before the IViewSpec case so that a parent implementing both
                    // interfaces takes the uplink path.
                    if (cbParent is ILinkerViewSpec)
                    {
                        ILinkerViewSpec linkerViewSpec = (ILinkerViewSpec)cbParent;
                        return linkerViewSpec.GetUplink(ViewSpec.CurrentContext);
                    }
                    else if (cbParent is IViewSpec)
                    {
                        IViewSpec vsParent = (IViewSpec)cbParent;
                        return vsParent.ControlProxy;
                    }
                }

                return p;
            }
        }

        [System.ComponentModel.Browsable(false)]
        public List<IControlProxy> Children
        {
            get 
            {
                // Rebuilt on each read from the ViewSpec's direct comm children, with the false
                // argument passed straight through to GetCommChildren. The returned list is new
                // each time, so adding to or removing from it does not alter the spec tree.
                List<IControlProxy> children = new List<IControlProxy>();
                List<IViewSpec> childViewSpecs = ViewSpec.GetCommChildren<IViewSpec>(false);

                foreach (IViewSpec childViewSpec in childViewSpecs)
                {
                    // cover both ILinkerViewSpec and IViewSpec cases with one downlink interface
                    if (childViewSpec is ILinkerViewSpec)
                    {
                        ILinkerViewSpec linkerViewSpec = (ILinkerViewSpec)childViewSpec;
                        // A linker child contributes its downlink proxy for its own current
                        // context. It is added even when null, which is why DestroyElement and
                        // GetChildrenArea skip null entries.
                        children.Add(linkerViewSpec.GetDownlink(childViewSpec.CurrentContext));
                    }
                    else
                    {
                        // A plain view-spec child whose proxy has not been created yet is left
                        // out.
                        if (childViewSpec.ControlProxy != null)
                        {
                            children.Add(childViewSpec.ControlProxy);
                        }
                    }
                }

                return children;
            }
        }

        /// <summary>
        /// The Raw* accessors read and write the same fields the Get*Object methods return.
        /// Assigning RawControl therefore also changes what GetStylableObject, GetSizableObject,
        /// GetAddableObject and GetEventFiringObject return, unless a subclass overrides them.
        /// </summary>
        public virtual object RawControl
        {
            get
            {
                return m_control;
            }
            set
            {
                m_control = value;
            }
        }
        public virtual object RawContainerControl 
        { 
            get 
            { 
                return m_container; 
            }
            set 
            { 
                m_container = value; 
            }
        }
        public virtual object RawLabel 
        { 
            get 
            { 
                return m_label; 
            }
            set 
            { 
                m_label = value; 
            }
        }
        public virtual object RawGroupingControl 
        { 
            get 
            { 
                return m_controlGrouping; 
            }
            set 
            { 
                m_controlGrouping = value; 
            }
        }

        protected bool m_isActive = false;
        [System.ComponentModel.Category("DEBUG")]
        [System.ComponentModel.Description("Debugging information.")]
        public bool IsActive
        {
            get { return m_isActive; }
        }

        /// <summary>
        /// Exposes the call log. Each lifecycle method below pushes a timestamped
        /// ControlProxyMethods entry, so this collection reads as the proxy's call history.
        /// </summary>
        [System.ComponentModel.Category("DEBUG")]
        [System.ComponentModel.Description("Debugging information.")]
        public virtual PairCollection RunMethods
        {
            get
            {
                return m_methods;
            }
        }

        /// <summary>
        /// Returns the detacher stack, the same collection DetachersDepth counts. It holds an entry
        /// for each DetachEvents call not yet cancelled by an AttachEvents call.
        /// </summary>
        [System.ComponentModel.Category("DEBUG")]
        [System.ComponentModel.Description("Debugging information.")]
        public virtual PairCollection AttachersCurrent
        {
            get
            {
                return m_detachersStack;
            }
        }

        /// <summary>
        /// Every AttachEvents call is recorded here, and nothing in this class removes entries, so
        /// the collection grows for the life of the proxy.
        /// </summary>
        [System.ComponentModel.Category("DEBUG")]
        [System.ComponentModel.Description("Debugging information.")]
        public virtual PairCollection AttachersAttempted
        {
            get
            {
                return m_attemptedAttachments;
            }
        }

        [System.ComponentModel.Category("DEBUG")]
        [System.ComponentModel.Description("Debugging information.")]
        public virtual ControlProxyDebugInspectionMethods DebugInspectionType
        {
            get
            {
                return m_inspectionType;
            }
            set
            {
                m_inspectionType = value;
            }
        }

        /// <summary>
        /// Counts attach calls not yet cancelled; each DetachEvents pops one entry when any are
        /// present.
        /// </summary>
        [System.ComponentModel.Category("DEBUG")]
        [System.ComponentModel.Description("Debugging information.")]
        public virtual int AttachersDepth
        {
            get
            {
                return m_attachersStack.Count;
            }
        }

        [System.ComponentModel.Category("DEBUG")]
        [System.ComponentModel.Description("Debugging information.")]
        public virtual int DetachersDepth
        {
            get
            {
                return m_detachersStack.Count;
            }
        }

        /// <summary>
        /// Reports the lifecycle stage from 0 to 6, as listed in the block above
        /// m_proxyDevelopmentAge.
        /// </summary>
        [System.ComponentModel.Category("DEBUG")]
        [System.ComponentModel.Description("Debugging information.")]
        public virtual int DevelopmentAge
        {
            get { return m_proxyDevelopmentAge; }
        }

        /// <summary>
        /// Net count of enables minus disables passed to enableGuiUpdates, negative while disables
        /// are outstanding. For example, it reads -1 right after ConstructElement and 0 after the
        /// DoLayout that follows.
        /// </summary>
        [System.ComponentModel.Category("DEBUG")]
        [System.ComponentModel.Description("Debugging information.")]
        public virtual int GuiUpdatesDepth
        {
            get
            {
                return m_guiSuspendDepth;
            }
        }

        /// <summary>
        /// True when every disable has been matched by an enable, because enables pop the stack
        /// that disables push.
        /// </summary>
        [System.ComponentModel.Category("DEBUG")]
        [System.ComponentModel.Description("Debugging information.")]
        public virtual bool GuiUpdatesEnabled
        {
            get
            {
                return m_enableGuiStack.Count == 0;
            }
        }

        /// <summary>
        /// This list and UpdateOrder below are recomputed from the raw fields on every read.
        /// </summary>
        [System.ComponentModel.Category("DEBUG")]
        [System.ComponentModel.Description("Debugging information.")]
        public virtual List<CBPair<string, object>> OrderedObjects 
        {
            get
            {
                return GetOrderedObjects();
            }
        }

        [System.ComponentModel.Category("DEBUG")]
        [System.ComponentModel.Description("Debugging information.")]
        public virtual List<object> UpdateOrder
        {
            get
            {
                return GetUpdateOrder();
            }
        }

        /// <summary>
        /// Always a new, empty list in the base class.
        /// </summary>
        [System.ComponentModel.Category("DEBUG")]
        [System.ComponentModel.Description("Debugging information.")]
        public virtual List<ControlUtilities.LayoutMonitorData> SuspensionInfo
        {
            get
            {
                return new List<ControlUtilities.LayoutMonitorData>();
            }
        }

        [System.ComponentModel.Category("DEBUG")]
        [System.ComponentModel.Description("Debugging information.")]
        public virtual Size ChildrenMaxSize
        {
            get { return m_childrenAreaSize; }
        }

        public virtual string Name
        {
            get
            {
                // Falls back lazily to the ViewSpec name when no name is stored. Once copied, the
                // name is cached, so a later ViewSpec rename is not seen unless Name is first
                // cleared to null or empty.
                if (String.IsNullOrEmpty(m_name) && ViewSpec != null)
                {
                    m_name = ViewSpec.Name;
                }

                return m_name;
            }
            set
            {
                m_name = value;
            }
        }

        /*
          ====================================  P R O P E R T I E S  ====================================
        */
        #region  PROPERTIES

        #region M I S C  

        protected bool m_hasAnyChanges;
        /// <summary>
        ///     true if any values have changed; this can then quick-access checks
        ///     i.e. if (HasAnyChanges) { VisualControl.Visible = Visible; } etc.
        /// </summary>
        public virtual bool HasAnyChanges
        {
            get { return m_hasAnyChanges; }
            set { m_hasAnyChanges = value; }
        }

        protected bool m_hasSetVisible;
        /// <summary>
        ///     check this first then Visible; Visible default value is; if HasSetVisible == false then get spec-setting
        ///     i.e. Visible = HasSetVisible ? Visible : ((IGuiSpec)ViewSpec).Visible;
        /// </summary>
        public virtual bool HasSetVisible
        {
            get { return m_hasSetVisible; }
            set { m_hasSetVisible = value; }
        }
        protected bool m_visible = true;
        /// <summary>
        ///     use HasSetVisible to check first; if false then m_visible == ((IGuiSpec)ViewSpec).Visible;
        /// </summary>
        public virtual bool Visible
        {
            get
            { 
                return m_visible; 
            }
            set
            {
                m_hasAnyChanges = true;
                m_hasSetVisible = false;
                m_visible = value;
            }
        }

        protected bool m_hasSetExpanded;
        public virtual bool HasSetExpanded
        {
            get { return m_hasSetExpanded; }
            set { m_hasSetExpanded = value; }
        }
        protected bool m_expanded = false;
        public virtual bool Expanded
        {
            get
            { 
                return m_expanded; 
            }
            set
            {
                m_hasAnyChanges = true;
                m_hasSetExpanded = false;
                m_expanded = value;
            }
        }

        protected bool m_hasSetEnabled;
        public virtual bool HasSetEnabled
        {
            get { return m_hasSetEnabled; }
            set { m_hasSetEnabled = value; }
        }
        protected bool m_enabled = true;
        public virtual bool Enabled 
        {
            get
            { 
                return m_enabled; 
            }
            set
            {
                m_hasAnyChanges = true;
                m_hasSetEnabled = false;
                m_enabled = value;
            }
        }

        protected bool m_hasSetChecked;
        public virtual bool HasSetChecked
        {
            get { return m_hasSetChecked; }
            set { m_hasSetChecked = value; }
        }
        protected bool m_checked = false;
        public virtual bool Checked
        {
            get
            { 
                return m_checked; 
            }
            set
            {
                m_hasAnyChanges = true;
                m_hasSetChecked = false;
                m_checked = value;
            }
        }

        protected bool m_hasSetSelected;
        public virtual bool HasSetSelected
        {
            get { return m_hasSetSelected; }
            set { m_hasSetSelected = value; }
        }
        protected bool m_selected = false;
        public virtual bool Selected
        {
            get 
            { 
                return m_selected; 
            }
            set
            {
                m_hasAnyChanges = true;
                m_hasSetSelected = false;
                m_selected = value;
            }
        }

        protected int m_selectedIndex;
        protected bool m_hasSetSelectedIndex;
        public virtual bool HasSetSelectedIndex
        {
            get { return m_hasSetSelectedIndex; }
            set { m_hasSetSelectedIndex = value; }
        }
        public virtual int SelectedIndex
        {
            get 
            { 
                return m_selectedIndex; 
            }
            set
            {
                m_hasAnyChanges = true;
                m_hasSetSelectedIndex = false;
                m_selectedIndex = value;
            }
        }

        protected string m_selectedId;
        protected bool m_hasSetSelectedId;
        public virtual bool HasSetSelectedId
        {
            get { return m_hasSetSelectedId; }
            set { m_hasSetSelectedId = value; }
        }
        public virtual string SelectedId
        {
            get 
            { 
                return m_selectedId; 
            }
            set
            {
                m_hasAnyChanges = true;
                m_hasSetSelectedId = false;
                m_selectedId = value;
            }
        }

        #endregion 

        #region D R A W I N G  /  A P P E A R A N C E

        /// <summary>
        /// Colors start as Color.Empty and the font as null until they are pulled from the ViewSpec
        /// or assigned.
        /// </summary>
        protected Color m_textColor;
        protected bool m_hasSetTextColor;
        public virtual bool HasSetTextColor
        {
            get { return m_hasSetTextColor; }
            set { m_hasSetTextColor = value; }
        }
        public virtual Color TextColor
        {
            get 
            { 
                return m_textColor; 
            }
            set
            {
                m_hasAnyChanges = true;
                m_hasSetTextColor = false;
                m_textColor = value;
            }
        }

        protected Color m_backColor;
        protected bool m_hasSetBackColor;
        public virtual bool HasSetBackColor
        {
            get { return m_hasSetBackColor; }
            set { m_hasSetBackColor = value; }
        }
        public virtual Color BackColor
        {
            get
            { 
                return m_backColor; 
            }
            set
            {
                m_hasAnyChanges = true;
                m_hasSetBackColor = false;
                m_backColor = value;
            }
        }

        protected string m_textFont;
        protected bool m_hasSetTextFont;
        public virtual bool HasSetTextFont
        {
            get { return m_hasSetTextFont; }
            set { m_hasSetTextFont = value; }
        }
        public virtual string TextFont
        {
            get
            { 
                return m_textFont; 
            }
            set
            {
                m_hasAnyChanges = true;
                m_hasSetTextFont = false;
                m_textFont = value;
            }
        }
        #endregion  // D R A W I N G  /  A P P E A R A N C E

        #region P O S I T I O N  /  S I Z E  /  L A Y O U T

        /// <summary>
        /// Gates the whole size group in ApplyProperties. InitializeControls clears it and nothing
        /// in this class sets it, so setting it to true skips re-applying width, height and their
        /// limits.
        /// </summary>
        protected bool m_hasSetSize;

        /// <summary>
        /// Margins, paddings, positions and sizes start at -1 and keep that value until a pull-down
        /// or a caller supplies one. GetPreferredSize treats any value not above zero as unset.
        /// </summary>
        protected int m_leftMargin = -1;
        protected bool m_hasSetMarginLeft;
        public virtual bool HasSetMarginLeft
        {
            get { return m_hasSetMarginLeft; }
            set { m_hasSetMarginLeft = value; }
        }
        public virtual int LeftMargin
        {
            get
            { 
                return m_leftMargin; 
            }
            set
            {
                m_hasAnyChanges = true;
                m_hasSetMarginLeft = false;
                m_leftMargin = value;
            }
        }

        protected int m_rightMargin = -1;
        protected bool m_hasSetMarginRight;
        public virtual bool HasSetMarginRight
        {
            get { return m_hasSetMarginRight; }
            set { m_hasSetMarginRight = value; }
        }
        public virtual int RightMargin 
        { 
            get 
            { 
                return m_rightMargin; 
            }
            set
            {
                m_hasAnyChanges = true;
                m_hasSetMarginRight = false;
                m_rightMargin = value;
            }
        }

        protected int m_topMargin = -1;
        protected bool m_hasSetMarginTop;
        public virtual bool HasSetMarginTop
        {
            get { return m_hasSetMarginTop; }
            set { m_hasSetMarginTop = value; }
        }
        public virtual int TopMargin
        {
            get 
            { 
                return m_topMargin; 
            }
            set
            {
                m_hasAnyChanges = true;
                m_hasSetMarginTop = false;
                m_topMargin = value;
            }
        }

        protected int m_bottomMargin = -1;
        protected bool m_hasSetMarginBottom;
        public virtual bool HasSetMarginBottom
        {
            get { return m_hasSetMarginBottom; }
            set { m_hasSetMarginBottom = value; }
        }
        public virtual int BottomMargin
        {
            get 
            { 
                return m_bottomMargin; 
            }
            set
            {
                m_hasAnyChanges = true;
                m_hasSetMarginBottom = false;
                m_bottomMargin = value;
            }
        }

        protected int m_leftPadding = -1;
        protected bool m_hasSetPaddingLeft;
        public virtual bool HasSetPaddingLeft
        {
            get { return m_hasSetPaddingLeft; }
            set { m_hasSetPaddingLeft = value; }
        }
        public virtual int LeftPadding
        {
            get
            { 
                return m_leftPadding; 
            }
            set
            {
                m_hasAnyChanges = true;
                m_hasSetPaddingLeft = false;
                m_leftPadding = value;
            }
        }

        protected int m_rightPadding = -1;
        protected bool m_hasSetPaddingRight;
        public virtual bool HasSetPaddingRight
        {
            get { return m_hasSetPaddingRight; }
            set { m_hasSetPaddingRight = value; }
        }
        public virtual int RightPadding
        {
            get { return m_rightPadding; }
            set
            {
                m_hasAnyChanges = true;
                m_hasSetPaddingRight = false;
                m_rightPadding = value;
            }
        }

        protected int m_topPadding = -1;
        protected bool m_hasSetPaddingTop;
        public virtual bool HasSetPaddingTop
        {
            get { return m_hasSetPaddingTop; }
            set { m_hasSetPaddingTop = value; }
        }
        public virtual int TopPadding
        {
            get 
            { 
                return m_topPadding; 
            }
            set
            {
                m_hasAnyChanges = true;
                m_hasSetPaddingTop = false;
                m_topPadding = value;
            }
        }

        protected int m_bottomPadding = -1;
        protected bool m_hasSetPaddingBottom;
        public virtual bool HasSetPaddingBottom
        {
            get { return m_hasSetPaddingBottom; }
            set { m_hasSetPaddingBottom = value; }
        }
        public virtual int BottomPadding
        {
            get 
            { 
                return m_bottomPadding; 
            }
            set
            {
                m_hasAnyChanges = true;
                m_hasSetPaddingBottom = false;
                m_bottomPadding = value;
            }
        }

        protected int m_leftPosition = -1;
        protected bool m_hasSetLeftPosition;
        public virtual bool HasSetLeftPosition
        {
            get { return m_hasSetLeftPosition; }
            set { m_hasSetLeftPosition = value; }
        }
        public virtual int LeftPosition
        {
            get
            {
                return m_leftPosition;
            }
            set
            {
                m_hasAnyChanges = true;
                m_hasSetLeftPosition = false;
                m_leftPosition = value;
            }
        }

        protected int m_topPosition = -1;
        protected bool m_hasSetTopPosition;
        public virtual bool HasSetTopPosition
        {
            get { return m_hasSetTopPosition; }
            set { m_hasSetTopPosition = value; }
        }
        public virtual int TopPosition
        {
            get 
            { 
                return m_topPosition; 
            }
            set
            {
                m_hasAnyChanges = true;
                m_hasSetTopPosition = false;
                m_topPosition = value;
            }
        }

        protected bool m_hasSetWidth;
        protected int m_width = -1;
        public virtual bool HasSetWidth
        {
            get { return m_hasSetWidth; }
            set { m_hasSetWidth = value; }
        }
        public virtual int Width
        {
            get
            { 
                return m_width; 
            }
            set
            {
                m_hasAnyChanges = true;
                m_hasSetWidth = false;
                m_width = value;
            }
        }

        protected bool m_hasSetHeight;
        protected int m_height = -1;
        public virtual bool HasSetHeight
        {
            get { return m_hasSetHeight; }
            set { m_hasSetHeight = value; }
        }
        public virtual int Height
        {
            get 
            { 
                return m_height; 
            }
            set
            {
                m_hasAnyChanges = true;
                HasSetHeight = false;
                m_height = value;
            }
        }

        protected bool m_hasSetMinimumWidth;
        protected int m_minimumWidth = -1;
        public virtual bool HasSetMinimumWidth
        {
            get { return m_hasSetMinimumWidth; }
            set { m_hasSetMinimumWidth = value; }
        }
        public virtual int MinimumWidth
        {
            get
            { 
                return m_minimumWidth; 
            }
            set
            {
                m_hasAnyChanges = true;
                HasSetMinimumWidth = false;
                m_minimumWidth = value;
            }
        }

        protected bool m_hasSetMinimumHeight;
        protected int m_minimumHeight = -1;
        public virtual bool HasSetMinimumHeight
        {
            get { return m_hasSetMinimumHeight; }
            set { m_hasSetMinimumHeight = value; }
        }
        public virtual int MinimumHeight
        {
            get
            { 
                return m_minimumHeight; 
            }
            set
            {
                m_hasAnyChanges = true;
                HasSetMinimumHeight = false;
                m_minimumHeight = value;
            }
        }

        protected bool m_hasSetMaximumWidth;
        protected int m_maximumWidth = -1;
        public virtual bool HasSetMaximumWidth
        {
            get { return m_hasSetMaximumWidth; }
            set { m_hasSetMaximumWidth = value; }
        }
        public virtual int MaximumWidth
        {
            get
            { 
                return m_maximumWidth; 
            }
            set
            {
                m_hasAnyChanges = true;
                HasSetMaximumWidth = false;
                m_maximumWidth = value;
            }
        }

        protected bool m_hasSetMaximumHeight;
        protected int m_maximumHeight = -1;
        public virtual bool HasSetMaximumHeight
        {
            get { return m_hasSetMaximumHeight; }
            set { m_hasSetMaximumHeight = value; }
        }
        public virtual int MaximumHeight
        {
            get
            { 
                return m_maximumHeight; 
            }
            set
            {
                m_hasAnyChanges = true;
                HasSetMaximumHeight = false;
                m_maximumHeight = value;
            }
        }

        protected bool m_hasSetAlignment;
        protected AlignmentTypes m_alignment;
        public virtual bool HasSetAlignment
        {
            get { return m_hasSetAlignment; }
            set { m_hasSetAlignment = value; }
        }
        public virtual AlignmentTypes Alignment
        {
            get
            { 
                return m_alignment; 
            }
            set
            {
                m_hasAnyChanges = true;
                m_hasSetAlignment = false;
                m_alignment = value;
            }
        }

        protected bool m_hasSetDocking;
        /// <summary>
        /// Dock starts as DockFill, while Alignment starts at the enum's default value.
        /// </summary>
        protected AlignmentTypes m_dockAlignment = AlignmentTypes.DockFill;
        public virtual bool HasSetDocking
        {
            get { return m_hasSetDocking; }
            set { m_hasSetDocking = value; }
        }
        public virtual AlignmentTypes Dock
        {
            get
            { 
                return m_dockAlignment; 
            }
            set
            {
                m_hasAnyChanges = true;
                m_hasSetDocking = false;
                m_dockAlignment = value;
            }
        }

        protected bool m_hasSetScrollType;
        protected ScrollTypes m_scrollType;
        public virtual bool HasSetScrollType
        {
            get 
            { 
                return m_hasSetScrollType; 
            }
            set 
            { 
                m_hasSetScrollType = value; 
            }
        }
        public virtual ScrollTypes ScrollType
        {
            get
            { 
                return m_scrollType; 
            }
            set
            {
                m_hasAnyChanges = true;
                m_hasSetScrollType = false;
                m_scrollType = value;
            }
        }

        #endregion // P O S I T I O N  /  S I Z E  /  L A Y O U T

        #region C A P A B I L I T I E S

        /// <summary>
        /// Capability flags gate which values the pull-downs and ApplyProperties touch, and
        /// subclasses override them per kind of control. With these defaults, label, alignment,
        /// expanded, checked and selection values are neither pulled nor applied.
        /// </summary>
        public virtual bool CanHaveLabel
        {
            get { return false; }
        }

        public virtual bool HasAlignment
        {
            get { return false; }
        }

        public virtual bool HasDocking
        {
            get { return true; }
        }

        public virtual bool HasVisible
        {
            get { return true; }
        }

        public virtual bool HasEnabled
        {
            get { return true; }
        }

        public virtual bool HasExpanded
        {
            get { return false; }
        }

        public virtual bool HasChecked
        {
            get { return false; }
        }

        public virtual bool HasSelected
        {
            get { return false; }
        }

        public virtual bool HasTextFont
        {
            get { return true; }
        }

        public virtual bool HasTextColor
        {
            get { return true; }
        }

        public virtual bool HasBackColor
        {
            get { return true; }
        }

        public virtual bool HasMargins
        {
            get { return true; }
        }

        public virtual bool HasPadding
        {
            get { return true; }
        }

        public virtual bool HasSize
        {
            get { return true; }
        }

        public virtual bool HasLocation
        {
            get { return true; }
        }

        public virtual bool HasMouseEvents
        {
            get { return false; }
        }

        public virtual bool HasMouseMoveEvents
        {
            get { return false; }
        }

        public virtual bool HasKeyStrokeEvents
        {
            get { return false; }
        }

        public virtual bool CanInitiateDragAndDrop
        {
            get { return false; }
        }

        public virtual bool CanHandleDragAndDrop
        {
            get { return false; }
        }

        public virtual bool CanSuspendLayoutUpdates
        {
            get { return true; }
        }

        public virtual bool HasScroll
        {
            get { return false; }
        }

        public virtual bool HasAutoSize
        {
            get { return false; }
        }

        #endregion // C A P A B I L I T I E S

        #endregion // P R O P E R T I E S

        // late-initialized members
        private Dictionary<IControlProxy, int> m_childIndex;

        // collect methods executed
        protected PairCollection m_methods;

        // use Xx.Count = (num entries)
        protected PairCollection m_detachersStack;
        protected PairCollection m_attemptedAttachments;
        protected PairCollection m_attemptedDetachments;
        protected PairCollection m_attachersStack;

        // use Xx.Count = (depth count) of number of detachers or attachers methods invoked
        protected int m_attachedCount = 0;
        /// <summary>
        /// m_hasInitialized is set by Reset and m_hasUpdated by Refresh. ConstructElement clears
        /// both, and IsReadyToLayout needs both to be true.
        /// </summary>
        protected bool m_hasInitialized = false;
        protected bool m_hasUpdated = false;
        protected bool m_hasPerformedLayout = false;

        // enable gui stack; enable/disable gui updates can be called at will, so use a depth counter for analysis
        protected Stack<DateTime> m_enableGuiStack;
        /// <summary>
        /// Goes down on each disable and up on each enable; see enableGuiUpdates for a trace.
        /// </summary>
        protected int m_guiSuspendDepth = 0;

        protected ControlProxyDebugInspectionMethods m_inspectionType = ControlProxyDebugInspectionMethods.DoNothing;
        protected Size m_childrenAreaSize;

        /*
            0. not initialized
            1. class created                                    -> InitializeProxy()
            2. controls constructed; suppressed(true)           -> ConstructElement()
            3. initialize controls                              -> InitializeControls()
            4. pull down values from spec                       -> Reset()
            5. apply properties                                 -> Refresh()
            6. layout                                           -> DoLayout()
        */

        protected int m_proxyDevelopmentAge = 0;

        /*
         *  A T T A C H E R   /   D E T A C H E R   S T A T E S
         */
        protected bool m_hasAttachedEvents;

        // this should only be set to true once; this is an attacher state
        protected bool m_hasSetAttachEvents = false;

        // this should only be set to true once; this is a detacher state
        protected bool m_hasSetDetachEvents = false;

        // NOTE: can put bits in for keeping the state but there is a PairCollection for this too
        //       just use the collections and use this method for the common case
        public ControlProxy()
        {
            // Allocates every log and stack up front so the debug properties and the attach/detach
            // bookkeeping never meet null. The container and grouping objects stay null until
            // something assigns them.
            m_proxyDevelopmentAge = 0;
            m_methods = new PairCollection();
            m_control = null;
            m_label = null;
            m_childIndex = new Dictionary<IControlProxy, int>();
            m_detachersStack = new PairCollection();
            m_attachersStack = new PairCollection();
            m_attemptedAttachments = new PairCollection();
            m_attemptedDetachments = new PairCollection();
            m_enableGuiStack = new Stack<DateTime>();
            m_childrenAreaSize = new System.Drawing.Size(0, 0);
        }

        protected virtual IControlProxyStatus getNewProxyStatus()
        {
            // Factory hook that lets a subclass return a richer status type from VerifyStatus.
            return new ControlProxyStatus();
        }

        protected virtual Size getChildrenMaxSize(object parent)
        {
            return m_childrenAreaSize;
        }

        public virtual void VerifyStatus(int developmentAge, bool expectReady, bool recurse, out IControlProxyStatus status)
        {
            // The base implementation ignores all inputs and reports a fresh default status.
            status = getNewProxyStatus();
        }

        /// <summary>
        /// The Get*Object accessors map roles onto the raw fields. The container receives children
        /// and scrolls, while the control is styled, sized, added and fires events. A subclass
        /// overrides these when a role lives on a different object.
        /// </summary>
        public virtual object GetContainerObject()
        {
            return m_container; 
        }

        public virtual object GetStylableObject()
        {
            return m_control; 
        }

        public virtual object GetSizableObject()
        {
            return m_control;
        }

        public virtual object GetObjectToAddTo()
        {
            return m_container;
        }

        public virtual object GetLabelObject()
        {
            return m_label;
        }

        public virtual object GetAddableObject()
        {
            return m_control;
        }

        public virtual object GetEventFiringObject()
        {
            return m_control;
        }

        public virtual List<string> GetAnalysisDetail()
        {
            List<string> details = new List<string>();
            // Needs ViewSpec to be set. The second line formats a Size with its ToString, so in
            // the base class it reads Scrollable: {Width=0, Height=0}.
            details.Add(GetType().FullName + " " + ViewSpec.FullType + " " + ViewSpec.Name + "\r\n");
            details.Add(String.Format("Scrollable: {0}\r\n", GetScrollableSize()));
            return details;
        }

        /*
         *  proxies not initialized are ready to attach
         *  m_detachersStack.Count == 0; attach only after all detachers are done
         *  
         *  to DETACH a proxy you need to call DetachEvents(...) with an associated ControlProxyMethods
         *  once it is detached you will need to call AttachEvents(..) at it's associated ControlProxyMethod
         *    as a way to RE-ATTACH.
         */

        public virtual bool HasNoEventWaits()
        {
            // True when no detach is outstanding. ConstructElement leaves one detach, through
            // SuppressUpdates, until the next AttachEvents call, for example the one made by
            // AllowUpdates inside DoLayout.
            return m_detachersStack.Count == 0;
        }

        public virtual bool CanAttach()
        {
            // Also needs Reset to have run, so right after ConstructElement this is false on both
            // counts.
            return HasNoEventWaits() && m_hasInitialized;
        }

        /// <summary>
        /// True once any of control, container or grouping exists; a label on its own does not
        /// count.
        /// </summary>
        public virtual bool CanDetach()
        {
            // can only detach live controls; if all constructed detach is fine
            return m_control != null || m_container != null || m_controlGrouping != null;
        }

        public virtual void AttachEvents(ControlProxyMethods attacher)
        {
            // Records the attach in both the permanent attempted log and the live attacher stack,
            // then cancels one outstanding detach if there is one. Trace: after ConstructElement,
            // detachers are 1 and attachers 0; after AllowUpdates, detachers are 0 and attachers
            // 1.
            m_hasSetAttachEvents = true;

            m_attemptedAttachments.Push(new PairC(DateTime.Now, attacher));
            m_attachersStack.Push(new PairC(DateTime.Now, attacher));
            if (m_detachersStack.Count > 0)
            {
                m_detachersStack.Pop();
            }
        }

        public virtual void DetachEvents(ControlProxyMethods detacher)
        {
            // Mirror of AttachEvents: it pushes a detacher and cancels one live attacher if
            // present.
            m_hasSetDetachEvents = true;

            m_detachersStack.Push(new PairC(DateTime.Now, detacher));
            if (m_attachersStack.Count > 0)
            {
                m_attachersStack.Pop();
            }
        }

        protected virtual bool shouldWarnABoutMisMatchEvents()
        {
            return false;
        }

        public virtual void SuppressUpdates()
        {
            // Pairs a GUI disable with a detach record. AllowUpdates undoes both, so the two must
            // be called in balance for IsGuiUpdatesEnabled to return true.
            enableGuiUpdates(false);

            DetachEvents(ControlProxyMethods.SuppressUpdates);
        }

        public virtual void AllowUpdates()
        {
            enableGuiUpdates(true);

            AttachEvents(ControlProxyMethods.AllowUpdates);
        }

        public virtual void SuppressLayouts()
        {
        }

        public virtual void Layout()
        {
            // Runs the three phases only when Reset and Refresh have both run since the last
            // ConstructElement. Otherwise nothing happens, and no log entry is written.
            if (IsReadyToLayout())
            {
                PreLayout();
                DoLayout(); 
                PostLayout();
            }
        }

        public virtual void PreLayout()
        {
            // this is usually called to arrange things before/a call to layout, the whole point of
            // COMM is to allow proxy users to call these independently
        }

        public virtual void PostLayout()
        {
            // same thing as PreLayout above
        }

        // override only
        public virtual void DoIntermediateUpdates()
        {
        }

        public virtual void DoLayout()
        {
            // Re-enables updates before anything else, even when the proxy is not ready to lay
            // out, so calling DoLayout directly also closes the suppression opened by
            // ConstructElement.
            AllowUpdates();
            m_methods.Push(new PairC(DateTime.Now, ControlProxyMethods.DoLayout));

            // Checked again because DoLayout can be called on its own, bypassing the check in
            // Layout.
            if (IsReadyToLayout())
            {
                doLayout();
            }

            // Set to 6 with no guard, so the stage reaches 6 even when the guarded earlier steps
            // left it lower.
            m_proxyDevelopmentAge = 6;
        }

        protected virtual void doLayout()
        {
        }

        /*
         *  gui suspension depth is the depth of m_enableGuiStack; if m_guiSuspendDepth == 0 then no user
         *  call-enabled gui updates have been issued
         */
        public virtual bool IsGuiUpdatesEnabled()
        {
            // Needs no outstanding detach, at least one live attach, a depth of zero or more, and
            // no pending disable. Trace: after ConstructElement then DoLayout, these are 0, 1, 0
            // and 0, giving true. Right after ConstructElement they are 1, 0, -1 and 1, giving
            // false.
            return m_detachersStack.Count == 0 && m_attachersStack.Count > 0 && m_guiSuspendDepth >= 0 
                    && m_enableGuiStack.Count == 0; // user calls to enable updates have happened
        }
        
        /*
         *  when enable disablegui is used the code bits are used like
         *  if (IsGuiUpdatesEnabled()) enableGuiUpdates(false); // keeping track
         *  ...
         *  if (!IsGuiUpdatesEnabled()) enableGuiUpdates(true); // keeping track
         *  this has no effect on gui proxies that choose to call SuspendUpdates/AlloUpates using the stack to track
         *  
         *  typically the call to layout depends on the user call order and items as depicted above
         */
        protected virtual void enableGuiUpdates(bool enable)
        {
            if (enable)
            {
                // An enable with no pending disable still raises the depth. For example, a second
                // AllowUpdates leaves the depth at 1 and the stack empty, so the depth can go
                // above zero.
                m_guiSuspendDepth++;
                if (m_enableGuiStack.Count > 0)
                {
                    m_enableGuiStack.Pop();
                }
            }
            else
            {
                // Each disable pushes a timestamp. Two disables followed by one enable leave the
                // depth at -1 and one stack entry, so GuiUpdatesEnabled stays false.
                m_guiSuspendDepth--;
                m_enableGuiStack.Push(DateTime.Now);
            }
        }

        public virtual void InitializeProxy()
        {
            m_methods.Push(new PairC(DateTime.Now, ControlProxyMethods.InitializeProxy));
            // Clears the parent link and starts the stage count at 1, the value the guarded stage
            // updates in the later steps depend on.
            m_hasAttachedToParent = false;
            m_proxyDevelopmentAge = 1;
        }

        public virtual void ConstructElement()
        { 
            // Clears readiness so that Layout and CanAttach wait for a fresh Reset and Refresh
            // after the controls are rebuilt.
            m_hasInitialized = false;
            m_hasUpdated = false;
            m_hasPerformedLayout = false;
            m_methods.Push(new PairC(DateTime.Now, ControlProxyMethods.ConstructElement));
            // Subclasses create their raw objects in constructControls. SuppressUpdates follows,
            // so the new objects start in the detached, GUI-disabled state.
            constructControls(); 

            /*
             *  all controls/containers are attached to events - must detach them
             */
            SuppressUpdates();

            // Moves to stage 2 only if InitializeProxy ran first. From stage 0 it stays at 0, and
            // the later guarded steps also leave it at 0 until DoLayout sets 6.
            if (m_proxyDevelopmentAge > 0)
            {
                m_proxyDevelopmentAge = 2;
            }
        }

        public virtual void Reparent()
        {
            m_methods.Push(new PairC(DateTime.Now, ControlProxyMethods.Reparent));

            // Parent is worked out again from the ViewSpec on each access here. The proxy counts
            // as attached only if, after the parent's Add, the parent's rebuilt Children list
            // contains it. With the base Add, which only logs, that depends on the ViewSpec tree
            // already listing this proxy.
            if (Parent != null)
            {
                Parent.Add(this);
            
                if (Parent.Children.Contains(this))
                {
                    m_hasAttachedToParent = true;
                    AddedToParent(Parent);
                }
            }
        }

        public virtual void MinimalReset()
        {
            // Pulls visibility, enabled, checked, selection, colors and font, but no sizes,
            // margins, positions or label. It does not mark the proxy as initialized.
            m_methods.Push(new PairC(DateTime.Now, ControlProxyMethods.MinimalReset));
            PullDownValuesOfVisible();
            PullDownValuesOfNonSizable();
        }

        /// <summary>
        ///     the contract (interface) here is you call PullDownValues to get values then Refresh()
        /// </summary>
        public virtual void Refresh()
        {
            // Applies the values and marks the proxy as updated, the second condition
            // IsReadyToLayout needs.
            m_methods.Push(new PairC(DateTime.Now, ControlProxyMethods.Refresh));
            ApplyProperties();
            m_hasUpdated = true;

            // Moves to stage 5 only from stage 4 or later. A Refresh after DoLayout takes the
            // stage back from 6 to 5.
            if (m_proxyDevelopmentAge > 3)
            {
                m_proxyDevelopmentAge = 5;
            }
        }

        public virtual void SetMargins(int left, int right, int top, int bottom)
        {
            // Ignored when HasMargins is false. The setters clear the pin flags, so pinned margins
            // must be pinned again after this call.
            if (HasMargins)
            {
                LeftMargin = left;
                RightMargin = right;
                TopMargin = top;
                BottomMargin = bottom;
            }
        }

        public virtual void SetPadding(int left, int right, int top, int bottom)
        {
            // Ignored when HasPadding is false; it clears the padding pin flags in the same way.
            if (HasPadding)
            {
                LeftPadding = left;
                RightPadding = right;
                TopPadding = top;
                BottomPadding = bottom;
            }
        }

        /// <summary>
        /// Applies Proxy's size, layout, sizable items; overrides should call this FIRST and then set items such as fonts.
        /// </summary>
        public virtual void ApplyProperties()
        {
            // Each unpinned value is assigned again through its own virtual setter. An override of
            // a setter can therefore push the value to the real control, while the base setters
            // only store it.
            m_methods.Push(new PairC(DateTime.Now, ControlProxyMethods.ApplyProperties));

            // The size group is skipped entirely while m_hasSetSize is true, whatever the
            // individual width and height flags say.
            if (!m_hasSetSize)
            {
                if (!m_hasSetWidth) Width = m_width;
                if (!m_hasSetHeight) Height = m_height;

                if (!m_hasSetMinimumWidth) MinimumWidth = m_minimumWidth;
                if (!m_hasSetMinimumHeight) MinimumHeight = m_minimumHeight;

                if (!m_hasSetMaximumWidth) MaximumWidth = m_maximumWidth;
                if (!m_hasSetMaximumHeight) MaximumHeight = m_maximumHeight;
            }

            if (HasPadding)
            {
                if (!m_hasSetPaddingLeft) LeftPadding = m_leftPadding;
                if (!m_hasSetPaddingRight) RightPadding = m_rightPadding;
                if (!m_hasSetPaddingTop) TopPadding = m_topPadding;
                if (!m_hasSetPaddingBottom) BottomPadding = m_bottomPadding;
            }

            if (HasMargins)
            {
                if (!m_hasSetMarginLeft) LeftMargin = m_leftMargin;
                if (!m_hasSetMarginRight) RightMargin = m_rightMargin;
                if (!m_hasSetMarginTop) TopMargin = m_topMargin;
                if (!m_hasSetMarginBottom) BottomMargin = m_bottomMargin;
            }

            // Alignment and Dock are applied again only when pinned, the reverse of the other
            // groups. Since InitializeControls clears both flags, they are skipped until a caller
            // pins them.
            if (HasAlignment && m_hasSetAlignment) Alignment = m_alignment;
            if (HasDocking && m_hasSetDocking) Dock = m_dockAlignment;

            if (CanHaveLabel && !m_hasSetLabel) Label = m_labelStr;

            if (HasVisible && !m_hasSetVisible) Visible = m_visible;
            if (HasEnabled && !m_hasSetEnabled) Enabled = m_enabled;

            if (HasExpanded && !m_hasSetExpanded) Expanded = m_expanded;
            if (HasChecked && !m_hasSetChecked) Checked = m_checked;

            if (HasSelected)
            {
                if (!m_hasSetSelectedIndex) SelectedIndex = m_selectedIndex;
                if (!m_hasSetSelected) Selected = m_selected;
                if (!m_hasSetSelectedId) SelectedId = m_selectedId;
            }

            if (HasTextFont && !m_hasSetTextFont) TextFont = m_textFont;
            if (HasBackColor && !m_hasSetBackColor) BackColor = m_backColor;
            if (HasTextColor && !m_hasSetTextColor) TextColor = m_textColor;

            if (HasLocation)
            {
                // proxy proxy can set these always (default -1) but specs cannot have HasLocation TRUE
                if (!m_hasSetLeftPosition) LeftPosition = m_leftPosition;
                if (!m_hasSetTopPosition) TopPosition = m_topPosition;
            }

            // Cleared last because every setter call above set it to true again.
            m_hasAnyChanges = false;
        }

        /// <summary>
        /// Inter-proxy relationships: Adds a proxy through the proxy's parent's child container so user code only has to call proxy.Add(...)
        /// </summary>
        public virtual void Add(IControlProxy child)
        {
            // The base implementation only logs the call; no child is stored in this class.
            m_methods.Push(new PairC(DateTime.Now, ControlProxyMethods.Add));
        }

        protected bool m_hasAttachedToParent;
        public virtual void AddedToParent(IControlProxy parent)
        {
            m_methods.Push(new PairC(DateTime.Now, ControlProxyMethods.AddedToParent));
            m_hasAttachedToParent = true;
        }

        /// <summary>
        /// Is called before parent container is disposed; should set static members / events to null etc
        /// </summary>
        public virtual void PrepareToBeDestroyed()
        {
            m_methods.Push(new PairC(DateTime.Now, ControlProxyMethods.PrepareToBeDestroyed));
        }

        /// <summary>
        /// This method should cause m_control and m_container (if applicable) all objects referencing m_control be set to null
        /// </summary>
        public virtual void DestroyElement()
        {
            // Destroys child proxies depth-first through the Children list built from the
            // ViewSpec, skipping null downlinks. The base implementation does not null its own raw
            // fields.
            m_methods.Push(new PairC(DateTime.Now, ControlProxyMethods.DestroyElement));

            foreach (IControlProxy child in Children)
            {
                if (child != null)
                {
                    child.DestroyElement();
                }
            }

            Children.Clear();

            m_hasAttachedToParent = false;
        }

        public virtual void InitializeControls()
        { 
            m_methods.Push(new PairC(DateTime.Now, ControlProxyMethods.InitializeControls));
            // Unpins every listed value and marks changes as pending, so the next Reset pulls
            // these values from the ViewSpec and the next ApplyProperties applies them again.
            m_hasSetSize = false;
            m_hasSetPaddingLeft = false;
            m_hasSetPaddingRight = false;
            m_hasSetPaddingTop = false;
            m_hasSetPaddingBottom = false;
            m_hasSetMarginLeft = false;
            m_hasSetMarginRight = false;
            m_hasSetMarginTop = false;
            m_hasSetMarginBottom = false;
            m_hasSetWidth = false;
            m_hasSetHeight = false;
            m_hasSetAlignment = false;
            m_hasSetDocking = false;
            m_hasSetLabel = false;
            m_hasSetVisible = false;
            m_hasSetEnabled = false;
            m_hasSetExpanded = false;
            m_hasSetChecked = false;
            m_hasSetSelected = false;
            m_hasSetSelectedIndex = false;
            m_hasSetSelectedId = false;
            m_hasSetTextColor = false;
            m_hasSetBackColor = false;
            m_hasSetTextFont = false;
            m_hasSetLeftPosition = false;
            m_hasSetTopPosition = false;
            m_hasSetMinimumWidth = false;
            m_hasSetMinimumHeight = false;
            m_hasSetMaximumWidth = false;
            m_hasSetMaximumHeight = false;
            m_hasAnyChanges = true;

            // Moves to stage 3 only when construction recorded stage 2 or more.
            if (m_proxyDevelopmentAge > 1)
            {
                m_proxyDevelopmentAge = 3;
            }
        }

        public virtual bool ActivateElement()
        { 
            m_methods.Push(new PairC(DateTime.Now, ControlProxyMethods.ActivateElement));

            // Always reports success in the base class.
            return true; 
        }

        /// <summary>
        /// Abstraction level: The Proxy is NOT modified.  Pulls values from the ViewSpec for which the values do not change after
        /// the Visitor's call to the ViewSpec's visit function.  The proxy will check/set the hasSetX values in the Visible area.
        /// </summary>
        public virtual void PullDownValuesOfVisible()
        {
            // spec can set Visible but programmatic scripts of proxies can set Visible also; this check gets Visible from ViewSpec
            if (HasVisible && !m_hasSetVisible) Visible = ViewSpec.Visible;
        }

        /// <summary>
        /// Abstraction level: The Proxy is NOT modified.  Pulls values from the ViewSpec for which the values do not change after
        /// the Visitor's call to the ViewSpec's visit function.  The proxy will check/set the hasSetX values in the Visible area.
        /// 
        /// This function is overridden by calls to the ViewSpec.PullDownValuesOfNonSizable() method for more specific updates of 
        /// proxies.  This method is used by PullDownValues() as well as when spec objects are known but static once a spec object 
        /// is not added to the vis-stack in the Visitor receiveControlProxy(...) function.
        /// </summary>
        public virtual void PullDownValuesOfNonSizable()
        {
            // Enabled, Checked and the selection values respect their pin flags. Colors and font
            // are pulled whenever supported, overwriting any value a caller assigned.
            if (HasEnabled && !m_hasSetEnabled) Enabled = ViewSpec.Enabled;

            if (HasChecked && !m_hasSetChecked) Checked = ViewSpec.Checked;

            if (HasSelected)
            {
                if (!m_hasSetSelected) Selected = ViewSpec.Selected;
                if (!m_hasSetSelectedIndex) SelectedIndex = ViewSpec.SelectedIndex;
                if (!m_hasSetSelectedId) SelectedId = ViewSpec.SelectedId;
            }

            if (HasTextColor) TextColor = ViewSpec.TextColor;
            if (HasBackColor) BackColor = ViewSpec.BackColor;
            if (HasTextFont) TextFont = ViewSpec.TextFont;
        }

        /// <summary>
        /// Abstraction level: The Proxy is NOT modified.  Pulls values from the ViewSpec for which the values do not change after
        /// the Visitor's call to the ViewSpec's visit function.  The proxy will check/set the hasSetX values in the Visible area.
        /// 
        /// This function is overridden by calls to the ViewSpec.PullDownValuesOfSizable() method for more specific updates of 
        /// proxies.  This method is used by PullDownValues() as well as when spec objects are known but static once a spec object 
        /// is not added to the vis-stack in the Visitor receiveControlProxy(...) function.
        /// </summary>
        public virtual void PullDownValuesOfSizable()
        {
            // Padding and margins honour their pin flags one side at a time, so a pinned left
            // margin survives while the other three are pulled.
            if (HasPadding)
            {
                if (!m_hasSetPaddingLeft) LeftPadding = ViewSpec.LeftPadding;
                if (!m_hasSetPaddingRight) RightPadding = ViewSpec.RightPadding;
                if (!m_hasSetPaddingTop) TopPadding = ViewSpec.TopPadding;
                if (!m_hasSetPaddingBottom) BottomPadding = ViewSpec.BottomPadding;
            }

            if (HasMargins)
            {
                if (!m_hasSetMarginLeft) LeftMargin = ViewSpec.LeftMargin;
                if (!m_hasSetMarginRight) RightMargin = ViewSpec.RightMargin;
                if (!m_hasSetMarginTop) TopMargin = ViewSpec.TopMargin;
                if (!m_hasSetMarginBottom) BottomMargin = ViewSpec.BottomMargin;
            }

            if (HasAlignment && !m_hasSetAlignment) Alignment = ViewSpec.Alignment;
            // Dock, Expanded, positions, sizes and label ignore their pin flags and are always
            // taken from the ViewSpec when the capability allows. Only padding, margins and
            // alignment honour pins here.
            if (HasDocking) Dock = ViewSpec.Dock;
            if (HasExpanded) Expanded = ViewSpec.Expanded;

            // proxy proxy can set these always (default -1) but specs cannot have HasLocation TRUE
            if (HasLocation)
            {
                LeftPosition = ViewSpec.LeftPosition;
                TopPosition = ViewSpec.TopPosition;
            }
            if (HasSize)
            {
                // The setters clear the width, height and limit pin flags as they assign.
                Width = ViewSpec.Width;
                Height = ViewSpec.Height;
                MaximumWidth = ViewSpec.MaximumWidth;
                MaximumHeight = ViewSpec.MaximumHeight;
                MinimumWidth = ViewSpec.MinimumWidth;
                MinimumHeight = ViewSpec.MinimumHeight;
            }

            // CanHaveLabel is false by default, so the base proxy never takes a label from the
            // spec.
            if (CanHaveLabel) Label = ViewSpec.Label;
        }

        /// <summary>
        /// Abstraction level: The Proxy is NOT modified.  Pulls values from the ViewSpec for which the values do not change after
        /// the Visitor's call to the ViewSpec's visit function.  The proxy will check/set the hasSetX values in the Visible area.
        /// This will NOT set values for the proxy itself - that must be done by calling ApplyProperties(...)
        /// </summary>
        public virtual void PullDownValues()
        {
            // Runs in the order visible, non-sizable, sizable. The values land only in the proxy's
            // fields; Refresh, through ApplyProperties, is what applies them.
            m_methods.Push(new PairC(DateTime.Now, ControlProxyMethods.PullDownValues));
            PullDownValuesOfVisible();
            PullDownValuesOfNonSizable();
            PullDownValuesOfSizable();
        }

        public virtual bool GetCanAddLabelObject()
        {
            return false;
        }

        public virtual void UpdateDebug()
        {
        }

        public virtual bool IsTopLevelObject()
        {
            return false;
        }

        public virtual bool IsReadyToUpdate()
        {
            // Needs only Reset, not Refresh.
            return m_hasInitialized;
        }

        /// <summary>
        /// True only after both Reset and Refresh have run since the last ConstructElement.
        /// </summary>
        public virtual bool IsReadyToLayout()
        {
            // use MinimalReset() if more is needed to update
            return m_hasInitialized && m_hasUpdated;
        }

        // getters
        public virtual object GetScrollableObject()
        {
            return m_container;
        }

        public virtual Size GetScrollableSize()
        {
            // An empty size in the base class, which GetAnalysisDetail prints.
            return new Size();
        }

        public virtual List<CBPair<string, object>> GetOrderedObjects()
        {
            // Names each distinct raw object once, for inspection. For example, if control and
            // container are the same object and the label is a separate one, the list is Control,
            // then Label.
            List<CBPair<string, object>> orderedObjs = new List<CBPair<string, object>>();

            if (m_control != null)
            {
                orderedObjs.Add(new CBPair<string, object>("Control", m_control));
            }

            if (m_container != m_control && m_container != null)
            {
                orderedObjs.Add(new CBPair<string, object>("Container", m_container));
            }

            if (m_controlGrouping != null && m_controlGrouping != m_control && m_controlGrouping != m_container)
            {
                orderedObjs.Add(new CBPair<string, object>("Grouping", m_controlGrouping));
            }

            if (m_label != null && m_label != m_control && m_label != m_container)
            {
                orderedObjs.Add(new CBPair<string, object>("Label", m_label));
            }

            return orderedObjs;
        }

        public virtual List<object> GetUpdateOrder()
        { 
            List<object> objs = new List<object>();
 
            // don't add these twice
            if (m_control != null)
            {
                objs.Add(m_control);
            }

            if (m_container != m_control && m_container != null) 
            {
                objs.Add(m_container);
            }

            // Contains drops an object already listed, so a grouping or label that is also the
            // control or container is not added twice. For example, control C, container K,
            // grouping K and a null label give [C, K].
            if (m_controlGrouping != null && !objs.Contains(m_controlGrouping))
            {
                objs.Add(m_controlGrouping);
            }

            if (m_label != null && !objs.Contains(m_label)) 
            {
                objs.Add(m_label);
            }

            return objs;
        }

        public virtual void Reset()
        {
            // PullDownValues runs before m_hasInitialized is set, so a subclass override of a
            // pull-down still sees IsReadyToUpdate as false.
            m_methods.Push(new PairC(DateTime.Now, ControlProxyMethods.Reset));
            PullDownValues();
            m_hasInitialized = true;

            // Moves to stage 4 from stage 3 or later. A Reset after layout drops the stage from 6
            // to 4.
            if (m_proxyDevelopmentAge > 2)
            {
                m_proxyDevelopmentAge = 4;
            }
        }

        public virtual void UpdateValues()
        {
            // The base implementation only logs the call.
            m_methods.Push(new PairC(DateTime.Now, ControlProxyMethods.UpdateValues));
        }

        public virtual Size GetPreferredSize()
        {
            Size prfSize = new Size();

            // Uses the maximum bounds as the preferred size and leaves any bound that is not
            // positive as 0. For example, MaximumWidth 200 and MaximumHeight -1 give 200 by 0.
            if (MaximumWidth > 0)
            {
                prfSize.Width = MaximumWidth;
            }

            if (MaximumHeight > 0)
            {
                prfSize.Height = MaximumHeight;
            }

            return prfSize;
        }

        public virtual Rectangle GetChildrenArea()
        {
            // Starts from an empty rectangle at the origin, so the union always includes (0,0). A
            // child area at (10,10) sized 5 by 5 yields (0,0) sized 15 by 15. A base-class proxy
            // with no children returns the empty rectangle, so non-zero areas come only from
            // overrides.
            Rectangle area = new Rectangle(0, 0, 0, 0);

            foreach (IControlProxy child in Children)
            {
                if (child == null)
                {
                    continue;
                }

                Rectangle childArea = child.GetChildrenArea();
                area = Rectangle.Union(area, childArea);
            }

            return area;
        }

        /// <summary>
        /// Empty hook called by ConstructElement just before SuppressUpdates; it is the place for a
        /// subclass to build m_control, m_container and related objects.
        /// </summary>
        protected virtual void constructControls() 
        { 
        }

        protected virtual void constructLabel()  
        {
        }

        public virtual void PostAddControlToParent(IControlProxy parent)  
        {
        }

        public virtual void PostAddChildControl(IControlProxy child) { }

        protected virtual void activateElement()
        {
        }
    }
}

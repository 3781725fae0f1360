using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Drawing;
using System.ComponentModel;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Singletons;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    public abstract class NodeViewSpec : GuiSpec, IViewSpec, IViewBuilder, ITreeNodeViewSpec, IStateApplierUser, System.Collections.IEnumerable
    {
        #region -------------Fields and Properties-----------------

        protected string m_controlIdentifier;
        protected bool m_neverCanBeBusy;
        protected bool m_busy;    //Helps determine whether to momentarily freeze control when repopulating.
        protected bool m_passEventsToActions;
        protected bool m_dontCheckTriggers;

        protected bool m_pipeEnabled;
        protected bool m_pipeVisible;
        protected bool m_pipeChecked;
        protected bool m_pipeSelected;
        protected bool m_pipeExpanded;

        protected bool m_skipCloseOut;
        protected bool m_skipApply;
        protected bool m_skipPlay;
        protected bool m_skipRefresh;
        protected bool m_skipBusy;
        protected bool m_skipInitialize;
        protected bool m_skipControl;
        protected bool m_skipEvents;
        protected bool m_skipRebuild;
        protected bool m_skipReset;
        protected bool m_skipValidation;
        protected bool m_skipActivate;


        protected IControlProxy m_control = null;
        protected IGuiSpecSystem m_specSystem = null;
        protected ControlTypes m_type;

        protected string m_rules;
        protected string m_ruleKeys;
        protected string m_buddyId = null;
        protected string m_referenceTypeId = null;
        protected bool m_isManuallyBuilt;

        protected List<string> m_applierProperties;
        protected List<string> m_applierTests;
        protected List<string> m_appliersRunAt;
        protected List<string> m_appliersPullAt;

        protected bool m_isInitialized;

        protected bool m_handleAutoContext;

        protected IStateApplierContainer m_stateApplier = null;

        protected bool m_isReadyForUserInput;
        protected string m_eventWatcher;
        protected List<string> m_eventWatcherEvents;
        protected List<List<string>> m_eventWatcherEventsRecent;

        protected bool m_autoDarken, m_setAutoSizeAtLayout;


        /// <summary>
        /// Gets or sets whether this viewspec is busy.
        /// </summary>
        public virtual bool IsBusy
        {
            get
            {
                // NeverCanBeBusy overrides the stored flag, so IsBusy reads false even after being
                // set to true.
                return !NeverCanBeBusy && m_busy;
            }
            set
            {
                m_busy = value;
            }
        }

        /// <summary>
        /// Gets or sets whether this viewspec can never be set busy.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        [Category("NodeViewSpec")]
        [Description("If true, this spec can never be quieted via busy.")]
        public virtual bool NeverCanBeBusy
        {
            get
            {
                return m_neverCanBeBusy;
            }
            set
            {
                m_neverCanBeBusy = value;
            }
        }

        /// <summary>
        /// Gets or sets whether a context menu is generated when appropriate.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        [Category("NodeViewSpec")]
        [Description("If true, generate a menu when appropriate.")]
        public virtual bool HandleAutoContext
        {
            get
            {
                return m_handleAutoContext;
            }
            set
            {
                m_handleAutoContext = value;
                
            }
        }

        /// <summary>
        /// Gets or sets the identifier used by the control to find criteria for
        /// population and build you via a call to BuildSpec() in GuiSpecManager.Instance.GetSpecUsingControlAlgorithm.
        /// </summary>
        [StateProperty(FieldTypes.Text)]
        [Category("NodeViewSpec")]
        [Description("Identifier for the control.")]
        public virtual string ControlIdentifier
        {
            get
            {
                return m_controlIdentifier;
            }
            set
            {
                m_controlIdentifier = value;
            }
        }

        [Category("DEBUG")]
        [Description("The main methods run on viewspec.")]
        public virtual string MethodsRun
        {
            get
            {
                return StringUtilities.JoinByComma(m_methodsRun);
            }
            set
            {
                m_methodsRun = StringUtilities.SplitByComma(value);
            }
        }

        [Category("DEBUG")]
        [Description("The comm type associated with this viewspec.")]
        public virtual List<string> MethodsRunAsList
        {
            get
            {
                return m_methodsRun;
            }
            set
            {
                m_methodsRun = value;
            }
        }

        /// <summary>
        /// Gets the control type.
        /// </summary>
        [StateProperty(FieldTypes.Text)]
        [Category("NodeViewSpec")]
        [Description("This is the control type.")]
        public virtual ControlTypes ControlType
        {
            get
            {
                return m_type;
            }
        }

        /// <summary>
        /// Gets or sets the control proxy that populates and synchronizes the control
        /// based on the control type.
        /// </summary>
        [Category("NodeViewSpec")]
        [Description("This is the user control proxy associated with this spec.")]
        public virtual IControlProxy ControlProxy
        {
            get
            {
                // With SkipControl set, the proxy is hidden from callers and assignments are
                // ignored. The field itself keeps any earlier control.
                if (m_skipControl == true)
                {
                    return null;
                }

                return m_control;
            }
            set
            {
                if (m_skipControl == false)
                {
                    m_control = value;
                }
            }
        }


        /// <summary>
        /// Gets or sets the reference comm that we need to create this spec based on the comm.
        /// </summary>
        [StateProperty(FieldTypes.Text)]
        [Category("NodeViewSpec")]
        [Description("The comm type associated with this viewspec.")]
        public virtual string ReferenceTypeId
        {
            get
            {
                return m_referenceTypeId;
            }
            set
            {
                m_referenceTypeId = value;
            }
        }

        /// <summary>
        /// Gets or sets the reference guid for the buddy gui object that this spec is associated with.
        /// You can allow the control factory take care of setting this value based on the ControlIdentifier
        /// or you can set it manually.
        /// </summary>
        [StateProperty(FieldTypes.Text)]
        [Category("NodeViewSpec")]
        [Description("The path of the associated buddy widget.")]
        public virtual string BuddyId
        {
            get
            {
                return m_buddyId;
            }
            set
            {
                m_buddyId = value;
            }
        }

        /// <summary>
        /// Gets or sets the paths of the rules this viewspec uses.
        /// </summary>
        [StateProperty(FieldTypes.Text)]
        [Category("NodeViewSpec")]
        [Description("Paths to rules.")]
        public virtual string Rules
        {
            get
            {
                return m_rules;
            }
            set
            {
                m_rules = value;
            }

        }

        /// <summary>
        /// Gets or sets the name of the rule keys the rules are to use.
        /// </summary>
        [StateProperty(FieldTypes.Text)]
        [Category("NodeViewSpec")]
        [Description("Keys to use to locate rules.")]
        public virtual string RuleKeys
        {
            get
            {
                return m_ruleKeys;
            }
            set
            {
                m_ruleKeys = value;
            }

        }

        /// <summary>
        /// Gets or sets whether this is visible or hidden from the user.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        [Category("NodeViewSpec")]
        [Description("Is visible in view?")]
        public override bool Visible
        {
            get
            {
                return base.Visible;
            }
            set
            {
                base.Visible = value;
                // The value reaches the control only when piping is on, the control is not skipped
                // and the spec is not closing. Otherwise the control's HasSetVisible flag is
                // cleared.
                if (m_skipControl == false && !IsClosingOut && m_pipeVisible && ControlProxy != null)
                {
                    ControlProxy.Visible = value;
                }
                else
                {
                    if (ControlProxy != null)
                    {
                        ControlProxy.HasSetVisible = false;
                    }
                }
            }
        }

        /// <summary>
        /// Gets or sets whether the viewspec's visible state is piped
        /// down to the control.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        [Category("Piped")]
        [Description("If true, push visible state down to control when set.")]
        public virtual bool PipeVisible
        {
            get
            {
                return m_pipeVisible;
            }
            set
            {
                m_pipeVisible = value;
            }
        }

        /// <summary>
        /// Gets or sets whether this viewspec's actions are listening to 
        /// the control.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        [Category("NodeViewSpec")]
        [Description("Are the actions listening?")]
        public virtual bool PassEventsToActions
        {
            get
            {
                return m_passEventsToActions;
            }
            set
            {
                m_passEventsToActions = value;
            }
        }

        /// <summary>
        /// Gets or sets whether the triggers of this viewspec are skipped
        /// when handling events.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        [Category("NodeViewSpec")]
        [Description("Are the actions listening?")]
        public virtual bool DontCheckTriggers
        {
            get
            {
                return m_dontCheckTriggers;
            }
            set
            {
                m_dontCheckTriggers = value;
            }
        }

        /// <summary>
        /// Gets or sets whether this is expanded or hidden from the user.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        [Category("NodeViewSpec")]
        [Description("Is expanded in view?")]
        public override bool Expanded
        {
            get
            {
                return base.Expanded;
            }
            set
            {
                base.Expanded = value;
                // This follows the same rule as Visible: the value is pushed only when piping is
                // on, and HasSetExpanded is cleared otherwise.
                if (m_skipControl == false && !IsClosingOut && m_pipeExpanded && ControlProxy != null)
                {
                    ControlProxy.Expanded = value;
                }
                else
                {
                    if (ControlProxy != null)
                    {
                        ControlProxy.HasSetExpanded = false;
                    }
                }
            }
        }

        /// <summary>
        /// Gets or sets whether the viewspec's Expanded state is piped
        /// down to the control.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        [Category("Piped")]
        [Description("If true, push Expanded state down to control when set.")]
        public virtual bool PipeExpanded
        {
            get
            {
                return m_pipeExpanded;
            }
            set
            {
                m_pipeExpanded = value;
            }
        }

        /// <summary>
        /// Gets or sets whether this viewspec is in manual mode or
        /// automatic mode.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        [Category("NodeViewSpec")]
        [Description("Is this build manually?")]
        public virtual bool IsManuallyBuilt
        {
            get
            {
                return m_isManuallyBuilt;
            }
            set
            {
                m_isManuallyBuilt = value;
            }
        }

        /// <summary>
        /// Gets or sets whether this is enabled or disabled from the user.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        [Category("NodeViewSpec")]
        [Description("Is enabled in view?")]
        public override bool Enabled
        {
            get
            {
                return base.Enabled;
            }
            set
            {
                base.Enabled = value;
                // This follows the same rule as Visible, applied to Enabled and HasSetEnabled.
                if (m_skipControl == false && !IsClosingOut && m_pipeEnabled && ControlProxy != null)
                {
                    ControlProxy.Enabled = value;
                }
                else
                {
                    if (ControlProxy != null)
                    {
                        ControlProxy.HasSetEnabled = false;
                    }
                }
            }

        }

        /// <summary>
        /// Gets or sets whether the viewspec's Enabled state is piped
        /// down to the control.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        [Category("Piped")]
        [Description("If true, push Expanded state down to control when set.")]
        public virtual bool PipeEnabled
        {
            get
            {
                return m_pipeEnabled;
            }
            set
            {
                m_pipeEnabled = value;
            }
        }

        /// <summary>
        /// Gets or sets whether this is checked or hidden from the user.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        [Category("NodeViewSpec")]
        [Description("Is checked in view?")]
        public override bool Checked
        {
            get
            {
                return base.Checked;
            }
            set
            {
                base.Checked = value;
                // This follows the same rule as Visible, applied to Checked and HasSetChecked.
                if (m_skipControl == false && !IsClosingOut && m_pipeChecked && ControlProxy != null)
                {
                    ControlProxy.Checked = value;
                }
                else
                {
                    if (ControlProxy != null)
                    {
                       ControlProxy.HasSetChecked = false;
                    }
                }
            }
        }

        /// <summary>
        /// Gets or sets whether the viewspec's Checked state is piped
        /// down to the control.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        [Category("Piped")]
        [Description("If true, push Checked state down to control when set.")]
        public virtual bool PipeChecked
        {
            get
            {
                return m_pipeChecked;
            }
            set
            {
                m_pipeChecked = value;
            }
        }

        /// <summary>
        /// Gets or sets whether this is selected or hidden from the user.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        [Category("NodeViewSpec")]
        [Description("Is selected in view?")]
        public override bool Selected
        {
            get
            {
                return base.Selected;
            }
            set
            {
                base.Selected = value;
                // This follows the same rule as Visible, applied to Selected and HasSetSelected.
                if (m_skipControl == false && !IsClosingOut && m_pipeSelected && ControlProxy != null)
                {
                    ControlProxy.Selected = value;
                }
                else
                {
                    if (ControlProxy != null)
                    {
                        ControlProxy.HasSetSelected = false;
                    }
                }
            }
        }

        /// <summary>
        /// Gets or sets whether the viewspec's Selected state is piped
        /// down to the control.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        [Category("Piped")]
        [Description("If true, push Selected state down to control when set.")]
        public virtual bool PipeSelected
        {
            get
            {
                return m_pipeSelected;
            }
            set
            {
                m_pipeSelected = value;
            }
        }

        [StateProperty(FieldTypes.Text)]
        [Category("Applier")]
        [Description("Comma delimited list of property names.")]
        public virtual string ApplierProperties
        {
            get
            {
                return StringUtilities.JoinByComma(m_applierProperties);
            }
            set
            {
                m_applierProperties = StringUtilities.SplitByComma(value);
            }
        }

        [StateProperty(FieldTypes.Text)]
        [Category("Applier")]
        [Description("Comma delimited list of applier branching tests.")]
        public virtual string ApplierTests
        {
            get
            {
                return StringUtilities.JoinByComma(m_applierTests);
            }
            set
            {
                m_applierTests = StringUtilities.SplitByComma(value);
            }
        }

        [StateProperty(FieldTypes.Text)]
        [Category("Applier")]
        [Description("Determines when to merge state.")]
        public virtual string AppliersRunAt
        {
            get
            {
                return StringUtilities.JoinByComma(m_appliersRunAt);
            }
            set
            {
                m_appliersRunAt = StringUtilities.SplitByComma(value);
            }
        }

        [StateProperty(FieldTypes.Text)]
        [Category("Applier")]
        [Description("")]
        public virtual string AppliersPullAt
        {
            get
            {
                return StringUtilities.JoinByComma(m_appliersPullAt);
            }
            set
            {
                m_appliersPullAt = StringUtilities.SplitByComma(value);
            }
        }

        [Category("NodeViewSpec")]
        [Description("If true, then the control can fire events.")]
        public virtual bool IsInitialized
        {
            get
            {
                return m_isInitialized;
            }
            set
            {
                m_isInitialized = value;
            }
        }

        [Category("DEBUG")]
        [Description("The object that applies new properties in batch.")]
        public virtual IStateApplierContainer StateApplier
        {
            get
            {
                // The getter keeps the applier's name matching the spec, renaming it on read if
                // the spec was renamed.
                if (m_stateApplier != null && m_stateApplier.Name != this.Name)
                {
                    m_stateApplier.Name = this.Name;
                }
                
                return m_stateApplier;
            }
        }

        //
        // Commands

        [Browsable(false)]
        [Category("NodeViewSpec")]
        [Description("This is the list of user control executors.")]
        public virtual List<IExecutionContainer> Executors
        {
            get
            {
                return GetCommChildren<IExecutionContainer>(false);
            }
        }

        [Browsable(false)]
        [Category("NodeViewSpec")]
        [Description("This is the list of executor triggers.")]
        public virtual List<ICommandBase> Triggers
        {
            get
            {
                return GetCommChildren<ICommandBase>(false);
            }
        }

        //
        // ChildSpecs


        [Browsable(false)]
        public virtual IContainerComm Anchors
        {
            get
            {
                // The anchor container is created on first access and stored as a child named
                // "Anchors".
                if (!Contains("Anchors"))
                {
                    Add("Anchors", new Welvoro.Comm.Containers.SimpleContainerComm());
                }

                return (IContainerComm)this["Anchors"];
            }
        }

        /// <summary>
        /// Reference to the previously created viewspec system that this
        /// viewspec is a part of.  This is set when this viewspec is given
        /// to a system.
        /// </summary>
        [Browsable(false)]
        public virtual IGuiSpecSystem SpecSystem
        {
            get
            {
                // First check for the parent
                if (m_specSystem == null)
                {
                    ICommBase item = Parent;
                    while (item != null)
                    {
                        if (item is IGuiSpecSystem)
                        {
                            m_specSystem = (IGuiSpecSystem)item;
                            break;
                        }
                        item = item.Parent;
                    }
                }

                return m_specSystem;
            }
            set
            {
                m_specSystem = value;
            }
        }

        [StateProperty(FieldTypes.Boolean)]
        [Category("Skips")]
        [Description("If true, skip this.")]
        public virtual bool SkipReset
        {
            get
            {
                return m_skipReset;
            }
            set
            {
                m_skipReset = value;
            }
        }

        [StateProperty(FieldTypes.Boolean)]
        [Category("Skips")]
        [Description("If true, skip this.")]
        public virtual bool SkipValidation
        {
            get
            {
                return m_skipValidation;
            }
            set
            {
                m_skipValidation = value;
            }
        }

        [StateProperty(FieldTypes.Boolean)]
        [Category("Skips")]
        [Description("If true, skip this.")]
        public virtual bool SkipActivate
        {
            get
            {
                return m_skipActivate;
            }
            set
            {
                m_skipActivate = value;
            }
        }


        [StateProperty(FieldTypes.Boolean)]
        [Category("Skips")]
        [Description("If true, skip this.")]
        public virtual bool SkipEvents
        {
            get
            {
                return m_skipEvents;
            }
            set
            {
                m_skipEvents = value;
            }
        }


        [StateProperty(FieldTypes.Boolean)]
        [Category("Skips")]
        [Description("If true, skip this.")]
        public virtual bool SkipControl
        {
            get
            {
                return m_skipControl;
            }
            set
            {
                m_skipControl = value;
            }
        }


        [StateProperty(FieldTypes.Boolean)]
        [Category("Skips")]
        [Description("If true, skip this.")]
        public virtual bool SkipInitialize
        {
            get
            {
                return m_skipInitialize;
            }
            set
            {
                m_skipInitialize = value;
            }
        }

        [StateProperty(FieldTypes.Boolean)]
        [Category("Skips")]
        [Description("If true, skip this.")]
        public virtual bool SkipRebuild
        {
            get
            {
                return m_skipRebuild;
            }
            set
            {
                m_skipRebuild = value;
            }
        }

        [StateProperty(FieldTypes.Boolean)]
        [Category("Skips")]
        [Description("If true, skip this.")]
        public virtual bool SkipBusy
        {
            get
            {
                return m_skipBusy;
            }
            set
            {
                m_skipBusy = value;
            }
        }


        [StateProperty(FieldTypes.Boolean)]
        [Category("Skips")]
        [Description("If true, skip this.")]
        public virtual bool SkipRefresh
        {
            get
            {
                return m_skipRefresh;
            }
            set
            {
                m_skipRefresh = value;
            }
        }

        [StateProperty(FieldTypes.Boolean)]
        [Category("Skips")]
        [Description("If true, skip this.")]
        public virtual bool SkipPlay
        {
            get
            {
                return m_skipPlay;
            }
            set
            {
                m_skipPlay = value;
            }
        }


        [StateProperty(FieldTypes.Boolean)]
        [Category("Skips")]
        [Description("If true, skip this.")]
        public virtual bool SkipApply
        {
            get
            {
                return m_skipApply;
            }
            set
            {
                m_skipApply = value;
            }
        }

        [StateProperty(FieldTypes.Boolean)]
        [Category("Skips")]
        [Description("If true, skip this.")]
        public virtual bool SkipCloseOut
        {
            get
            {
                return m_skipCloseOut;
            }
            set
            {
                m_skipCloseOut = value;
            }
        }

        [StateProperty(FieldTypes.Boolean)]
        [Category("NodeViewSpec")]
        [Description("Freeze and darken during busy")]
        public virtual bool AutoDarken
        {
            get
            {
                return m_autoDarken;
            }
            set
            {
                m_autoDarken = value;
            }
        }


        [StateProperty(FieldTypes.Boolean)]
        [Category("NodeViewSpec")]
        [Description("set autosize=true during DoLayout")]
        public virtual bool SetAutoSizeAtLayout
        {
            get
            {
                return m_setAutoSizeAtLayout;
            }
            set
            {
                m_setAutoSizeAtLayout = value;
            }
        }
        #endregion -------------Fields and Properties-----------------

        [StateProperty(FieldTypes.Text)]
        [Category("Event")]
        [Description("The comm type associated with this viewspec.")]
        public virtual string PropertyWatcher
        {
            get { return m_eventWatcher; }
            set { m_eventWatcher = value; }
        }
  
        [StateProperty(FieldTypes.Text)]
        [Category("Event")]
        [Description("List of properties for which watcher listens.")]
        public virtual string PropertyWatcherEvents
        {
            get { return StringUtilities.JoinByComma(m_eventWatcherEvents); }
            set { m_eventWatcherEvents = StringUtilities.SplitByComma(value); }
        }

        [Category("DEBUG")]
        [Description("The most recent property events handled.")]
        public virtual List<List<string>> PropertyWatcherEventsRecent
        {
            get { return m_eventWatcherEventsRecent; }
            set { m_eventWatcherEventsRecent = value; }
        }



        #region -------------constructors/destructors-----------------

        public NodeViewSpec()
            : base()
        {
            m_applierTests = new List<string>();
            m_applierProperties = new List<string>();
            m_appliersRunAt = new List<string>();
            // By default appliers run at UpdateSpec and pull at ApplyValues.
            m_appliersRunAt.Add("UpdateSpec");  // default value
            m_appliersPullAt = new List<string>();
            m_appliersPullAt.Add("ApplyValues");  // default value
            m_isManuallyBuilt = false;  // Default is automatic mode.
            m_isInitialized = false;

            m_eventWatcherEvents = new List<string>();
            m_eventWatcherEventsRecent = new List<List<string>>();

            // Label is cached once per instance, and the check avoids adding it twice when the
            // base already lists it.
            if (!m_cacheFields.Contains("Label"))
            {
                m_cacheFields.Add("Label");
            }

            // Specs that are neither jumps nor roots get their own state applier.
            if (!(this is Welvoro.Comm.Context.IStateApplierJump) && !(this is RootNodeViewSpec))
            {
                m_stateApplier = new Welvoro.Comm.Context.StateApplierContainer();
                m_stateApplier.Name = "StateApplier";
            }
        }



        #endregion -------------constructors/destructors-----------------

        #region -------------Methods-----------------


        /// <summary>
        /// Default return is true, but use this to inform pipes to not destroy
        /// the control, which will be a result of proxy.Destroy.
        /// </summary>
        /// <returns></returns>
        public virtual bool CanRemoveProxy()
        {
            return true;
        }

        /// <summary>
        /// Sets every skip flag. SkipBusy is not touched by this method or by UnSkipAll.
        /// </summary>
        public virtual void SkipAll()
        {
            m_skipCloseOut = true;
            m_skipApply = true;
            m_skipPlay = true;
            m_skipRefresh = true;
            m_skipInitialize = true;
            m_skipControl = true;
            m_skipEvents = true;
            m_skipRebuild = true;
            m_skipReset = true;
            m_skipValidation = true;
            m_skipActivate = true;
        }

        public virtual void UnSkipAll()
        {
            m_skipCloseOut = false;
            m_skipApply = false;
            m_skipPlay = false;
            m_skipRefresh = false;
            m_skipInitialize = false;
            m_skipControl = false;
            m_skipEvents = false;
            m_skipRebuild = false;
            m_skipReset = false;
            m_skipValidation = false;
            m_skipActivate = false;
        }


        /// <summary>
        /// Controls whether an item can be added to this object.
        /// </summary>
        /// <param name="itemComm">The item in question.</param>
        /// <returns>True if permitted, false if not.</returns> 
        public override bool CanAddObject(ICommBase itemComm)
        {
            return true;
        }

        /// <summary>
        /// Gets the data using the DataPath.
        /// </summary>
        /// <param name="context">The owning context.</param>
        /// <returns>A list of ICommBase.</returns>
        [Welvoro.Comm.Base.LaunchableMethod("IViewSpec")]
        public virtual List<ICommBase> GetData(Welvoro.Comm.Context.ICommContext context)
        {
            // An empty DataPath always gives an empty list without searching.
            if (string.IsNullOrEmpty(DataPath))
            {
                return new List<ICommBase>();
            }

            List<ICommBase> listOfData = PathComm.FindObjects(DataPath, false, m_isDataPathAGuid, context);
            
            // if we don't have data yet, see if we have an Aid and can get the data.
            if (!string.IsNullOrEmpty(DataPath) && (listOfData.Count == 0 || listOfData[0] == this))
            {
                if (context.GetObject("Aid") != null)
                {
                    IGuiSetupAid aid = (IGuiSetupAid)context.GetObject("Aid");
                    if (listOfData.Count == 0)
                    {
                        listOfData.Add(aid.GetData(DataPath, context));
                    }
                    else
                    {
                        listOfData[0] = aid.GetData(DataPath, context);
                    }
                    // Returns immediately, so the buddy fallback below is used only when the
                    // context has no "Aid".
                    return listOfData;
                }
            }
            // This is the second fallback: the buddy is looked up by BuddyId. It is used only if
            // the buddy implements IGuiSetupAid; otherwise the original result, possibly empty or
            // just this spec, is returned.
            if (!string.IsNullOrEmpty(DataPath) && (listOfData.Count == 0 || listOfData[0] == this))
            {
                if (!string.IsNullOrEmpty(BuddyId))
                {
                    IGuidComm buddy = SearchManager.Instance.GetGuidById<IGuidComm>(BuddyId, context);
                    if (buddy is IGuiSetupAid)
                    {
                        IGuiSetupAid aid = (IGuiSetupAid)buddy;
                        if (listOfData.Count == 0)
                        {
                            listOfData.Add(aid.GetData(DataPath, context));
                        }
                        else
                        {
                            listOfData[0] = aid.GetData(DataPath, context);
                        }
                    }
                }
            }

            return listOfData;
        }
        /// <summary>
        /// Gets the buddy object using the BuddyId.
        /// </summary>
        /// <param name="context">The owning context.</param>
        /// <returns>The buddy object, or null if none is found.</returns>
        [Welvoro.Comm.Base.LaunchableMethod("IViewSpec")]
        public virtual ICommBase GetBuddy(Welvoro.Comm.Context.ICommContext context)
        {
            if (string.IsNullOrEmpty(BuddyId))
            {
                return null;
            }

            List<ICommBase> listOfData = Welvoro.Comm.Singletons.SearchManager.Instance.PathSearch(BuddyId, context);

            ICommBase found = null;
            // A "/" buddy with no search hits and an unknown id both give null. Only the first hit
            // is returned when several match.
            if (listOfData.Count > 0 || BuddyId == "/")
            {
                if (listOfData.Count > 0)
                {
                    found = listOfData[0];
                }
            }

            return found;
        }
        /// <summary>
        /// Gets the data using the DataPath.
        /// </summary>
        /// <param name="context">The owning context.</param>
        /// <returns>A map of the found data by name.</returns>
        [Welvoro.Comm.Base.LaunchableMethod("IViewSpec")]
        public virtual Dictionary<string, ICommBase> GetDataMap(Welvoro.Comm.Context.ICommContext context)
        {
            Dictionary<string, ICommBase> dataMap = new Dictionary<string, ICommBase>();
            List<ICommBase> listOfData = Welvoro.Comm.Singletons.SearchManager.Instance.PathSearch(DataPath, context);

            foreach (ICommBase data in listOfData)
            {
                // Entries are keyed by Name, so a later result with a duplicate name overwrites an
                // earlier one.
                dataMap[data.Name] = data;
            }

            return dataMap;
        }

        /// <summary>
        /// Use this method to rebuild the controls and bring them
        /// up to date, from rebuilding through layout.
        /// </summary>
        /// <remarks>Expect that the state is already set correctly.</remarks>
        /// <param name="context">The ICommContext containing objects and data associated with the state.</param>
        /// <param name="recurse">Not used; child specs are always included.</param>
        [Welvoro.Comm.Base.LaunchableMethod("IViewSpec")]
        public virtual void RebuildControls(Welvoro.Comm.Context.ICommContext context, bool recurse)
        {
            // Order matters: the controls must exist before initialization, be reset before values
            // are refreshed, and be laid out last. The recurse argument is ignored and true is
            // always passed.
            Rebuild(context, true);
            InitializeControl(context, true);
            Reset(context, true);
            RefreshValues(context, true);
            PerformLayout(context, true);
        }


        /// <summary>
        /// Use this method to completely start again new from
        /// building specs all the way to applying and refreshing the control.
        /// </summary>
        /// <remarks>Expect that the state is already set correctly.</remarks>
        /// <param name="context">The ICommContext containing objects and data associated with the state.</param>
        /// <param name="recurse">Not used; child specs are always included.</param>
        [Welvoro.Comm.Base.LaunchableMethod("IViewSpec")]
        public virtual void RedoAll(Welvoro.Comm.Context.ICommContext context, bool recurse)
        {
            // Runs the spec phases (build, initialize, update) before the control phases, so the
            // controls are built from up-to-date specs.
            BuildSpec(context, true);
            InitializeSpec(context, true);
            UpdateSpec(context, true);
            Rebuild(context, true);
            InitializeControl(context, true);
            Reset(context, true);
            RefreshValues(context, true);
            PerformLayout(context, true);
        }





        /// <summary>
        /// Initializes the control with any built-in controls that have data bound or event handlers attached.
        /// </summary>
        /// <param name="context">The ICommContext containing objects and data associated with the state.</param>
        /// <param name="recurse">True if this spec should perform for child specs.</param>
        [Welvoro.Comm.Base.LaunchableMethod("IViewSpec")]
        public virtual void InitializeControl(Welvoro.Comm.Context.ICommContext context, bool recurse)
        {
            // With SkipControl set, nothing is initialized and IsInitialized and ready-for-input
            // are left as they were.
            if (m_skipControl == true)
            {
                return;
            }

            // Input is considered not ready until ReadyForUserInput is called after
            // initialization.
            m_isReadyForUserInput = false;

            bool reAttach = false;
            // This uses the field rather than the ControlProxy property. The field is already
            // known to be usable here because SkipControl was checked above.
            if (m_control != null)
            {
                reAttach = true;
                m_control.DetachEvents(ControlProxyMethods.ViewInitializeControl);
            }

            try
            {
                initializeControl(context);
                if (m_control != null)
                {
                    m_control.Reparent();
                }
                // Set before the children are initialized, so a child that checks its parent sees
                // it as initialized.
                IsInitialized = true;
                if (recurse)
                {

                    foreach (IViewSpec childSpec in this.GetCommChildren<IViewSpec>(false))
                    {
                        childSpec.InitializeControl(context, recurse);
                    }
                }
                // Parent notifications come after the children are initialized, so the parent sees
                // a fully built child control.
                if (m_control != null && m_control.Parent != null)
                {
                    m_control.Parent.PostAddChildControl(m_control);
                    m_control.PostAddControlToParent(m_control.Parent);
                }
            }
            catch (Exception e)
            {
                context.CurrentApplication.GetMessageLibrary().AddException(e, "InitializeControl", context);
            }
            finally
            {
                // Events are re-attached only if a control existed before the call. A control
                // created during initialization stays detached until AttachEvents runs.
                if (reAttach && m_control != null)
                {
                    m_control.AttachEvents(ControlProxyMethods.ViewInitializeControl);
                }
            }
        }



        /// <summary>
        /// Initializes the controls of the control proxy.
        /// </summary>
        /// <param name="context">The ICommContext containing objects and data associated with the state.</param>
        public virtual void initializeControl(Welvoro.Comm.Context.ICommContext context)
        {
            if (ControlProxy != null )
            {
                ControlProxy.InitializeControls();
            }
        }

        /// <summary>
        /// Builds this container.
        /// </summary>
        /// <remarks>Expect that the state is already set correctly, which can be from generation
        /// of this spec by the GuiSpecManager.</remarks>
        /// <param name="context">The ICommContext containing objects and data associated with the state.</param>
        /// <param name="recurse">True if this spec should perform for child specs.</param>
        [Welvoro.Comm.Base.LaunchableMethod("IViewSpec")]
        public override void BuildSpec(Welvoro.Comm.Context.ICommContext context, bool recurse)
        {
            bool reAttach = false;
            if (ControlProxy != null)
            {
                reAttach = true;
                ControlProxy.DetachEvents(ControlProxyMethods.ViewBuildSpec);
            }

            try
            {
                context.CurrentNode = this;
                context.AddObjectItem("ViewSpec", this);
                runExecutors(context, "BuildSpec", new Dictionary<string, object>());
                base.BuildSpec(context, recurse);
                runExecutors(context, "PostBuildSpec", new Dictionary<string, object>());
            }
            catch (Exception e)
            {
                context.CurrentApplication.GetMessageLibrary().AddException(e, "BuildSpec", context);
            }
            finally
            {
                if (reAttach && ControlProxy != null)
                {
                    ControlProxy.AttachEvents(ControlProxyMethods.ViewBuildSpec);
                }
            }
        }

        /// <summary>
        /// Initializes this spec.  Places where this method is called should have been rerun BuildSpec first.
        /// This is benefited my removing all child specs -- it is only after BuildSpec that the control 
        /// matches the spec.
        /// </summary>
        /// <remarks>Expect that the state is already set correctly, which can be from generation
        /// of this spec or reinitialization by the GuiSpecManager.</remarks>
        /// <param name="context">The ICommContext containing objects and data associated with the state.</param>
        /// <param name="recurse">True if this spec should perform for child specs.</param>
        [Welvoro.Comm.Base.LaunchableMethod("IViewSpec")]
        public override void InitializeSpec(Welvoro.Comm.Context.ICommContext context, bool recurse)
        {
            // The applier name is kept in step with the spec name even when initialization is
            // skipped.
            if (StateApplier != null)
            {
                StateApplier.Name = this.Name;
            }
            if (m_skipInitialize)
            {
                return;
            }

            bool reAttach = false;
            if (ControlProxy != null)
            {
                reAttach = true;
                ControlProxy.DetachEvents(ControlProxyMethods.ViewInitializeSpec);
            }

            try
            {

                context.CurrentNode = this;
                context.AddObjectItem("ViewSpec", this);
                runExecutors(context, "InitializeSpec", new Dictionary<string, object>());
                // Spec properties are refreshed before the event handler is attached and before
                // the children initialize.
                refreshSpecProperties(context);
                if (!m_skipEvents)
                {
                    // When the parent is a linker, the handler is registered on the parent of the
                    // linked spec, not on the linker. The three-way order decides where events
                    // from this spec are heard. CloseOut removes the handler along the same route.
                    if (Parent is ILinkerViewSpec)
                    {
                        ((IViewSpec)((ILinkerViewSpec)Parent).GetLinkedViewSpec(context).Parent).AddEventHandler(this);
                    }
                    else if (Parent is IViewSpec)
                    {
                        ((IViewSpec)Parent).AddEventHandler(this);
                    }
                    else if (SpecSystem != null)
                    {
                        SpecSystem.AddEventHandler(this);
                    }
                }
                base.InitializeSpec(context, recurse);
                runExecutors(context, "PostInitializeSpec", new Dictionary<string, object>());
            }
            catch (Exception e)
            {
                context.CurrentApplication.GetMessageLibrary().AddException(e, "InitializeSpec", context);
            }
            finally
            {
                if (reAttach && ControlProxy != null)
                {
                    ControlProxy.AttachEvents(ControlProxyMethods.ViewInitializeSpec);
                }
            }

        }

        protected override void initializeSpec(Welvoro.Comm.Context.ICommContext context)
        {
            base.initializeSpec(context);
        }

        protected override void buildChildSpecs(Welvoro.Comm.Context.ICommContext context)
        {
            base.buildChildSpecs(context);
        }

        /// <summary>
        /// Updates all the specs.
        /// </summary>
        /// <remarks>Expect that the state is already set correctly, which can be from generation
        /// or initialization of this spec.</remarks>
        /// <param name="context">The ICommContext containing objects and data associated with the state.</param>
        /// <param name="recurse">True if this spec should perform for child specs.</param>
        [Welvoro.Comm.Base.LaunchableMethod("IViewSpec")]
        public override void UpdateSpec(Welvoro.Comm.Context.ICommContext context, bool recurse)
        {
            try
            {

                context.CurrentNode = this;
                context.AddObjectItem("ViewSpec", this);
                runExecutors(context, "UpdateSpec", new Dictionary<string, object>());
                base.UpdateSpec(context, recurse);
                runExecutors(context, "PostUpdateSpec", new Dictionary<string, object>());
            }
            catch (Exception e)
            {
                context.CurrentApplication.GetMessageLibrary().AddException(e, "UpdateSpec", context);
            }
        }




        [Welvoro.Comm.Base.LaunchableMethod("IViewSpec")]
        public virtual string GetStateApplierSummary(Welvoro.Comm.Context.ICommContext context, bool recurse)
        {
            IStateApplierContainer stateApplier = StateApplier;
            return string.Empty;
        }

        /// <summary>
        /// Rebuild is called when the viewspec is opened and created.
        /// Otherwise, it is typically not called.
        /// It is not called for any automated rebuild, meaning that 
        /// when one control proxy is removed and then added elsewhere, typically
        /// it is recycled.  When the density thing is done, then a different
        /// control would be added.
        /// </summary>
        /// <param name="context">The ICommContext containing objects and data associated with the state.</param>
        /// <param name="recurse">True if this spec should perform for child specs.</param>
        [Welvoro.Comm.Base.LaunchableMethod("IViewSpec")]
        public virtual void Rebuild(Welvoro.Comm.Context.ICommContext context, bool recurse)
        {
            if (m_skipRebuild)
            {
                return;
            }

            bool reAttach = false;
            if (ControlProxy != null)
            {
                reAttach = true;
                ControlProxy.DetachEvents(ControlProxyMethods.ViewRebuild);
            }

            try
            {

                context.CurrentNode = this;
                context.AddObjectItem("ViewSpec", this);
                runExecutors(context, "Rebuild", new Dictionary<string, object>());
                rebuild(context);
                if (recurse)
                {
                    foreach (IViewSpec childSpec in this.GetCommChildren<IViewSpec>(false))
                    {
                        childSpec.Rebuild(context, recurse);
                    }
                }
                runExecutors(context, "PostRebuild", new Dictionary<string, object>());
            }
            catch (Exception e)
            {
                context.CurrentApplication.GetMessageLibrary().AddException(e, "Rebuild", context);
            }
            finally
            {
                if (reAttach && ControlProxy != null)
                {
                    ControlProxy.AttachEvents(ControlProxyMethods.ViewRebuild);
                }
            }
        }

        protected virtual void rebuild(Welvoro.Comm.Context.ICommContext context)
        {
            if (m_skipControl == false)
            {
                // The old element is destroyed before a new control is requested, unless
                // CanRemoveProxy is overridden to keep it. In that case the old element is not
                // destroyed.
                if (CanRemoveProxy() && this.m_control != null)
                {
                    m_control.DestroyElement();
                }
                // Every rebuild replaces m_control, even with null when no control type matches.
                m_control = GuiSpecManager.Instance.GetNewControl(this);

                if (m_control != null)
                {
                    m_control.InitializeProxy();
                    m_control.ConstructElement();
                }
            }
        }

        /// <summary>
        /// The number of outstanding suspend requests.
        /// </summary>
        int m_suspendsAttempted = 0;

        /// <summary>
        /// This is useful because a batch update to state appliers
        /// can cause reentrancy (recursion) to during performlayout
        /// which subsequently cases reintialization.  The reintialization
        /// would cause the state appliers to be updated, which would
        /// then result in an appplystate causing infinite recursion.
        /// TO solve this, there is now and attempt to set/reset the 
        /// postponed state before performing any initialization.
        /// </summary>
        /// <param name="context"></param>
        public virtual void SuspendGuiUpdates(Welvoro.Comm.Context.ICommContext context)
        {
            SuspendGuiUpdates(false, context);
        }


        /// <summary>
        /// This is useful because a batch update to state appliers
        /// can cause reentrancy (recursion) to during performlayout
        /// which subsequently cases reintialization.  The reintialization
        /// would cause the state appliers to be updated, which would
        /// then result in an appplystate causing infinite recursion.
        /// TO solve this, there is now and attempt to set/reset the 
        /// postponed state before performing any initialization.
        /// </summary>
        /// <param name="recurse">True if this spec should perform for child specs.</param>
        /// <param name="context"></param>
        [Welvoro.Comm.Base.LaunchableMethod("IViewSpec")]
        public virtual void SuspendGuiUpdates(bool recurse, Welvoro.Comm.Context.ICommContext context)
        {
            // The counter moves before the skip check, so every suspend is counted even when the
            // control is skipped. Each call must be matched by one ResumeGuiUpdates call. For
            // example, two suspends followed by one resume leave the count at 1, and updates stay
            // suppressed.
            m_suspendsAttempted++;
            if (m_skipControl == true)
            {
                return;
            }

            // SuppressUpdates reaches the control only on the first request. Nested suspends do
            // not suppress the control again; they only raise the counter.
            if (!m_wantSuspend)
            {
                if (m_control != null)
                {
                    m_control.SuppressUpdates();
                }
            }
            // Each child keeps its own counter, so a recursive suspend must be paired with a
            // recursive resume.
            if (recurse)
            {
                foreach (IViewSpec childSpec in GetCommChildren<IViewSpec>(false))
                {
                    childSpec.SuspendGuiUpdates(true, context);
                }
            }
            m_wantSuspend = true;
        }


        private bool m_wantSuspend=false;

        /// <summary>
        /// Allows checking the suspended state of this object.
        /// </summary>
        /// <param name="context">The ICommContext containing objects and data associated with the state.</param>
        /// <returns>True if suspended.</returns>
        [Welvoro.Comm.Base.LaunchableMethod("IViewSpec")]
        public virtual bool IsWantingSuspend(Welvoro.Comm.Context.ICommContext context)
        {
            return (m_wantSuspend);
        }

        /// <summary>
        /// Allows checking the suspended state of this object or ancestors.
        /// </summary>
        /// <param name="context">The ICommContext containing objects and data associated with the state.</param>
        /// <returns>True if suspended.</returns>
        [Welvoro.Comm.Base.LaunchableMethod("IViewSpec")]
        public virtual bool IsSuspended(Welvoro.Comm.Context.ICommContext context)
        {
            // A spec counts as suspended if it or any IViewSpec ancestor wants suspension. This is
            // why PerformLayout on a child does nothing while a parent is suspended.
            if (m_wantSuspend)
            {
                return true;
            }
            if (Parent is IViewSpec)
            {
                return ((IViewSpec)Parent).IsSuspended(context);
            }
            return false;
        }



        public virtual void ResumeGuiUpdates(Welvoro.Comm.Context.ICommContext context)
        {
            ResumeGuiUpdates(false, context);
        }

        /// <summary>
        /// This is useful because a batch update to state appliers
        /// can cause reentrancy (recursion) to during performlayout
        /// which subsequently cases reintialization.  The reintialization
        /// would cause the state appliers to be updated, which would
        /// then result in an appplystate causing infinite recursion.
        /// TO solve this, there is now and attempt to set/reset the 
        /// postponed state before performing any initialization.
        /// </summary>
        /// <param name="recurse">True if this spec should perform for child specs.</param>
        /// <param name="context">The ICommContext containing objects and data associated with the state.</param>
        [Welvoro.Comm.Base.LaunchableMethod("IViewSpec")]
        public virtual void ResumeGuiUpdates(bool recurse, Welvoro.Comm.Context.ICommContext context)
        {
            // Updates are allowed again, and m_wantSuspend cleared, only when this decrement
            // brings the count back to zero. Any other value leaves the control suppressed.
            m_suspendsAttempted--;
            if (m_suspendsAttempted==0 && m_skipControl == false)
            {
                if (m_control != null)
                {
                    m_control.AllowUpdates();
                }
                m_wantSuspend = false;
            }
            // Children are resumed whether or not this spec reached zero, because each child
            // compares against its own counter.
            if (recurse)
            {
                foreach (IViewSpec childSpec in GetCommChildren<IViewSpec>(false))
                {
                    childSpec.ResumeGuiUpdates(true, context);
                }
            }
        }


        /// <summary>
        /// Refreshes the control with visual attributes that have data binded.
        /// </summary>
        /// <param name="context">The ICommContext containing objects and data associated with the state.</param>
        /// <param name="recurse">True if this spec should perform for child specs.</param>
        [Welvoro.Comm.Base.LaunchableMethod("IViewSpec")]
        public virtual void ApplyValues(Welvoro.Comm.Context.ICommContext context, bool recurse)
        {
            if (m_skipApply)
            {
                return;
            }

            bool reAttach = false;
            if (ControlProxy != null)
            {
                reAttach = true;
                ControlProxy.DetachEvents(ControlProxyMethods.ViewApplyValues);
            }

            try
            {

                context.CurrentNode = this;
                context.AddObjectItem("ViewSpec", this);
                runExecutors(context, "ApplyValues", new Dictionary<string, object>());
                applyValues(context);
                if (recurse)
                {
                    foreach (IViewSpec childSpec in this.GetCommChildren<IViewSpec>(false))
                    {
                        childSpec.ApplyValues(context, true);
                    }
                }
                runExecutors(context, "PostApplyValues", new Dictionary<string, object>());
            }
            catch (Exception e)
            {
                context.CurrentApplication.GetMessageLibrary().AddException(e, "ApplyValues", context);
            }
            finally
            {
                if (reAttach && ControlProxy != null)
                {
                   ControlProxy.AttachEvents(ControlProxyMethods.ViewApplyValues);
                }
            }
        }

        protected virtual void applyValues(Welvoro.Comm.Context.ICommContext context)
        {
            // Updating values uses the m_control field directly, after checking SkipControl.
            if (m_skipControl == false && m_control != null)
            {
                m_control.UpdateValues();
            }
        }

        /// <summary>
        /// Check AttachMinimalReset of any controlproxies to see
        /// if they have side effects when invoked.
        /// </summary>
        /// <param name="context"></param>
        /// <param name="recurse"></param>
        [Welvoro.Comm.Base.LaunchableMethod("IViewSpec")]
        public virtual void MinimalReset(Welvoro.Comm.Context.ICommContext context, bool recurse)
        {
            if (ControlProxy != null)
            {
                ControlProxy.MinimalReset();
            }
            if (recurse)
            {
                foreach (IViewSpec childSpec in this.GetCommChildren<IViewSpec>(false))
                {
                    childSpec.MinimalReset(context, true);
                }
            }
        }


        /// <summary>
        /// Refreshes the control with visual attributes that have data binded.
        /// </summary>
        /// <param name="context">The ICommContext containing objects and data associated with the state.</param>
        /// <param name="recurse">True if this spec should perform for child specs.</param>
        [Welvoro.Comm.Base.LaunchableMethod("IViewSpec")]
        public virtual void RefreshValues(Welvoro.Comm.Context.ICommContext context, bool recurse)
        {
            if (m_skipRefresh)
            {
                return;
            }

            bool reAttach = false;
            if (ControlProxy != null)
            {
                reAttach = true;
                ControlProxy.DetachEvents(ControlProxyMethods.ViewRefreshValues);
            }
            
            try
            {

                context.CurrentNode = this;
                context.AddObjectItem("ViewSpec", this);
                runExecutors(context, "RefreshValues", new Dictionary<string, object>());
                refreshSpecProperties(context);
                refreshValues(context);
                if (recurse)
                {
                    foreach (IViewSpec childSpec in this.GetCommChildren<IViewSpec>(false))
                    {
                        childSpec.RefreshValues(context, true);
                    }
                }
                runExecutors(context, "PostRefreshValues", new Dictionary<string, object>());
            }
            catch (Exception e)
            {
                context.CurrentApplication.GetMessageLibrary().AddException(e, "RefreshValues", context);
            }
            finally
            {
                if (reAttach && ControlProxy != null)
                {
                    ControlProxy.AttachEvents(ControlProxyMethods.ViewRefreshValues);
                }
            }
        }

        protected virtual void refreshValues(Welvoro.Comm.Context.ICommContext context)
        {
            if (m_skipControl == false && m_control != null)
            {
                m_control.Refresh();
            }
        }

        protected virtual void refreshSpecProperties(Welvoro.Comm.Context.ICommContext context)
        {
            // depends on object type need to refresh specific properties.
            // for example, facets setting element.
        }


        /// <summary>
        /// Perform layout.
        /// </summary>
        /// <param name="context">The ICommContext containing objects and data associated with the state.</param>
        /// <param name="recurse">True if this spec should perform for child specs.</param>
        [Welvoro.Comm.Base.LaunchableMethod("IViewSpec")]
        public virtual void PerformLayout(Welvoro.Comm.Context.ICommContext context, bool recurse)
        {
            // Layout is skipped entirely while this spec or any ancestor is suspended. A caller
            // that resumes has to run PerformLayout again to catch up.
            if (IsSuspended(context) || m_skipControl == true)
            {
                return;
            }
            // Unlike the other lifecycle methods, there is no reAttach flag here. Events are
            // re-attached in finally whenever a control exists at that point, even one created
            // during layout.
            if (m_control != null)
            {
                m_control.DetachEvents(ControlProxyMethods.PerformLayout);
            }

            try
            {

                PreLayout(context, recurse);
                InnerDoLayout(context, recurse);
                PostLayout(context, recurse);
            }
            catch (Exception e)
            {
                context.CurrentApplication.GetMessageLibrary().AddException(e, "PerformLayout", context);
            }
            finally
            {
                if (m_control != null)
                {
                    m_control.AttachEvents(ControlProxyMethods.PerformLayout);
                }
            }
        }

        /// <summary>
        ///Pre Layout.
        /// </summary>
        /// <param name="context">The ICommContext containing objects and data associated with the state.</param>
        /// <param name="recurse">True if this spec should perform for child specs.</param>
        [Welvoro.Comm.Base.LaunchableMethod("IViewSpec")]
        public virtual void PreLayout(Welvoro.Comm.Context.ICommContext context, bool recurse)
        {
            if (m_skipControl)
            {
                return;
            }

            try
            {
                preLayout(context);
                if (recurse)
                {
                    foreach (var item in this.GetCommChildren<IViewSpec>(false))
                    {
                        item.PreLayout(context, recurse);
                    }
                }
            }
            catch (Exception e)
            {
                context.CurrentApplication.GetMessageLibrary().AddException(e, "PreLayout", context);
            }
        }


        /// <summary>
        /// Post Layout.
        /// </summary>
        /// <param name="context">The ICommContext containing objects and data associated with the state.</param>
        /// <param name="recurse">True if this spec should perform for child specs.</param>
        [Welvoro.Comm.Base.LaunchableMethod("IViewSpec")]
        public virtual void PostLayout(Welvoro.Comm.Context.ICommContext context, bool recurse)
        {
            if (m_skipControl )
            {
                return;
            }

            try
            {
                postLayout(context);
                if (recurse)
                {
                    foreach (var item in this.GetCommChildren<IViewSpec>(false))
                    {
                        item.PostLayout(context, recurse);
                    }
                }
            }
            catch (Exception e)
            {
                context.CurrentApplication.GetMessageLibrary().AddException(e, "PostLayout", context);
            }
        }


        /// <summary>
        /// Do the layout.
        /// </summary>
        /// <param name="context">The ICommContext containing objects and data associated with the state.</param>
        /// <param name="recurse">True if this spec should perform for child specs.</param>
        public virtual void InnerDoLayout(Welvoro.Comm.Context.ICommContext context, bool recurse)
        {
            // Layout of this spec and all its children is skipped when SkipRefresh is set.
            if (m_skipRefresh)
            {
                return;
            }

            try
            {
                doLayout(context);
                if (recurse)
                {

                    foreach (var item in this.GetCommChildren<IViewSpec>(false))
                    {
                        item.InnerDoLayout(context, recurse);
                    }
                }
            }
            catch (Exception e)
            {
                context.CurrentApplication.GetMessageLibrary().AddException(e, "DoLayout", context);
            }
        }


        /// <summary>
        /// The default is to call the PreLayout method of the Control.  The
        /// needs of the inheriting classes should override this to complete the
        /// associated task.
        /// </summary>
        /// <param name="context">Application context</param>
        protected virtual void preLayout(Welvoro.Comm.Context.ICommContext context)
        {
            if (m_skipControl == false && m_control != null)
            {
                // In debug mode, debug info is updated before pre-layout and again after
                // post-layout.
                if (context.CurrentApplication.IsRunningInDebugMode(context))
                {
                    m_control.UpdateDebug();
                }
                m_control.PreLayout();
            }
        }

        /// <summary>
        /// The default is to call the DoLayout method of the Control.  The
        /// needs of the inheriting classes should override this to complete the
        /// associated task.
        /// </summary>
        /// <param name="context">Application context</param>
        protected virtual void doLayout(Welvoro.Comm.Context.ICommContext context)
        {
            if (m_skipControl == false && m_control != null)
            {
                m_control.DoLayout();
            }
        }

        /// <summary>
        /// The default is to call the PostLayout method of the Control.  The
        /// needs of the inheriting classes should override this to complete the
        /// associated task.
        /// </summary>
        /// <param name="context">Application context</param>
        protected virtual void postLayout(Welvoro.Comm.Context.ICommContext context)
        {
            if (m_skipControl == false && m_control != null)
            {
                m_control.PostLayout();
                if (context.CurrentApplication.IsRunningInDebugMode(context))
                {
                    m_control.UpdateDebug();
                }
            }
        }

        [Welvoro.Comm.Base.LaunchableMethod("IViewSpec")]
        public virtual void DoIntermediateUpdates(Welvoro.Comm.Context.ICommContext context, bool recurse)
        {
        }

        /// <summary>
        /// Attaches the control proxy events to the respective controls.
        /// </summary>
        /// <param name="context">The ICommContext containing objects and data associated with the state.</param>
        /// <param name="recurse">True if this spec should perform for child specs.</param>
        [Welvoro.Comm.Base.LaunchableMethod("IViewSpec")]
        public virtual void AttachEvents(Welvoro.Comm.Context.ICommContext context, bool recurse)
        {
            try
            {
                if (ControlProxy != null)
                {
                    ControlProxy.AttachEvents(ControlProxyMethods.ViewAttachEvents);
                }
                if (recurse)
                {
                    foreach (IViewSpec childSpec in this.GetCommChildren<IViewSpec>(false))
                    {
                        childSpec.AttachEvents(context, true);
                    }
                }
            }
            catch (Exception e)
            {
                context.CurrentApplication.GetMessageLibrary().AddException(e, "AttachEvents", context);
            }
        }

        /// <summary>
        /// Detaches the control proxy events from the respective controls.
        /// </summary>
        /// <remarks>One reason for creating this method was to be able to leave the control,
        /// but detach to prevent processing of events (whose processing might throw).</remarks>
        /// <param name="context">The ICommContext containing objects and data associated with the state.</param>
        /// <param name="recurse">True if this spec should perform for child specs.</param>
        [Welvoro.Comm.Base.LaunchableMethod("IViewSpec")]
        public virtual void DetachEvents(Welvoro.Comm.Context.ICommContext context, bool recurse)
        {
            try
            {
                if (ControlProxy != null)
                {
                    ControlProxy.DetachEvents(ControlProxyMethods.ViewDetachEvents);
                }
                if (recurse)
                {
                    foreach (IViewSpec childSpec in this.GetCommChildren<IViewSpec>(false))
                    {
                        childSpec.DetachEvents(context, true);
                    }
                }
            }
            catch (Exception e)
            {
                context.CurrentApplication.GetMessageLibrary().AddException(e, "DetachEvents", context);
            }
        }

        /// <summary>
        /// Gets whether this spec's control is ready for user input.
        /// </summary>
        /// <returns></returns>
        [Welvoro.Comm.Base.LaunchableMethod("IViewSpec")]
        public virtual bool GetIsReadyForUserInput()
        {
            return m_isReadyForUserInput;
        }


        /// <summary>
        /// Tell this spec and its children that they are ready for end user input.
        /// </summary>
        /// <param name="context"></param>
        /// <param name="recurse"></param>
        public virtual void ReadyForUserInput(Welvoro.Comm.Context.ICommContext context, bool recurse)
        {
            try
            {
                // The flag is set before the children are visited, so a parent is ready no later
                // than its children.
                m_isReadyForUserInput = true;
                if (recurse)
                {
                    foreach (IViewSpec childSpec in this.GetCommChildren<IViewSpec>(false))
                    {
                        childSpec.ReadyForUserInput(context, true);
                    }
                }
            }
            catch (Exception e)
            {
                context.CurrentApplication.GetMessageLibrary().AddException(e, "ReadyForUserInput", context);
            }
        }

        [Welvoro.Comm.Base.LaunchableMethod("IViewSpec")]
        public virtual void ValidateValues(Welvoro.Comm.Context.ICommContext context, bool recurse)
        {
            if (m_skipValidation)
            {
                return;
            }

            bool reAttach = false;
            if (ControlProxy != null)
            {
                reAttach = true;
                ControlProxy.DetachEvents(ControlProxyMethods.ViewValidateValues);
            }

            try
            {
                context.CurrentNode = this;
                context.AddObjectItem("ViewSpec", this);
                runExecutors(context, "ValidateValues", new Dictionary<string, object>());
                validateValues(context);
                if (recurse)
                {
                    foreach (IViewSpec childSpec in this.GetCommChildren<IViewSpec>(false))
                    {
                        childSpec.ValidateValues(context, true);
                    }
                }
                runExecutors(context, "PostValidateValues", new Dictionary<string, object>());
            }
            catch (Exception e)
            {
                context.CurrentApplication.GetMessageLibrary().AddException(e, "ValidateValues", context);
            }
            finally
            {
                if (reAttach && ControlProxy != null)
                {
                    ControlProxy.AttachEvents(ControlProxyMethods.ViewValidateValues);
                }
            }
        }

        protected virtual void validateValues(Welvoro.Comm.Context.ICommContext context)
        {
        }

        [Welvoro.Comm.Base.LaunchableMethod("IViewSpec")]
        public virtual void Activate(Welvoro.Comm.Context.ICommContext context, bool recurse)
        {
            if (m_skipActivate)
            {
                return;
            }
            try
            {
                context.CurrentNode = this;
                context.AddObjectItem("ViewSpec", this);
                runExecutors(context, "Activate", new Dictionary<string, object>());
                // If activate returns false, neither the children nor PostActivate are run.
                // Subclasses use this return value to stop activation of a subtree.
                if (!activate(context))
                {
                    return;
                }
                if (recurse)
                {
                    foreach (IViewSpec childSpec in this.GetCommChildren<IViewSpec>(false))
                    {
                        childSpec.Activate(context, true);
                    }
                }
                runExecutors(context, "PostActivate", new Dictionary<string, object>());
            }
            catch (Exception e)
            {
                context.CurrentApplication.GetMessageLibrary().AddException(e, "Activate", context);
            }
        }

        protected virtual bool activate(Welvoro.Comm.Context.ICommContext context)
        {
            if (m_skipControl == false && m_control != null)
            {
                m_control.ActivateElement();
            }
            return true;
        }
        /// <summary>
        /// Play -- call this after everything is set up.
        /// </summary>
        /// <param name="context">The ICommContext containing objects and data associated with the state.</param>
        /// <param name="recurse">True if this spec should perform for child specs.</param>
        [Welvoro.Comm.Base.LaunchableMethod("IViewSpec")]
        public override void Play(Welvoro.Comm.Context.ICommContext context, bool recurse)
        {
            if (m_skipPlay)
            {
                return;
            }

            bool reAttach = false;
            if (ControlProxy != null)
            {
                reAttach = true;
                ControlProxy.DetachEvents(ControlProxyMethods.ViewPlay);
            }

            // base.Play runs with events detached but outside the try. An exception there skips
            // the catch and propagates, though finally is not reached either because it belongs to
            // the later try.
            base.Play(context, recurse);
            try
            {

                context.CurrentNode = this;
                context.AddObjectItem("ViewSpec", this);
                runExecutors(context, "Play", new Dictionary<string, object>());
                play(context);
                if (recurse)
                {
                    foreach (IViewSpec childSpec in this.GetCommChildren<IViewSpec>(false))
                    {
                        childSpec.Play(context, true);
                    }
                }
                runExecutors(context, "PostPlay", new Dictionary<string, object>());
            }
            catch (Exception e)
            {
                context.CurrentApplication.GetMessageLibrary().AddException(e, "Play", context);
            }
            finally
            {
                if (reAttach && ControlProxy != null)
                {
                    ControlProxy.AttachEvents(ControlProxyMethods.ViewPlay);
                }
            }
        }

        protected virtual void play(Welvoro.Comm.Context.ICommContext context)
        {
        }

        /// <summary>
        /// Reset.
        /// </summary>
        /// <param name="context">The ICommContext containing objects and data associated with the state.</param>
        /// <param name="recurse">True if this spec should perform for child specs.</param>
        [Welvoro.Comm.Base.LaunchableMethod("IViewSpec")]
        public virtual void Reset(Welvoro.Comm.Context.ICommContext context, bool recurse)
        {
            if (m_skipReset)
            {
                return;
            }

            bool reAttach = false;
            if (ControlProxy != null)
            {
                reAttach = true;
                ControlProxy.DetachEvents(ControlProxyMethods.ViewReset);
            }

            try
            {
                context.CurrentNode = this;
                context.AddObjectItem("ViewSpec", this);
                runExecutors(context, "Reset", new Dictionary<string, object>());
                reset(context);
                if (recurse)
                {
                    foreach (IViewSpec childSpec in this.GetCommChildren<IViewSpec>(false))
                    {
                        childSpec.Reset(context, true);
                    }
                }
                runExecutors(context, "PostReset", new Dictionary<string, object>());
            }
            catch (Exception e)
            {
                context.CurrentApplication.GetMessageLibrary().AddException(e, "Reset", context);
            }
            finally
            {
                if (reAttach && ControlProxy != null)
                {
                    ControlProxy.AttachEvents(ControlProxyMethods.ViewReset);
                }
            }
        }

        protected virtual void reset(Welvoro.Comm.Context.ICommContext context)
        {
            if (m_skipControl == false && m_control != null)
            {
               m_control.Reset();
            }

        }
        /// <summary>
        /// Prepares the control and the child specs for close out by detaching
        /// events, suppressing updates and preparing the control to be destroyed.</summary>
        /// <param name="context">The ICommContext containing objects and data associated with the state.</param>
        [Welvoro.Comm.Base.LaunchableMethod("IViewSpec")]
        public virtual void PrepareForCloseOut(Welvoro.Comm.Context.ICommContext context)
        {
            if (m_skipCloseOut)
            {
                return;
            }

            // Detaches before suppressing updates, so no events fire while the control is being
            // prepared. Children are always visited, even when this spec has no control.
            if (ControlProxy != null)
            {
                ControlProxy.DetachEvents(ControlProxyMethods.PrepareToBeDestroyed);
                ControlProxy.SuppressUpdates();
                ControlProxy.PrepareToBeDestroyed();
            }
            foreach (IViewSpec child in this.GetCommChildren<IViewSpec>(false))
            {
                child.PrepareForCloseOut(context);
            }

        }

        private Stack<CBTriplet<string, string, DateTime>> m_blockStack = null;
        /// <summary>
        /// Blocks events from being seen or handled.  Works with End...
        /// Used by debugger to block events while single stepping.
        /// </summary>
        /// <param name="context">Execution context.</param>
        /// <param name="recurse">Affects child specs.</param>
        [Welvoro.Comm.Base.LaunchableMethod("IViewSpec")]
        public virtual void StartBlockOperation(Welvoro.Comm.Context.ICommContext context, bool recurse)
        {
            if (m_blockStack == null)
            {
                m_blockStack = new Stack<CBTriplet<string, string, DateTime>>();
            }
            // Each entry records who blocked and when. Only the count matters for detaching and
            // re-attaching.
            m_blockStack.Push(new CBTriplet<string, string, DateTime>(Path, Name, DateTime.Now));
            // Only the outermost StartBlockOperation detaches events. Nested calls just push, so
            // the control stays detached until the matching number of End calls.
            if (m_blockStack.Count == 1)
            {
                if (ControlProxy != null)
                {
                    ControlProxy.DetachEvents(ControlProxyMethods.StartBlockOperation);
                }
            }
            if (recurse)
            {
                foreach (IViewSpec viewSpec in GetCommChildren<IViewSpec>(false))
                {
                    // Each child gets its own push, so child stacks stay balanced with this one.
                    viewSpec.StartBlockOperation(context, true);
                }
            }
        }


        /// <summary>
        /// Ends block operation (start...).  Remove a previous block.
        /// </summary>
        /// <param name="context">Execution context.</param>
        /// <param name="recurse">Affects child specs.</param>
        [Welvoro.Comm.Base.LaunchableMethod("IViewSpec")]
        public virtual void EndBlockOperation(Welvoro.Comm.Context.ICommContext context, bool recurse)
        {
            if (m_blockStack ==  null)
            {
                return;
            }
            // An End with nothing pushed is ignored rather than making the count go negative.
            if (m_blockStack.Count > 0)
            {
                m_blockStack.Pop();
            }
            // While outer blocks remain, this control is not re-attached. Children are ended on
            // every call, as every start pushed on them too.
            if (m_blockStack.Count == 0 && ControlProxy != null)
            {
                // Re-attaches using the same StartBlockOperation key that was used to detach.
                ControlProxy.AttachEvents(ControlProxyMethods.StartBlockOperation);
            }
            if (recurse)
            {
                foreach (IViewSpec viewSpec in GetCommChildren<IViewSpec>(false))
                {
                    viewSpec.EndBlockOperation(context, true);
                }
            }
        }


        /// <summary>
        /// Permits cleanup of resources.
        /// </summary>
        /// <param name="context">The ICommContext containing objects and data associated with the state.</param>
        [Welvoro.Comm.Base.LaunchableMethod("IViewSpec")]
        public override void CloseOut(Welvoro.Comm.Context.ICommContext context)
        {
            // With SkipCloseOut, neither executors nor handler removal nor control destruction
            // happen.
            if (!m_skipCloseOut)
            {
                context.CurrentNode = this;
                context.AddObjectItem("ViewSpec", this);
                // base.CloseOut runs first, which includes closeOut and removal from the buddy
                // aid, before this spec stops listening.
                base.CloseOut(context);

                if (Parent is ILinkerViewSpec)
                {
                    ((IViewSpec)((ILinkerViewSpec)Parent).GetLinkedViewSpec(context).Parent).RemoveEventHandler(this);
                }
                else if (Parent is IViewSpec)
                {
                    ((IViewSpec)Parent).RemoveEventHandler(this);
                }
                else if (SpecSystem != null)
                {
                    SpecSystem.RemoveEventHandler(this);
                }
                runExecutors(context, "CloseOut", new Dictionary<string, object>());
                // The control is destroyed between the CloseOut and PostCloseOut executors, so
                // PostCloseOut sees m_control as null.
                if (m_skipControl == false && m_control != null)
                {
                    m_control.DestroyElement();
                    m_control = null;
                }
                runExecutors(context, "PostCloseOut", new Dictionary<string, object>());
            }
        }


        protected override void closeOut(Welvoro.Comm.Context.ICommContext context)
        {
            // A buddy that is an IGuiSetupAid keeps a list of view specs, and this spec removes
            // itself from that list on close.
            if (!string.IsNullOrEmpty(BuddyId))
            {
                IGuidComm reference = SearchManager.Instance.GetGuidById<IGuidComm>(BuddyId, context);
                if (reference is IGuiSetupAid)
                {
                    ((IGuiSetupAid)reference).RemoveViewSpec(this, context);
                }
            }
            base.closeOut(context);
        }

        /// <summary>
        /// Keep list of event handlers on specsystem cache so that they are easier to get to.
        /// </summary>
        /// <param name="handler">The handler to keep in the cache.</param>
        public override void AddEventHandler(IBasicCommandHandler handler)
        {
            // With SkipEvents, handlers are neither registered here nor cached on the spec system.
            if (!m_skipEvents)
            {
                base.AddEventHandler(handler);
                if (SpecSystem != null)
                {
                    SpecSystem.AddEventHandlerToCache(handler);
                }
            }
        }


        /// <summary>
        /// Remove list of event handlers on specsystem cache.
        /// </summary>
        /// <param name="handler"></param>
        public override void RemoveEventHandler(IBasicCommandHandler handler)
        {
            // Removal is not gated by SkipEvents, so a handler added before SkipEvents was set can
            // still be removed.
            base.RemoveEventHandler(handler);
            if (SpecSystem != null)
            {
                SpecSystem.RemoveEventHandlerFromCache(handler);
            }
        }
        /// <summary>
        /// Handles internal events.
        /// </summary>
        /// <param name="sender">The sender of the event.</param>
        /// <param name="args">The command event argument.</param>
        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            // With SkipEvents, neither triggers, busy handling nor the base handler see the event.
            if (m_skipEvents == true)
            {
                return;
            }

            // Triggers and actions run before the built-in handling below, so they see the state
            // before the event's values are applied.
            runChildren(sender, args);
            // StartAllBusy and EndAllBusy are not filtered by target. Every listening spec
            // suspends and resumes its whole subtree, which keeps the suspend counters paired.
            if (args.CommandName == "StartAllBusy")
            {
                SuspendGuiUpdates(true, args.Context);
                IsBusy = true;
            }
            else if (args.CommandName == "EndAllBusy")
            {
                IsBusy = false;
                ResumeGuiUpdates(true, args.Context);
            }
            else if (args.CommandName == "Checked" && args.ResolveTargets().Contains(this))
            {
                // The spec is updated only when the value actually changes and the control
                // supports checking. The cast expects Data["Checked"] to be a bool.
                if (ControlProxy != null && ControlProxy.HasChecked && args.Data != null && args.Data.ContainsKey("Checked") && Checked != (bool)args.Data["Checked"])
                {
                    Checked = (bool)args.Data["Checked"];
                    // When this spec fired the event, the control already holds the value. Pushing
                    // it back is only needed for events from other senders.
                    if (sender != this)
                    {
                        ControlProxy.Checked = Checked;
                    }
                }
            }
            else if (args.CommandName == "Dropped" && args.ResolveTargets().Contains(this))  //  For when the command is addressed at THIS object OR an object upstream of THIS object.
            {
                // Dropped events addressed here need no further handling.
            }
            else if (args.CommandName == "Selected" || args.CommandName == "DoubleClicked")  //  For when the command is addressed at THIS object OR an object upstream of THIS object.
            {
                if (args.ResolveTargets().Contains(this))
                {
                    if (ControlProxy != null && ControlProxy.HasSelected && args.Data != null && args.Data.ContainsKey("Selected"))
                    {
                        // Selected is applied even when unchanged, unlike Checked. SelectedId and
                        // SelectedIndex are copied only if present.
                        Selected = (bool)args.Data["Selected"];
                        if (sender != this)
                        {
                            ControlProxy.Selected = Selected;
                        }

                        if (args.Data.ContainsKey("SelectedId"))
                        {
                            SelectedId = (string)args.Data["SelectedId"];
                            if (sender != this)
                            {
                                ControlProxy.SelectedId = SelectedId;
                            }
                        }
                        if (args.Data.ContainsKey("SelectedIndex"))
                        {
                            SelectedIndex = (int)args.Data["SelectedIndex"];
                            if (sender != this)
                            {
                                ControlProxy.SelectedIndex = SelectedIndex;
                            }
                        }
                    }
                }
            }
            else if (args.CommandName == "RunRules" && args.Data.ContainsKey("RuleAction") && args.ResolveTargets().Contains(this))  //  For when the command is addressed at THIS object OR an object upstream of THIS object.
            {
                runRules((string)args.Data["RuleAction"], args.Context);
            }
            else if (args.CommandName == "RunRule" && args.Data.ContainsKey("RuleName") && args.Data.ContainsKey("RuleAction") && args.ResolveTargets().Contains(this))  //  For when the command is addressed at THIS object OR an object upstream of THIS object.
            {
                runRule((string)args.Data["RuleName"],(string)args.Data["RuleAction"], args.Context);
            }
            else if (HandleAutoContext && args.CommandName == "MouseAction" && args.ResolveTargets().Contains(this) && (MouseActions)args.Data["MouseType"] == MouseActions.RightRelease && !string.IsNullOrEmpty(DataPath))
            {
                int x = (int)args.Data["MouseX"];
                int y = (int)args.Data["MouseY"];

                int xStart = x;
                int yStart = y;
                if (args.Data.ContainsKey("MouseLocationStartX"))
                {
                    xStart = (int)args.Data["MouseLocationStartX"];
                    yStart = (int)args.Data["MouseLocationStartY"];
                }

                // A release at a different point than the press counts as a drag, and no menu is
                // shown. Without a start location, the press and release are taken to be the same
                // point.
                if (xStart == x && yStart == y)
                {
                    List<int> location = new List<int>();
                    location.Add(x);
                    location.Add(y);
                    // The menu is placed at screen coordinates, with the DataPath passed as the
                    // object id.
                    FireShowObjectTasks(this, DataPath, new CBPair<double, double>((double)(int)args.Data["ScreenMouseX"],(double)(int)args.Data["ScreenMouseY"]), true);
                }
            }

            // The base handler runs last, for every command, including those handled above.
            base.HandleCommandEvent(sender, args);
        }

        /// <summary>
        /// Raises internal events.
        /// </summary>
        /// <param name="sender">The sender of the event.</param>
        /// <param name="args">The command event argument.</param>

        public override void RaiseEvent(ICommBase sender, CommandEventArgs args)
        {
            if (m_skipEvents == false)
            {
                base.RaiseEvent(sender, args);

                // Isolated specs record the event in the session and handle it themselves instead
                // of passing it up to the parent.
                if (IsIsolated)
                {
                    args.Context.CurrentMainApplication.Session.Commands.RecordCommandEvent(sender, args, true);
                    HandleCommandEvent(sender, args);
                }
                else
                {
                    // Non-isolated specs pass the event to a command-handling parent, unless the
                    // event itself is Isolated. Otherwise it goes straight to the spec system.
                    if (Parent is ICommandHandler && args.Mode != CommandMode.Isolated)
                    {
                        ((ICommandHandler)Parent).RaiseEvent(sender, args);
                    }
                    else if (SpecSystem != null)
                    {
                        SpecSystem.RaiseEvent(sender, args);
                    }
                }
            }
        }

        public virtual void FireMouseAction(MouseActions mouseType, Dictionary<string, object> data, bool fireEvent)
        {
            Dictionary<string, object> args = new Dictionary<string, object>();
            args["MouseType"] = mouseType;
            // Both coordinates must be present for a position to be added. For example, X=10 and
            // Y=20 give MousePos "10,20", MouseX 10 and MouseY 20.
            if (data.ContainsKey("X") && data.ContainsKey("Y"))
            {
                args["MousePos"] = String.Format("{0},{1}", (int)data["X"], (int)data["Y"]);
                args["MouseX"] = ((int)data["X"]);
                args["MouseY"] = ((int)data["Y"]);
            }
            if (data.ContainsKey("ScreenX") && data.ContainsKey("ScreenY"))
            {
                args["ScreenMousePos"] = String.Format("{0},{1}", (int)data["ScreenX"], (int)data["ScreenY"]);
                args["ScreenMouseX"] = ((int)data["ScreenX"]);
                args["ScreenMouseY"] = ((int)data["ScreenY"]);
            }
            if (data.ContainsKey("Delta"))
            {
                args["MouseDelta"] = data["Delta"];
            }
            // The presence of a modifier key is what counts; a stored value of false still sets
            // the flag.
            if (data.ContainsKey("CtrlPressed"))
            {
                args["CtrlPressed"] = true;
            }
            if (data.ContainsKey("AltPressed"))
            {
                args["AltPressed"] = true;
            }
            if (data.ContainsKey("ShiftPressed"))
            {
                args["ShiftPressed"] = true;
            }
            // WasMoving is always present in the args and defaults to false.
            args["WasMoving"] = data.ContainsKey("WasMoving") && (bool)data["WasMoving"];
            if (data.ContainsKey("Location"))
            {
                Point location = (Point)data["Location"];
                args["MouseLocationX"] = location.X;
                args["MouseLocationY"] = location.Y;
            }
            if (data.ContainsKey("StartLocation"))
            {
                Point startLocation = (Point)data["StartLocation"];
                args["MouseLocationStartX"] = startLocation.X;
                args["MouseLocationStartY"] = startLocation.Y;
            }
            // Mouse actions are always fired as Isolated, which makes runChildren accept them from
            // any sender.
            CommandMode mode = CommandMode.Isolated;
            string target = buildTarget("MouseAction", SpecSystem.CurrentContext);
            CommandEventArgs eventArgs = new CommandEventArgs("MouseAction", target, SpecSystem.CurrentContext, args, "", mode);
            FireEvent(eventArgs, fireEvent);
        }

        public virtual void FireKeyStrokeAction(KeyStrokeActions actionType, Dictionary<string, object> data, bool fireEvent)
        {
            // The caller's dictionary is copied, so later changes to the args do not reach it.
            Dictionary<string, object> args = new Dictionary<string, object>(data);
            args["KeyStrokeActionType"] = actionType;
            if (data.ContainsKey("Key"))
            {
                args["Key"] = data["Key"];
            }
            string target = buildTarget("KeyStrokeAction", SpecSystem.CurrentContext);
            CommandEventArgs eventArgs = new CommandEventArgs("KeyStrokeAction", target, SpecSystem.CurrentContext, args);
            FireEvent(eventArgs, fireEvent);
        }

        public virtual void FireRunRule(string name, string action, bool fireEvent)
        {
            Dictionary<string, object> args = new Dictionary<string, object>();
            args["RuleName"] = name;
            args["RuleAction"] = action;
            string target = buildTarget("RunRule", SpecSystem.CurrentContext);
            CommandEventArgs eventArgs = new CommandEventArgs("RunRule", target, CurrentContext, args, "", CommandMode.Isolated);
            FireEvent(eventArgs, fireEvent);
        }

        public virtual void FireRunRules(string action, bool fireEvent)
        {
            Dictionary<string, object> args = new Dictionary<string, object>();
            args["RuleAction"] = action;
            string target = buildTarget("RunRules", SpecSystem.CurrentContext);
            CommandEventArgs eventArgs = new CommandEventArgs("RunRules", target, CurrentContext, args, "", CommandMode.Isolated);
            FireEvent(eventArgs, fireEvent);

        }
        /// <summary>
        /// Fires an event using the CommandEventArgs.
        /// </summary>
        /// <param name="args">The CommandEventArgs of the event.</param>
        /// <param name="fireEvent">If true, the event is raised; otherwise it is handled here.</param>
        public override void FireEvent(CommandEventArgs args, bool fireEvent)
        {
            try
            {
                // Events are detached while firing, so control changes made by handlers do not
                // raise new events from this control.
                if (ControlProxy != null)
                {
                    ControlProxy.DetachEvents(ControlProxyMethods.ViewRaiseEvent);
                }
                base.FireEvent(args, fireEvent);
                // OriginatingActor is set after base.FireEvent, so only RaiseEvent or
                // HandleCommandEvent see it.
                args.Context.AddObjectItem("OriginatingActor", this);
                // fireEvent set to false handles the event locally and skips routing up to parents
                // or the spec system.
                if (fireEvent)
                {
                    RaiseEvent(this, args);
                }
                else
                {
                    HandleCommandEvent(this, args);
                }
            }
            catch (Exception e)
            {
                ((MessageLibrary)CurrentContext.CurrentApplication["Messages"]).AddException(e, "FireEvent", CurrentContext );
            }
            finally
            {
                if (ControlProxy != null)
                {
                    ControlProxy.AttachEvents(ControlProxyMethods.ViewRaiseEvent);
                }
            }
        }

        /// <summary>
        /// Fires with the point (0,0) as the press location.
        /// </summary>
        public virtual void FireChecked(bool fireEvent)
        {
            FireChecked(new Point(0,0), fireEvent);
        }

        public virtual void FireChecked(Point screenCoords,  bool fireEvent)
        {
            Dictionary<string, object> args = new Dictionary<string, object>();
            // ControlProxy must be set, since it is read without a null check. If the control has
            // no check state, the event fires with empty data and HandleCommandEvent changes
            // nothing.
            if (ControlProxy.HasChecked)
            {
                args["Checked"] = ControlProxy.Checked;
                args["PressedAtX"] = screenCoords.X;
                args["PressedAtY"] = screenCoords.Y;
            }
            string target = buildTarget("Checked", SpecSystem.CurrentContext);
            CommandEventArgs eventArgs = new CommandEventArgs("Checked", target, SpecSystem.CurrentContext, args, "", CommandMode.Isolated);
            FireEvent(eventArgs, fireEvent);
        }

        public virtual void FireSelected(bool fireEvent)
        {
            Dictionary<string, object> args = new Dictionary<string, object>();
            if (ControlProxy.HasSelected)
            {
                args["Selected"] = ControlProxy.Selected;
                // SelectedIndex is always sent when selection is supported. SelectedId is sent
                // only when non-empty.
                args["SelectedIndex"] = ControlProxy.SelectedIndex;
                if (!string.IsNullOrEmpty(ControlProxy.SelectedId))
                {
                    args["SelectedId"] = ControlProxy.SelectedId;
                }
            }
            string target = buildTarget("Selected", SpecSystem.CurrentContext);
            CommandEventArgs eventArgs = new CommandEventArgs("Selected", target, SpecSystem.CurrentContext, args, "", CommandMode.Isolated);
            FireEvent(eventArgs, fireEvent);
        }

        public virtual void FireDoubleClicked(bool fireEvent)
        {
            Dictionary<string, object> args = new Dictionary<string, object>();
            // Here SelectedIndex is sent only when there is no SelectedId, unlike FireSelected.
            if (ControlProxy.HasSelected)
            {
                args["Selected"] = ControlProxy.Selected;
                if (!string.IsNullOrEmpty(ControlProxy.SelectedId))
                {
                    args["SelectedId"] = ControlProxy.SelectedId;
                }
                else
                {
                    args["SelectedIndex"] = ControlProxy.SelectedIndex;
                }
            }
            string target = buildTarget("DoubleClicked", SpecSystem.CurrentContext);
            CommandEventArgs eventArgs = new CommandEventArgs("DoubleClicked", target, SpecSystem.CurrentContext, args, "", CommandMode.Isolated);
            FireEvent(eventArgs, fireEvent);
        }

        public virtual void FireDoubleClicked(Dictionary<string, object> data, bool fireEvent)
        {
            // Writes into the caller's dictionary, which is then used directly as the event data.
            if (ControlProxy.HasSelected)
            {
                data["Selected"] = ControlProxy.Selected;
                if (!string.IsNullOrEmpty(ControlProxy.SelectedId))
                {
                    data["SelectedId"] = ControlProxy.SelectedId;
                }
                else
                {
                    data["SelectedIndex"] = ControlProxy.SelectedIndex;
                }
            }
            string target = buildTarget("DoubleClicked", SpecSystem.CurrentContext);
            CommandEventArgs eventArgs = new CommandEventArgs("DoubleClicked", target, SpecSystem.CurrentContext, data, "", CommandMode.Isolated);
            FireEvent(eventArgs, fireEvent);
        }

        public virtual void FireDragStarted(Point screenCoords, bool fireEvent)
        {
            Dictionary<string, object> args = new Dictionary<string, object>();
            // Drag data is attached only for controls that support selection. Otherwise the event
            // carries no source.
            if (ControlProxy.HasSelected)
            {
                args["DraggedFrom"] = this.GUID;
                args["DraggedToX"] = screenCoords.X;
                args["DraggedToY"] = screenCoords.Y;
            }
            string target = buildTarget("DragStarted", SpecSystem.CurrentContext);
            CommandEventArgs eventArgs = new CommandEventArgs("DragStarted", target, SpecSystem.CurrentContext, args, "", CommandMode.Isolated);
            FireEvent(eventArgs, fireEvent);
        }

        public virtual void FireDragEnded(bool fireEvent)
        {
            Dictionary<string, object> args = new Dictionary<string, object>();
            if (ControlProxy.HasSelected)
            {
                args["DraggedFrom"] = this.GUID;
            }
            string target = buildTarget("DragEnded", SpecSystem.CurrentContext);
            CommandEventArgs eventArgs = new CommandEventArgs("DragEnded", target, SpecSystem.CurrentContext, args, "", CommandMode.Isolated);
            FireEvent(eventArgs, fireEvent);
        }

        public virtual void FireGuidsDropped(List<string> guids, IViewSpec from, Point screenCoords, bool fireEvent)
        {
            Dictionary<string, object> args = new Dictionary<string, object>();
            // The GUIDs are sent as one comma-joined string, so they must not contain commas.
            args["DraggedGuids"] = StringUtilities.JoinByComma(guids);
            args["DraggedFrom"] = from.GUID;
            args["DraggedToX"] = screenCoords.X;
            args["DraggedToY"] = screenCoords.Y;
            string target = buildTarget("GuidsDropped", SpecSystem.CurrentContext);
            CommandEventArgs eventArgs = new CommandEventArgs("GuidsDropped", target, SpecSystem.CurrentContext, args, "", CommandMode.Isolated);
            FireEvent(eventArgs, fireEvent);

        }
        public virtual void FireDropped(IViewSpec from,  Point screenCoords, bool fireEvent)
        {
            Dictionary<string, object> args = new Dictionary<string, object>();
            args["DraggedFrom"] = from.GUID;
            args["DraggedToX"] = screenCoords.X;
            args["DraggedToY"] = screenCoords.Y;
            // The reference type is passed only when the source has one, so handlers must allow
            // for it being missing.
            if (!string.IsNullOrEmpty(from.ReferenceTypeId))
            {
                args["ReferenceTypeId"] = from.ReferenceTypeId;
            }
            string target = buildTarget("Dropped", SpecSystem.CurrentContext);
            CommandEventArgs eventArgs = new CommandEventArgs("Dropped", target, SpecSystem.CurrentContext, args, "", CommandMode.Isolated);
            FireEvent(eventArgs, fireEvent);
        }

        /// <summary>
        /// Use this function to permit simplification of nesting of containers.
        /// </summary>
        /// <param name="trigger">The trigger container to add actions to.</param>
        /// <param name="actions">A list of command bases to be run by the trigger.</param>
        public virtual void AddTrigger(ICommandBase trigger, List<ICommandBase> actions)
        {
            Add(trigger);
            foreach (ICommandBase action in actions)
            {
                trigger.Add(action);
            }
        }

        public virtual void AddMouseActionTrigger(MouseActions mouseType, List<ICommandBase> actions)
        {
            IActionMouseTrigger trigger = getNewMouseTrigger();
            trigger.MouseActionsType = mouseType;
            Add(trigger);
            foreach (ICommandBase action in actions)
            {
                trigger.Add(action);
            }
        }

        public virtual void AddCheckedTrigger(List<ICommandBase> actions)
        {
            IActionCheckedTrigger trigger = getNewCheckedTrigger();
            Add(trigger);
            foreach (ICommandBase action in actions)
            {
                trigger.Add(action);
            }
        }

        public virtual void AddSelectedTrigger(List<ICommandBase> actions)
        {
            IActionSelectedTrigger trigger = getNewSelectedTrigger();
            Add(trigger);
            foreach (ICommandBase action in actions)
            {
                trigger.Add(action);
            }
        }

        public virtual void AddDoubleClickedTrigger(List<ICommandBase> actions)
        {
            IActionDoubleClickedTrigger trigger = getNewDoubleClickedTrigger();
            Add(trigger);
            foreach (ICommandBase action in actions)
            {
                trigger.Add(action);
            }
        }

        public virtual void AddDroppedTrigger(List<ICommandBase> actions)
        {
            IActionDroppedTrigger trigger = getNewDroppedTrigger();
            Add(trigger);
            foreach (ICommandBase action in actions)
            {
                trigger.Add(action);
            }
        }

        /// <summary>
        /// Gets the analysis information of this viewspec.
        /// </summary>
        /// <param name="context">The context.</param>
        /// <returns>The string representing teh information.</returns>
        [Welvoro.Comm.Base.LaunchableMethod("IViewSpec")]
        public virtual string GetAnalysisDetail(Welvoro.Comm.Context.ICommContext context)
        {
            StringBuilder builder = new StringBuilder();
            builder.AppendFormat(string.Format("{0} {1} {2} {3}\n", FullType, Name, ControlIdentifier, ControlType));
            builder.Append(getAnalysisDetail(context));

            if (ControlProxy != null)
            {
                builder.AppendFormat(ControlProxy.GetType().FullName + " " + ControlProxy.Label + "\n");

                if (ControlProxy is IValue)
                {
                    builder.AppendFormat("Value = " + ((IValue)ControlProxy).StringValue + "\n");
                }
            }
            else
            {
                builder.Append("No ControlProxy found.");
            }
            return (builder.ToString());
        }

        protected virtual StringBuilder getAnalysisDetail(Welvoro.Comm.Context.ICommContext context)
        {
            StringBuilder builder = new StringBuilder();
            return (builder);
        }

        public virtual ITreeNodeViewSpec AddChildViewSpec(string viewSpecType, string properties)
        {
            // Returns null without adding anything if the factory gives no spec of that type.
            ITreeNodeViewSpec newViewSpec = (ITreeNodeViewSpec)Welvoro.Comm.Base.CommFactory.GetComm(viewSpecType);
            if (newViewSpec != null)
            {
                // The properties string is a comma list of name=value pairs. For example,
                // "Label=A,Visible=true" sets two properties. Items without '=' are skipped, and
                // "a=b=c" sets a to "b". Values therefore cannot contain commas or '='.
                foreach (string item in properties.Split(','))
                {
                    string[] pair = item.Split('=');
                    if (pair.Length < 2)
                    {
                        continue;
                    }
                    newViewSpec.SetPropertyOrAtomValue(pair[0], pair[1]);
                }
                Add(newViewSpec);
            }

            return newViewSpec;
        }

        #endregion -------------Methods-----------------

        #region ----event and state applier helpers-----

        protected virtual void runChildren(object sender, CommandEventArgs args)
        {
            // DontCheckTriggers turns off all trigger and action children for incoming events.
            // Lifecycle triggers in runExecutors are unaffected.
            if (m_dontCheckTriggers)
            {
                return;
            }

            // Events from other senders reach the children only when PassEventsToActions is set or
            // the event is Isolated. An event the spec fired itself always reaches them.
            if (sender != this && m_passEventsToActions == false && args.Mode != CommandMode.Isolated)
            {
                return;
            }

            foreach (ICommandBase command in GetCommChildren<ICommandBase>(false))
            {
                // Stops at the first command that marks the event handled, so child order decides
                // precedence.
                if (args.Handled)
                {
                    break;
                }
                if (command.IsMatch(args))
                {
                    command.Run(this, args);
                }
            }
        }


        protected virtual IActionSelectedTrigger getNewSelectedTrigger()
        {
            return (IActionSelectedTrigger)Welvoro.Comm.Base.CommFactory.GetComm("Welvoro.Comm.Gui.Triggers.ActionSelectedTrigger");
        }

        protected virtual IActionDoubleClickedTrigger getNewDoubleClickedTrigger()
        {
            return (IActionDoubleClickedTrigger)Welvoro.Comm.Base.CommFactory.GetComm("Welvoro.Comm.Gui.Triggers.ActionDoubleClickedTrigger");
        }

        protected virtual IActionDroppedTrigger getNewDroppedTrigger()
        {
            return (IActionDroppedTrigger)Welvoro.Comm.Base.CommFactory.GetComm("Welvoro.Comm.Gui.Triggers.ActionDroppedTrigger");
        }

        protected virtual IActionMouseTrigger getNewMouseTrigger()
        {
            return (IActionMouseTrigger)Welvoro.Comm.Base.CommFactory.GetComm("Welvoro.Comm.Gui.Actions.ActionMouseTrigger");
        }

        protected virtual IActionCheckedTrigger getNewCheckedTrigger()
        {
            return (IActionCheckedTrigger)Welvoro.Comm.Base.CommFactory.GetComm("Welvoro.Comm.Gui.Actions.ActionCheckedTrigger");
        }

        protected virtual void runExecutors(Welvoro.Comm.Context.ICommContext context, string commandName, Dictionary<string, object> data)
        {
            // Every executor runs for every lifecycle step, and each gets its own CommandEventArgs
            // sharing the same data dictionary.
            if (Executors.Count > 0)
            {
                foreach (IExecutionContainer executor in Executors)
                {
                    CommandEventArgs args = new CommandEventArgs(commandName, this, context, data);
                    executor.Run(this, args);
                }
            }

            // Triggers can handle
            bool handled = false;
            if (Triggers.Count > 0)
            {
                foreach (ICommandBase trigger in Triggers)
                {
                    CommandEventArgs args = new CommandEventArgs(commandName, this, context, data);
                    if (trigger.IsMatch(args))
                    {
                        trigger.Run(this, args);
                    }
                    if (args.Handled)
                    {
                        handled = true;
                        break;
                    }
                }
            }

            // or State Applier, or run rules if triggers don't indicate handled.
            if (!handled)
            {
                runRules(commandName, context);
                runStateAppliers(commandName, context);
            }
        }

        protected virtual void runRules(string action, Welvoro.Comm.Context.ICommContext context)
        {
            if (!String.IsNullOrEmpty(Rules) && context.CurrentApplication.Contains("Rules"))
            {
                string gds = string.Empty;
                if (!string.IsNullOrEmpty(RuleKeys))
                {
                    gds = RuleKeys;
                    context.AddDataItem("RuleKeys", RuleKeys);
                }
                // Rules is a comma list of rule ids, each run in order with the same action.
                // RuleKeys is passed through the context data.
                foreach (string ruleGuid in Rules.Split(new char[] { ',' }))
                {
                    ((IRuleSpecSystem)context.CurrentApplication["Rules"]).RunRule(this, ruleGuid, action, context);
                }
            }
        }

        protected virtual void runRule(string rule, string action, Welvoro.Comm.Context.ICommContext context)
        {
            // A single named rule still requires Rules to be non-empty and the application to have
            // a "Rules" container.
            if (!String.IsNullOrEmpty(Rules) && context.CurrentApplication.Contains("Rules"))
            {
                string gds = string.Empty;
                if (!string.IsNullOrEmpty(RuleKeys))
                {
                    gds = RuleKeys;
                    context.AddDataItem("RuleKeys", RuleKeys);
                }
                ((IRuleSpecSystem)context.CurrentApplication["Rules"]).RunRule(this, rule, action, context);
            }
        }


        private bool m_isInsideStateApplierUpdate=false;
        protected virtual void runStateAppliers(string action, Welvoro.Comm.Context.ICommContext context)
        {
            // run state applier at command time if appropriate.
            if (!m_isInsideStateApplierUpdate && StateApplier != null && m_appliersRunAt.Contains(action))
            {
                // Test runat and runatlist
                if (string.IsNullOrEmpty(StateApplier.RunAt) || StringUtilities.SplitByComma(StateApplier.RunAt).Contains(action))
                {
                    if (StateApplier.Count > 0)
                    {
                        // The flag is set and cleared without try/finally. If ApplyState throws,
                        // the flag stays true and later appliers on this spec are skipped.
                        m_isInsideStateApplierUpdate = true;
                        StateApplier.ApplyState(context, this, false);
                        m_isInsideStateApplierUpdate = false;
                    }
                }
            }

            // Update the state applier if we need to
            if (!m_isInsideStateApplierUpdate && StateApplier != null && m_appliersPullAt.Contains(action))
            {
                if (StateApplier.Count > 0)
                {
                    m_isInsideStateApplierUpdate = true;
                    updateStateApplier(true, context);
                    m_isInsideStateApplierUpdate = false;
                }
            }
        }

        [Welvoro.Comm.Base.LaunchableMethod("IViewBuilder")]
        public virtual IViewSpec AddChildViewSpec(ICommBase data, bool recurse)
        {
            return AddChildViewSpec(data, "", recurse);
        }


        /// <summary>
        /// Example of property name would be XValue for facet...
        /// "" is default and means to add the View as a child, otherwise
        /// add the view as the property.
        /// </summary>
        /// <param name="data"></param>
        /// <param name="property"></param>
        /// <param name="recurse"></param>
        /// <returns></returns>
        public virtual IViewSpec AddChildViewSpec(ICommBase data, string property, bool recurse)
        {
            IViewSpec childSpec = Welvoro.Comm.Gui.Singletons.GuiSpecManager.Instance.GetView(data, this);

            // Did we actually get anything?
            if (childSpec == null)
            {
                return null;
            }

            if (childSpec is IUnitsView && data is IUnitsComm)
            {
                ((IUnitsView)childSpec).Units = ((IUnitsComm)data).PreferredUnits;
            }

            // Both label and name come from the data's name, so child names can repeat when data
            // names repeat.
            childSpec.Label = data.Name;
            childSpec.Name = data.Name;

            // DataPath is set only for data that has a parent. A root object leaves the view's
            // DataPath unchanged.
            if (data.Parent != null)
            {
                GuidPath path = new GuidPath(data);
                childSpec.DataPath = path.GetPathFromLastGuid();
            }

            Add(childSpec);

            // if adding a container or immediate child spec, add child spec as well.
            if (recurse && data is IContainerComm && childSpec != null)
            {
                IContainerComm commContainer = (IContainerComm)data;
                IViewBuilder newParentSpec = childSpec;

                // special system-wide case.  If we are adding a container of documents, then
                // we are trying to show one big grid, so we will configure the container viewspec to 
                // browse on the particular document type, and we will not add all its children's children as
                // their own viewspecs, because we are going to let the contentainerspec use it's OnGetControlData 
                // and OnGetControlChildData inheritors for loading the childspecs for each child.
                if ((commContainer is IContainerOfDocuments) && (childSpec is IContainerBrowserViewSpec))
                {
                    List<string> browsables = new List<string>();
                    browsables.Add( ((IContainerOfDocuments)commContainer).GetGroupType().Name);
                    ((IContainerBrowserViewSpec)childSpec).BrowsableObjectTypes = browsables;
                }
                else
                {
                    bool same = true;
                    bool onlyContainers = true;
                    ICommBase last = null;
                    // Checks whether every child has the type of the first child, and whether
                    // every child is a container. An empty container leaves both true.
                    foreach (ICommBase child in commContainer)
                    {
                        onlyContainers = onlyContainers && child is IContainerComm;
                        if (last == null)
                        {
                            last = child;
                        }
                        else
                        {
                            if (last.Type != child.Type)
                            {
                                same = false;
                            }
                        }
                    }

                    // Children get their own specs only when the types are mixed and not all
                    // children are containers. For example, types [A,A] or containers only add
                    // nothing, while [A,B] with a non-container adds one spec per child.
                    if (!(same || onlyContainers))
                    {
                        foreach (ICommBase child in commContainer)
                        {
                            newParentSpec.AddChildViewSpec(child, true);
                        }
                    }
                }
            }

            return childSpec;
        }



        public virtual void AddBeforeAnchor(string name, IViewSpec spec, bool becomeAnchor, Welvoro.Comm.Context.ICommContext context)
        {
            IContainerComm acont = Anchors;
            // Unknown anchor names are ignored silently, as is an anchor whose stored path no
            // longer resolves.
            if (!acont.Contains(name))
            {
                return;
            }
            var astring = (StringComm)acont[name];
            var subview = FindObject<IViewSpec>(astring.Value, context);
            if (subview != null)
            {
                // The new spec goes one slot before the anchor's index, but never below 1. For
                // example, an anchor at index 4 puts the spec at 3, and an anchor at 0 or 1 puts
                // it at 1.
                int index = System.Math.Max(1, GetChildIndex(subview.Name) - 1);
                Add(spec, index);
                if (becomeAnchor)
                {
                    // With becomeAnchor, later inserts under this name position themselves
                    // relative to the new spec.
                    astring.Value = spec.GUID;
                }
            }
        }
        
        public virtual void AddAfterAnchor(string name, IViewSpec spec, bool becomeAnchor, Welvoro.Comm.Context.ICommContext context)
        {
            IContainerComm acont = Anchors;
            if (!acont.Contains(name))
            {
                return;
            }
            var astring = (StringComm)acont[name];
            var subview = FindObject<IViewSpec>(astring.Value, context);
            if (subview != null)
            {
                // The new spec goes at the anchor's own index, capped at Count-1. For example,
                // with 5 children and the anchor at 4, the index is 4. If the anchor is not found
                // by name, GetChildIndex's result is used as it stands.
                int index = System.Math.Min(Count-1, GetChildIndex(subview.Name) );
                Add(spec, index);
                if (becomeAnchor)
                {
                    astring.Value = spec.GUID;
                }
            }
        }



        public virtual void AddAnchor(string name, string path, Welvoro.Comm.Context.ICommContext context)
        {
            StringComm acstring = new StringComm();
            acstring.Name = name;
            acstring.Value = path;
            Anchors.Add(acstring);
        }



        public virtual void StateApplierAttach(IStateApplierContainer cont, Welvoro.Comm.Context.ICommContext context)
        { 
            // The applier is renamed to this spec's name before attaching.
            cont.Name = Name; 
            cont.AttachApplier(this, true, context);
        }

        public virtual void StateApplierObjectUpdated(IStateApplierContainer cont, Welvoro.Comm.Context.ICommContext context)
        {
            // Reset and refresh on an applier update happen only once the control's DevelopmentAge
            // exceeds 2, and not while an applier update is already running.
            if (ControlProxy != null && ControlProxy.DevelopmentAge > 2 && ! m_isInsideStateApplierUpdate)
            {
                // The guard is set around the reset and refresh so that they do not trigger
                // another applier run.
                m_isInsideStateApplierUpdate = true;
                Reset(context, true);
                RefreshValues(context, true);
                m_isInsideStateApplierUpdate = false;
            }
        }

        public virtual void StateApplierObjectAdded(IStateApplierContainer cont, IStateApplierUser obj, Welvoro.Comm.Context.ICommContext context)
        {
            // The added object must be an IViewSpec. It is initialized as a spec and then as a
            // control, in that order.
            IViewSpec childSpec = (IViewSpec)obj;
            childSpec.InitializeSpec(context, true);
            childSpec.InitializeControl(context, true);
        }

        public virtual void StateApplierChildrenChanges(IStateApplierContainer cont, Welvoro.Comm.Context.ICommContext context)
        {
            RefreshValues(context, true);
        }

        public virtual IStateApplierContainer CreateStateApplier(Welvoro.Comm.Context.ICommContext context, bool recurse, bool includeEmpty)
        {
            bool isempty = true;
            IStateApplierContainer stateApplier = new StateApplierContainer();

            stateApplier.RunAt = AppliersRunAt;

            stateApplier.Name = this.Name;

            // With applier tests, the properties and child appliers are nested inside one test
            // group instead of sitting directly on the applier.
            if (m_applierTests.Count > 0)
            {
                isempty = false;
                IStateApplierTestGroup stateApplierTestGroup = new StateApplierTestGroup < IDocumentComm>();
                foreach (string test in m_applierTests)
                {
                    IStateApplierTest stateApplierTest = new StateApplierTest<IDocumentComm>();
                    stateApplierTest.AddPropertyTest(this, test);
                    stateApplierTestGroup.Add(stateApplierTest);
                }

                stateApplier.Add(stateApplierTestGroup);
                // add properties.
                if (m_applierProperties.Count > 0)
                {
                    foreach (string propName in m_applierProperties)
                    {
                        var sap = new StateApplierProperty();
                        sap.Name = propName;
                        sap.PropertyName = propName;
                        // In this branch the value is cast straight to string, so a property whose
                        // value is not a string fails the cast.
                        sap.PropertyValue = (string)GetPropertyOrAtomValue(propName, true);
                        stateApplierTestGroup.Add(sap);
                    }
                }

                if (recurse)
                {
                    foreach (IViewBuilder viewBuilder in this.GetCommChildren<IViewBuilder>(false))
                    {
                        IStateApplierContainer iap = null;
                        if (viewBuilder is IStateApplierJump)
                        {
                            // A jump child hands over to the spec returned by GetNextToApply,
                            // which supplies the applier instead.
                            iap = ((IViewBuilder)((IStateApplierJump)viewBuilder).GetNextToApply()).CreateStateApplier(context, recurse, includeEmpty);
                        }
                        else
                        {
                            iap = viewBuilder.CreateStateApplier(context, recurse, includeEmpty);
                        }
                        if (iap != null)
                        {
                            stateApplierTestGroup.Add(iap);
                        }
                    }
                }
            }
            else
            {
                if (m_applierProperties.Count > 0)
                {
                    isempty = false;
                    foreach (string propName in m_applierProperties)
                    {
                        var sap = new StateApplierProperty();
                        sap.Name = propName;
                        sap.PropertyName = propName;
                        // A null value leaves PropertyValue unset instead of storing a converted
                        // null.
                        var obj = GetPropertyOrAtomValue(propName);
                        if (obj != null)
                        {
                            sap.PropertyValue = StringUtilities.ConvertObjectToString(obj);
                        }
                        stateApplier.Add(sap);
                    }
                }

                if (recurse)
                {
                    foreach (IViewBuilder viewBuilder in this.GetCommChildren<IViewBuilder>(false))
                    {
                        IStateApplierContainer iap = null;
                        if (viewBuilder is IStateApplierJump)
                        {
                            iap = ((IViewBuilder)((IStateApplierJump)viewBuilder).GetNextToApply()).CreateStateApplier(context, recurse, includeEmpty);
                        }
                        else
                        {
                            iap = viewBuilder.CreateStateApplier(context, recurse, includeEmpty);
                        }
                        if (iap != null)
                        {
                            stateApplier.Add(iap);
                            isempty = false;
                        }
                    }
                }
            }

            // With no tests, no properties and no non-null child appliers, the result is null
            // unless includeEmpty is set. Callers must handle null.
            if (isempty && ! includeEmpty)
            {
                return null;
            }

            return stateApplier;
        }

        /// <summary>
        /// Update the stat applier using existing object hierarchy.
        /// </summary>
        /// <param name="context"></param>
        protected virtual void updateStateApplier(Welvoro.Comm.Context.ICommContext context)
        {
            if (!m_isInsideStateApplierUpdate)
            {
                updateStateApplier(true, context);
            }
        }

        /// <summary>
        /// Update the stat applier using existing object hierarchy.
        /// </summary>
        /// <param name="context"></param>
        protected virtual void updateStateApplier(bool merge, Welvoro.Comm.Context.ICommContext context)
        {
            IStateApplierContainer stateApplier = CreateStateApplier(context, true, false);

            // Specs with nothing to apply leave their existing applier untouched.
            if (stateApplier == null)
            {
                return;
            }
            stateApplier.Name = this.Name;
            stateApplier.RunAt = AppliersRunAt;
            if (StateApplier != null)
            {
                // With merge, the fresh applier absorbs the existing one. Otherwise the existing
                // applier is cleared and only the fresh state is kept.
                if (merge)
                {
                    stateApplier.Merge(StateApplier);
                }
                else
                {
                    StateApplier.ClearAll();
                }
            }
            // The state is copied into the existing StateApplier object, so references held
            // elsewhere stay valid. StateApplier is null for jumps and roots, and this line reads
            // it without a check.
            StateApplier.State = stateApplier.State;
            StateApplierAttach(StateApplier, context);
        }


        public virtual void FireShowObjectTasks(IViewSpec from, string guid, CBPair< double, double> coordinates, bool fireEvent)
        {
            Dictionary<string, object> args = new Dictionary<string, object>();
            args["ViewSpecFrom"] = from.GUID;
            args["ObjectId"] = guid;
            args["PositionX"] = coordinates.First;
            args["PositionY"] = coordinates.Second;
            args["OriginatingPositionX"] = coordinates.First;
            args["OriginatingPositionY"] = coordinates.Second;
            args["CacheProps"] = "ObjectId,ViewSpecFrom,PositionX,PositionY";

            Welvoro.Comm.Context.ICommContext newContext = SpecSystem.CurrentContext.Duplicate();
            newContext.AddDataItem("OriginatingPositionX", coordinates.First);
            newContext.AddDataItem("OriginatingPositionY", coordinates.Second);
            newContext.AddObjectItem("OriginatingViewSpec", from);
            string target = buildTarget("Application.RequestShowTasks", SpecSystem.CurrentContext);
            CommandEventArgs eventArgs = new CommandEventArgs("RequestShowTasks", target, SpecSystem.CurrentContext, args, "", CommandMode.Isolated);
            FireEvent(eventArgs, fireEvent);
        }

        /// <summary>
        /// Event fired with the watcher wants an update.
        /// </summary>
        /// <param name="propName">The name of the watched property.</param>
        /// <param name="fireEvent">Whether the event should be delayed.</param>
        public virtual void FireWatcherUpdate(string propName, bool fireEvent)
        {
            Dictionary<string, object> data = new Dictionary<string, object>();

            data["propName"] = propName;
            data["propValue"] = this.GetPropertyOrAtomValue(propName);

            SpecSystem.CurrentContext.AddObjectItem("OriginatingViewSpec", this);
            string target = buildTarget("Application.WatcherUpdate", SpecSystem.CurrentContext);
            CommandEventArgs eventArgs = new CommandEventArgs("WatcherUpdate", target, SpecSystem.CurrentContext, data, "", CommandMode.Isolated);
            FireEvent(eventArgs, fireEvent);
        }

        public System.IO.Stream GetResourceAsStream()
        {
            return CurrentContext.CurrentApplication.GetResource(ResourceId);
        }


        /// <summary>
        /// Builds the target list travelling, via GetDataItems's BroadcastToActorWatchers, up
        /// the hiearchy of interested parties in the event being fired for listening actors.
        /// </summary>
        /// <remarks>Children specs do not naturally respond to parents, so putting this
        /// algorithm to work allows a viewspec family the opportunity to hear events coming
        /// down and to transmit events coming up.</remarks>
        /// <param name="key">Tag for Data Item, and used by client to get any data.</param>
        /// <param name="context">The ICommContext containing objects and data associated with the state.</param>
        /// <returns>A string containing the building list -- the list will need to be split again.</returns>
        protected string buildTarget(string key, Welvoro.Comm.Context.ICommContext context)
        {
            // The target always begins with this spec's GUID, then the buddy, then any listeners
            // registered under the key.
            string target = GUID;
            if (!string.IsNullOrEmpty(BuddyId))
            {
                target += "," + BuddyId;
            }
            string data = context.CurrentApplication.GetDataSystem(context).GetDataItems(key, context);
            if (!string.IsNullOrEmpty(data))
            {
                target += "," + data;
            }
            // insure that there are no duplicates, which will
            // happen if parent listens but goes to element to make request
            return StringUtilities.JoinByComma(new List<string>(StringUtilities.SplitByComma(target).Distinct()));
        }

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
        {
            // Enumeration goes over the underlying data list, not over the child specs.
            return m_dataList.GetEnumerator();
        }

        #endregion ----event and state applier helpers-----
    }
}

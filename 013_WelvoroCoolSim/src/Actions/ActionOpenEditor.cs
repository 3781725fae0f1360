/*
 * Opens an editor for the object named by objectId, either by routing it to an edit-object command
 * or by showing a view-spec editor dialog. Rooms, and geometry objects whose UseDirectEditDialog
 * is true, take the direct edit route; every other object gets the dialog. Dialogs are kept in the
 * application's EditorDialogs container and reused per object GUID. A new dialog is created either
 * plain or wrapped in a dockable document, depending on m_cannotBeDocked and the "Dock Editors"
 * preference. The action's rule paths and capability flags are copied onto the editor, which is
 * then built, reset, refreshed and activated while GUI updates are suspended. When the editor is
 * modal, the close result is left in ResultData and a working document copy's path in
 * ResultObjectCopyId, for subclasses to read after doAction.
 */
using System;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Guids;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Graphics.Interfaces;
using System.Collections.Generic;
using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Actions
{
    /// <summary>
    /// Base for the editor-opening actions: the subclasses shown preset the rule paths and flags in
    /// their constructors and override doAction to choose what is edited.
    /// </summary>
    public class ActionOpenEditor : ActionEditorBase
    {
        /// <summary>
        /// Resource id given to the dialog's ResourceId only when a new dialog is created, not when
        /// an existing one is reused.
        /// </summary>
        protected string m_resourceId;
        protected string m_resultObjectCopyId;
        /// <summary>
        /// If a rule path is null or empty, the editor keeps its own value. A non-empty value is
        /// copied onto the editor every time the common editor route runs.
        /// </summary>
        protected string m_ruleApplyPath;
        protected string m_ruleBuildSpecPath;
        protected string m_ruleUpdateSpecPath;
        protected string m_ruleRebuildPath;
        protected string m_ruleRefreshPath;
        protected string m_ruleValidatePath;
        protected string m_ruleBeforeCommit;
        /// <summary>
        /// When true, a new editor always comes from getNewEditorViewSpec as a plain editor, even
        /// if the Dock Editors preference is on.
        /// </summary>
        protected bool m_cannotBeDocked;

        /// <summary>
        /// These capability flags are copied onto the editor only when a new one is created; a
        /// reused editor keeps the settings it already had.
        /// </summary>
        protected bool m_canEditorAddToLibrary = true;
        protected bool m_canApply = true;
        protected bool m_canReset = true;
        protected bool m_canExport = true;
        protected bool m_showName = true;

        /// <summary>
        /// Most recent editor opened by openCommonEditorDialog; it is overwritten on each pass
        /// through that route.
        /// </summary>
        protected IEditorViewSpec m_lastEditor;

        [StateProperty(FieldTypes.Text)]
        [System.ComponentModel.Category("OpenEditor")]
        [System.ComponentModel.Description(".")]
        public virtual string ResourceId
        {
            get
            {
                return this.m_resourceId;
            }
            set
            {
                this.m_resourceId = value;
            }
        }

        [StateProperty(FieldTypes.Text)]
        [System.ComponentModel.Category("OpenEditor")]
        [System.ComponentModel.Description(".")]
        public virtual string ResultObjectCopyId
        {
            get
            {
                return this.m_resultObjectCopyId;
            }
            set
            {
                this.m_resultObjectCopyId = value;
            }
        }

        [StateProperty(FieldTypes.Boolean)]
        [System.ComponentModel.Category("OpenEditor")]
        [System.ComponentModel.Description(".")]
        public virtual bool CanEditorAddToLibrary
        {
            get
            {
                return this.m_canEditorAddToLibrary;
            }
            set
            {
                this.m_canEditorAddToLibrary = value;
            }
        }

        [StateProperty(FieldTypes.Boolean)]
        [System.ComponentModel.Category("OpenEditor")]
        [System.ComponentModel.Description(".")]
        public virtual bool CanApply
        {
            get
            {
                return this.m_canApply;
            }
            set
            {
                this.m_canApply = value;
            }
        }

        [StateProperty(FieldTypes.Boolean)]
        [System.ComponentModel.Category("OpenEditor")]
        [System.ComponentModel.Description(".")]
        public virtual bool CanReset
        {
            get
            {
                return this.m_canReset;
            }
            set
            {
                this.m_canReset = value;
            }
        }

        [StateProperty(FieldTypes.Boolean)]
        [System.ComponentModel.Category("OpenEditor")]
        [System.ComponentModel.Description(".")]
        public virtual bool CanExport
        {
            get
            {
                return this.m_canExport;
            }
            set
            {
                this.m_canExport = value;
            }
        }

        [StateProperty(FieldTypes.Boolean)]
        [System.ComponentModel.Category("OpenEditor")]
        [System.ComponentModel.Description(".")]
        public virtual bool ShowName
        {
            get
            {
                return this.m_showName;
            }
            set
            {
                this.m_showName = value;
            }
        }

        [StateProperty(FieldTypes.Text)]
        [System.ComponentModel.Category("OpenEditor")]
        [System.ComponentModel.Description(".")]
        public virtual string RuleApplyPath
        {
            get
            {
                return this.m_ruleApplyPath;
            }
            set
            {
                this.m_ruleApplyPath = value;
            }
        }

        [StateProperty(FieldTypes.Text)]
        [System.ComponentModel.Category("OpenEditor")]
        [System.ComponentModel.Description(".")]
        public virtual string RuleRebuildPath
        {
            get
            {
                return this.m_ruleRebuildPath;
            }
            set
            {
                this.m_ruleRebuildPath = value;
            }
        }

        [StateProperty(FieldTypes.Text)]
        [System.ComponentModel.Category("OpenEditor")]
        [System.ComponentModel.Description(".")]
        public virtual string RuleBuildSpecPath
        {
            get
            {
                return this.m_ruleBuildSpecPath;
            }
            set
            {
                this.m_ruleBuildSpecPath = value;
            }
        }

        [StateProperty(FieldTypes.Text)]
        [System.ComponentModel.Category("OpenEditor")]
        [System.ComponentModel.Description(".")]
        public virtual string RuleUpdateSpecPath
        {
            get
            {
                return this.m_ruleUpdateSpecPath;
            }
            set
            {
                this.m_ruleUpdateSpecPath = value;
            }
        }

        [StateProperty(FieldTypes.Text)]
        [System.ComponentModel.Category("OpenEditor")]
        [System.ComponentModel.Description(".")]
        public virtual string RuleRefreshPath
        {
            get
            {
                return this.m_ruleRefreshPath;
            }
            set
            {
                this.m_ruleRefreshPath = value;
            }
        }

        [StateProperty(FieldTypes.Text)]
        [System.ComponentModel.Category("OpenEditor")]
        [System.ComponentModel.Description(".")]
        public virtual string RuleValidatePath
        {
            get
            {
                return this.m_ruleValidatePath;
            }
            set
            {
                this.m_ruleValidatePath = value;
            }
        }

        [StateProperty(FieldTypes.Text)]
        [System.ComponentModel.Category("OpenEditor")]
        [System.ComponentModel.Description(".")]
        public virtual string RuleBeforeCommit
        {
            get
            {
                return this.m_ruleBeforeCommit;
            }
            set
            {
                this.m_ruleBeforeCommit = value;
            }
        }

        public bool UseDirectEditDialog { get; set; }

        [StateProperty(Welvoro.Comm.Base.FieldTypes.Boolean)]
        public virtual bool CannotBeDocked
        {
            get
            {
                return this.m_cannotBeDocked;
            }
            set
            {
                this.m_cannotBeDocked = value;
            }
        }

        /// <summary>
        /// The command key and the name accepted by IsMatch are both "OpenEditor", so this action
        /// answers that command.
        /// </summary>
        public ActionOpenEditor() : base()
        {
            this.m_commandKey = "OpenEditor";

            this.UseDirectEditDialog = false;
        }

        public override bool IsMatch(CommandEventArgs args)
        {
            if (args.CommandName == "OpenEditor")
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Override point for the non-docked editor; it is called only when a new editor must be
        /// created and docking is off or disallowed.
        /// </summary>
        protected virtual IEditorViewSpec getNewEditorViewSpec(ICommContext context)
        {
            return new EditorViewSpec();
        }

        protected virtual IDockableDocumentViewSpec getNewDockableEditorViewSpec(ICommContext context)
        {
            return new DockableDocumentViewSpec();
        }

        /// <summary>
        /// Chooses the editing route. A Room always goes to direct edit. Any object that is not
        /// IGeometryComm, or is one with UseDirectEditDialog false, gets the view-spec editor. All
        /// remaining geometry goes to direct edit. Each route looks objectId up again itself.
        /// </summary>
        protected override void doAction(string objectId, string viewSpecId, ICommBase caller, CommandEventArgs args)
        {
            ICommBase obj = this.FindObject<ICommBase>(objectId, args.Context);

            // special case for Room object
            if (obj.ObjectType == "Room")
            {
                this.openDirectEditDialog(objectId, viewSpecId, caller, args);
                return;
            }
            else if (!(obj is IGeometryComm))
            {
                this.openCommonEditorDialog(objectId, viewSpecId, caller, args);
                return;
            }
            else if (obj is IGeometryComm && ((IGeometryComm)obj).UseDirectEditDialog == false)
            {
                this.openCommonEditorDialog(objectId, viewSpecId, caller, args);
                return;
            }
            else
            {
                this.openDirectEditDialog(objectId, viewSpecId, caller, args);
                return;
            }
        }

        /// <summary>
        /// Finds or creates the editor dialog for the object, configures it from this action's
        /// settings, runs the spec pipeline and activates it. The editor and dialogEditor variables
        /// differ only when the editor sits inside a dockable wrapper.
        /// </summary>
        private void openCommonEditorDialog(string objectId, string viewSpecId, ICommBase caller, CommandEventArgs args)
        {
            ICommBase obj = this.FindObject<ICommBase>(objectId, args.Context);
            IViewSpec commViewSpec = this.FindObject<IViewSpec>(viewSpecId, args.Context);

            // EditorDialogs sits under the first child of the application's Dialogs spec system;
            // every dialog opened here is both searched for and added there.
            IViewSpec ownerEditorsDialogs = (IViewSpec)((IViewSpec)((IGuiSpecSystem)args.Context.CurrentApplication["Dialogs"])[0])["EditorDialogs"];
            List<IEditorViewSpec> editorsDialogs = ownerEditorsDialogs.GetCommChildren<IEditorViewSpec>(true);

            IEditorViewSpec editor = null;
            IViewSpec dialogEditor = null;

            bool addNewDialog = true;

            // Reuse check: an editor whose first data item has the same GUID as the object is
            // reused, so opening the same object twice brings back one dialog. Editors with no
            // data, or whose first item has no GUID, are skipped.
            foreach (IEditorViewSpec item in editorsDialogs)
            {
                List<ICommBase> data = item.GetData(args.Context);
                if (data.Count > 0)
                {
                    ICommBase o = data[0];
                    if (o is IGuidComm)
                    {
                        if (((IGuidComm)o).GUID == ((IGuidComm)obj).GUID)
                        {
                            editor = item;
                            // When the editor is hosted in a DockableDocumentViewSpec, it is the
                            // host that gets built and activated later.
                            dialogEditor = (item.Parent is DockableDocumentViewSpec) ? (IViewSpec)item.Parent : item;
                            addNewDialog = false;
                            break;
                        }
                    }
                }
            }

            if (addNewDialog)
            {
                IPreferencesComm preferences = (IPreferencesComm)args.Context.CurrentMainApplication["Preferences"];
                // Docking needs both that the action allows it and that the General/Dock Editors
                // preference is true.
                if (this.m_cannotBeDocked || !preferences.GetPreferenceAsBool("General", "Dock Editors", args.Context))
                {
                    // A plain editor is its own dialog, so both variables point to the same
                    // object.
                    dialogEditor = editor = this.getNewEditorViewSpec(args.Context);
                    ownerEditorsDialogs.Add(editor);
                }
                else
                {
                    DockableEditorViewSpec dockableEditor = new DockableEditorViewSpec();
                    dialogEditor = dockableEditor;
                    // In the docked case, the wrapper is what goes into EditorDialogs, while the
                    // inner editor it supplies is the one configured below.
                    editor = dockableEditor.GetEditor(args.Context);
                    ownerEditorsDialogs.Add(dockableEditor);
                }

                // For example, an object of type RectangularBlock gets the name "RectangularBlock
                // Editor". The base rule list is set only here, for new editors, and the checks
                // below append to it.
                editor.Name = obj.Type + " Editor";
                editor.Rules = "BuildSpec,PostRefreshValues,ApplyValues,ValidateValues";
            }

            if (editor == null)
            {
                return;
            }

            editor.Label = obj.Name;
            // DataPath binds the editor to the object through its GUID path, the same GUID the
            // reuse check compares.
            editor.DataPath = new GuidPath(obj).GetPathFromLastGuid();

            this.fireStartLongOperationEvent(args.Context);

            // Only the rebuild, update-spec and before-commit paths also append a rule name. For
            // example, a new editor with RuleRebuildPath and RuleBeforeCommit set ends with Rules
            // "BuildSpec,PostRefreshValues,ApplyValues,ValidateValues,Rebuild,BeforeCommit".
            if (!string.IsNullOrEmpty(this.RuleApplyPath))
            {
                editor.RuleApplyPath = this.RuleApplyPath;
            }

            if (!string.IsNullOrEmpty(this.RuleRebuildPath))
            {
                editor.RuleRebuildPath = this.RuleRebuildPath;
                editor.Rules += ",Rebuild";
            }

            if (!string.IsNullOrEmpty(this.RuleBuildSpecPath))
            {
                editor.RuleBuildSpecPath = this.RuleBuildSpecPath;
            }

            if (!string.IsNullOrEmpty(this.RuleUpdateSpecPath))
            {
                editor.RuleUpdateSpecPath = this.RuleUpdateSpecPath;
                editor.Rules += ",UpdateSpec";
            }

            if (!string.IsNullOrEmpty(this.RuleRefreshPath))
            {
                editor.RuleRefreshPath = this.RuleRefreshPath;
            }

            if (!string.IsNullOrEmpty(this.RuleValidatePath))
            {
                editor.RuleValidatePath = this.RuleValidatePath;
            }

            // RectangularBlock objects get a fixed Block BeforeCommit rule. It is stored in the
            // action's own RuleBeforeCommit property and then applied by the check below, like a
            // configured path.
            if ( obj.Type == "RectangularBlock")
                    this.RuleBeforeCommit =  "$(CurrentApplication)/Rules/Main/Editors/Block BeforeCommit";

            if (!string.IsNullOrEmpty(this.RuleBeforeCommit))
            {
                editor.RuleBeforeCommit = this.RuleBeforeCommit;
                editor.Rules += ",BeforeCommit";
            }

            // A new editor receives the flags and its data handlers. Its dialog then runs
            // BuildSpec, InitializeSpec, UpdateSpec, Rebuild and InitializeControl in that order,
            // with GUI updates suspended.
            if (addNewDialog)
            {
                editor.ShowName = this.ShowName;
                editor.CanReset = this.CanReset;
                editor.CanExport = this.CanExport;
                editor.CanApply = this.CanApply;
                editor.CanEditorAddToLibrary = this.CanEditorAddToLibrary;
                editor.InitializeDataHandlers(args.Context);

                editor.SuspendGuiUpdates(args.Context);
                
                dialogEditor.ResourceId = this.ResourceId;
                dialogEditor.BuildSpec(args.Context,true);
                dialogEditor.InitializeSpec(args.Context, true);
                dialogEditor.UpdateSpec(args.Context, true);
                dialogEditor.Rebuild(args.Context, true);
                dialogEditor.InitializeControl(args.Context,true);
            }
            else
            {
                editor.SuspendGuiUpdates(args.Context);
                // A reused dockable editor has its wrapper rebuilt through the same pipeline. A
                // reused plain editor is not rebuilt and only gets the reset and refresh below.
                if (editor != dialogEditor)
                {
                    editor.InitializeDataHandlers(args.Context);
                    dialogEditor.BuildSpec(args.Context,true);
                    dialogEditor.InitializeSpec(args.Context,true);
                    dialogEditor.UpdateSpec(args.Context, true);
                    dialogEditor.Rebuild(args.Context, true);
                    dialogEditor.InitializeControl(args.Context,true);
                }
            }
            // The wrapper takes its name, label, resource id and small icon from the inner editor.
            if (editor != dialogEditor)
            {
                dialogEditor.Name = editor.Name;
                dialogEditor.Label = editor.Label;
                dialogEditor.ResourceId = editor.ResourceId;
                dialogEditor.SmallIconResource = editor.SmallIconResource;
            }
            // Reset and RefreshValues run for both new and reused dialogs, loading the object's
            // current values before GUI updates resume.
            dialogEditor.Reset(args.Context,true);
            dialogEditor.RefreshValues(args.Context,true);
            
            editor.ResumeGuiUpdates(args.Context);
            
            // When this command is modal, the editor is activated modal too, so that the results
            // below are read once it has closed.
            if (this.ActivateModal)
                editor.ActivateModal = true;

            m_lastEditor = editor;
            this.fireEndLongOperationEvent(args.Context);

            // A docked wrapper is activated with true. A modal plain editor is activated with
            // false and no layout pass. A non-modal plain editor gets a layout pass both before
            // and after activation.
            if (editor != dialogEditor)
            {
                dialogEditor.Activate(args.Context, true);
                dialogEditor.PerformLayout(args.Context, true);
            }
            else
            {
                if (editor.ActivateModal)
                {
                    editor.Activate(args.Context, false);
                }
                else
                {
                    editor.PerformLayout(args.Context, true);
                    editor.Activate(args.Context, false);
                    editor.PerformLayout(args.Context, true);
                }
            }

            if (editor.ActivateModal)
            {
                // ResultData holds the editor's close results; the subclasses shown compare it
                // with "OK" after doAction returns.
                this.ResultData = editor.CloseResults;

                // If the editor worked on a document, that document's GUID path is kept and
                // exposed through ResultObjectCopyId.
                if (editor.GetWorkingData() is IDocumentComm)
                {
                    IDocumentComm docCopyToAdd = (IDocumentComm)editor.GetWorkingData();
                    this.m_resultObjectCopyId = new GuidPath(docCopyToAdd).GetPathFromLastGuid();
                }
            }
        }

        /// <summary>
        /// Runs EditObjectCommand on the object's GUID, with this action as caller and the same
        /// arguments; if the lookup returns null, nothing happens.
        /// </summary>
        private void openDirectEditDialog(string objectId, string viewSpecId, ICommBase caller, CommandEventArgs args)
        {
            ICommBase obj = this.FindObject<ICommBase>(objectId, args.Context);
            if (obj != null)
            {
                CommandBase editAction = new Welvoro.CoolSim.Commands.EditObjectCommand();
                editAction.DataPath = ((IGuidComm)obj).GUID;
                editAction.Run(this, args);
            }
        }
    }
}

/*
 * Edits a working copy of the object found at DataPath, then writes it back to that object.
 * InitializeDataHandlers creates the "Data" handler, which holds the copy, and the "Aid" setup
 * helper, and it must run before BuildSpec, the refresh and apply methods, or the Fire methods
 * that touch the aid, all of which dereference them. RefreshValues reloads the copy and pushes it
 * into the child EditorGroupViewSpec groups. ApplyValues pulls the group values into the copy,
 * runs the configured rules and commits the copy to the source. The Fire methods raise editor
 * commands that HandleCommandEvent dispatches. Script requests flagged on the aid are worked off
 * by doScriptRequests in a loop whose depth is bounded.
 */
#region Using directives

using System;
using System.ComponentModel;
using System.Collections.Generic;
using Welvoro.Comm.Context;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Containers;
using System.Drawing;
using System.Windows.Forms;
using System.Linq;
using Welvoro.Comm.Gui.Utils;

#endregion

namespace Welvoro.Comm.Gui.ViewSpecs
{
    public class EditorViewSpec : TabsViewSpec, IEditorViewSpec
    {
        protected string m_currentObjectType;
        protected EditorStatus m_editorStatus;
        protected IVirtualDataHandlerComm m_data;
        protected IGuiSetupAid m_aid;
        protected bool m_isModal;
        protected string m_closeResults;
        protected bool m_removeSynchronization;

        /// <summary>
        /// Each rule path names where rule containers are found for one editor action. An empty
        /// path makes runRules skip that action, and GetRules leave it out.
        /// </summary>
        protected string m_ruleApplyPath;
        protected string m_ruleUpdateSpecPath;
        protected string m_ruleBuildSpecPath;
        protected string m_ruleRebuildPath;
        protected string m_ruleRefreshPath;
        protected string m_ruleValidatePath;
        protected string m_ruleBeforeCommit;

        /// <summary>
        /// When non-empty, closeOut unreserves this name on the parent of the edited object and
        /// then clears it.
        /// </summary>
        protected string m_lastReserved;

        protected bool m_isEmbedded;

        /// <summary>
        /// One entry per recorded script run: rule name, time recorded, and the joined script text.
        /// Entries are only appended.
        /// </summary>
        private List<CBTriplet<string, DateTime, string>> m_scriptRuns;
        /// <summary>
        /// Maps a caller-supplied run number to an index in m_scriptRuns. Reusing a run number
        /// points it at the newest entry, and the older entry becomes unreachable through
        /// GetRuleRuns.
        /// </summary>
        private Dictionary<int, int> m_scriptMap;
        private List<IViewSpec> m_ruleListeners;
        /// <summary>
        /// Rule containers cached by rule name alone, so a changed path property has no effect for
        /// that rule until the cache is cleared on EditorOK or EditorCancel.
        /// </summary>
        private Dictionary<string, IRulesContainerBase> m_cachedRulesContainers;
        /// <summary>
        /// Shared by nested doScriptRequests calls so that re-entrant script handling stays
        /// bounded. Only the outermost call resets it.
        /// </summary>
        private int m_scriptDepth;

        private bool m_lockScripts;

        [StateProperty(FieldTypes.Text), Category("EditorViewSpec")]
        [Description("The type of the current editing object.")]
        public string CurrentEditingType 
        { 
            get 
            {
                return m_currentObjectType;
            }
            set 
            {
                m_currentObjectType = value;
            }
        }

        [StateProperty(FieldTypes.Text)] 
        public virtual EditorStatus Status
        {
            get
            {
                return m_editorStatus;
            }
            set
            {
                m_editorStatus = value;
            }
        }

        [StateProperty(FieldTypes.Boolean)]
        public virtual bool ActivateModal
        {
            get
            {
                return m_isModal;
            }
            set
            {
                m_isModal = value;
            }
        }

        [StateProperty(FieldTypes.Boolean)]
        public virtual bool IsEmbedded
        {
            get
            {
                return m_isEmbedded;
            }
            set
            {
                m_isEmbedded = value;
            }
        }

        [StateProperty(FieldTypes.Boolean)]
        public virtual bool RemoveSynchronization
        {
            get
            {
                return m_removeSynchronization;
            }
            set
            {
                m_removeSynchronization = value;
            }
        }

        /// <summary>
        /// The five capability flags below all default to true.
        /// </summary>
        protected bool m_canEditorAddToLibrary = true;

        [StateProperty(FieldTypes.Boolean)]
        public virtual bool CanEditorAddToLibrary
        {
            get
            {
                return m_canEditorAddToLibrary;
            }
            set
            {
                m_canEditorAddToLibrary = value;
            }
        }

        protected bool m_canApply = true;

        [StateProperty(FieldTypes.Boolean)]
        public virtual bool CanApply
        {
            get
            {
                return m_canApply;
            }
            set
            {
                m_canApply = value;
            }
        }

        protected bool m_canReset = true;

        [StateProperty(FieldTypes.Boolean)]
        public virtual bool CanReset
        {
            get
            {
                return m_canReset;
            }
            set
            {
                m_canReset = value;
            }
        }

        protected bool m_canExport = true;

        [StateProperty(FieldTypes.Boolean)]
        public virtual bool CanExport
        {
            get
            {
                return m_canExport;
            }
            set
            {
                m_canExport = value;
            }
        }

        protected bool m_showName = true;

        [StateProperty(FieldTypes.Boolean)]
        public virtual bool ShowName
        {
            get
            {
                return m_showName;
            }
            set
            {
                m_showName = value;
            }
        }

        [StateProperty(FieldTypes.Text)]
        public virtual string CloseResults
        {
            get
            {
                return m_closeResults;
            }
            set
            {
                m_closeResults = value;
            }
        }

        [StateProperty(FieldTypes.Text)]
        public virtual string RuleApplyPath
        {
            get
            {
                return m_ruleApplyPath;
            }
            set
            {
                m_ruleApplyPath = value;
            }
        }

        [StateProperty(FieldTypes.Text)]
        public virtual string RuleRebuildPath
        {
            get
            {
                return m_ruleRebuildPath;
            }
            set
            {
                m_ruleRebuildPath = value;
            }
        }

        [StateProperty(FieldTypes.Text)]
        public virtual string RuleBuildSpecPath
        {
            get
            {
                return m_ruleBuildSpecPath;
            }
            set
            {
                m_ruleBuildSpecPath = value;
            }
        }

        [StateProperty(FieldTypes.Text)]
        public virtual string RuleUpdateSpecPath
        {
            get
            {
                return m_ruleUpdateSpecPath;
            }
            set
            {
                m_ruleUpdateSpecPath = value;
            }
        }

        [StateProperty(FieldTypes.Text)]
        public virtual string RuleRefreshPath
        {
            get
            {
                return m_ruleRefreshPath;
            }
            set
            {
                m_ruleRefreshPath = value;
            }
        }

        [StateProperty(FieldTypes.Text)]
        public virtual string RuleValidatePath
        {
            get
            {
                return m_ruleValidatePath;
            }
            set
            {
                m_ruleValidatePath = value;
            }
        }

        [StateProperty(FieldTypes.Text)]
        public virtual string RuleBeforeCommit
        {
            get
            {
                return m_ruleBeforeCommit;
            }
            set
            {
                m_ruleBeforeCommit = value;
            }
        }

        /// <summary>
        /// Only the collections are created here. m_data and m_aid stay null until
        /// InitializeDataHandlers.
        /// </summary>
        public EditorViewSpec() : base()
        {
            m_type = ControlTypes.EditorContainer;
            m_scriptRuns = new List<CBTriplet<string, DateTime, string>>();
            m_scriptMap = new Dictionary<int, int>();
            m_ruleListeners = new List<IViewSpec>();
            m_cachedRulesContainers = new Dictionary<string, IRulesContainerBase>();
        }

        /// <summary>
        /// Any object may be added to an editor.
        /// </summary>
        public override bool CanAddObject(ICommBase itemComm)
        {
            return true;
        }

        /// <summary>
        /// The same spec can be added twice, and it is then notified twice per run.
        /// </summary>
        public virtual void AddRuleRunListener(IViewSpec spec)
        {
            m_ruleListeners.Add(spec);
        }

        /// <summary>
        /// Records one rule run and notifies every listener with an "EditorScriptRun" command whose
        /// data carries that listener's GUID.
        /// </summary>
        public virtual void AddRuleRun(string name, IContainerComm run, int runNum, ICommContext context)
        {
            var detail = new List<string>();
            foreach (var script in run.GetCommChildren<StringComm>(false))
            {
                // Inserting at index 0 reverses child order. For scripts A then B, the detail
                // reads B's block, the separator, then A's block.
                detail.Insert(0, "Script: " + script.Name + "\n" + script.Value);
            }

            m_scriptMap[runNum] = m_scriptRuns.Count;
            m_scriptRuns.Add(new CBTriplet<string, DateTime, string>(name, DateTime.Now, detail.JoinByString("\n|---------\n")));

            foreach (var spec in m_ruleListeners)
            {
                var data = new Dictionary<string, object>();
                data["Listener"] = spec.GUID;
                var args = new CommandEventArgs("EditorScriptRun", this, CurrentContext, data);
                // The listener's handling depth is raised only for the duration of this call.
                spec.EventHandlingDepth++;
                spec.HandleCommandEvent(this, args);
                spec.EventHandlingDepth--;
            }
        }

        /// <summary>
        /// Returns runs ordered by run number, highest first, whatever order they were added in.
        /// For example, keys 1, 3, 2 come back as runs 3, 2, 1.
        /// </summary>
        public virtual List<CBTriplet<string, DateTime, string>> GetRuleRuns(ICommContext context)
        {
            var retval = new List<CBTriplet<string, DateTime, string>>();
            List<int> runs = m_scriptMap.Keys.ToArray().ToList();
            runs.Sort();
            runs.Reverse();

            foreach (var run in runs)
            {
                retval.Add(m_scriptRuns[m_scriptMap[run]]);
            }
            return retval;
        }

        /// <summary>
        /// obj must implement IDefaultId, or the cast throws. Each comma-separated test name maps
        /// to its property or atom value cast to string, and a repeated name keeps its last value.
        /// </summary>
        public virtual Dictionary<string, string> GetDefaultTestProperties(ICommBase obj)
        {
            var rval = new Dictionary<string, string>();
            foreach (var name in ((IDefaultId)obj).DefaultPropertyTests.SplitByComma())
            {
                rval[name] = (string)obj.GetPropertyOrAtomValue(name, true);
            }
            return rval;
        }

        /// <summary>
        /// Same as GetDefaultTestProperties but over DefaultPropertyNames, the values that are
        /// stored as the default.
        /// </summary>
        public virtual Dictionary<string, string> GetDefaultProperties(ICommBase obj)
        {
            var rval = new Dictionary<string, string>();
            foreach (var name in ((IDefaultId)obj).DefaultPropertyNames.SplitByComma())
            {
                rval[name] = (string)obj.GetPropertyOrAtomValue(name, true);
            }
            return rval;
        }

        /// <summary>
        /// Collects rule actions in a fixed order: BuildSpec, UpdateSpec, Rebuild,
        /// PostRefreshValues, ApplyValues, ValidateValues, BeforeCommit. Each pair holds the path
        /// and the rule name used as the container key.
        /// </summary>
        public virtual List<IRuleAction> GetRules(ICommContext context)
        {
            var retval = new List<IRuleAction>();
            var paths = new List<CBPair<string, string>>();

            if (!String.IsNullOrEmpty(RuleBuildSpecPath))
            {
                paths.Add(new CBPair<string, string>(RuleBuildSpecPath, "BuildSpec"));
            }
            if (!String.IsNullOrEmpty(RuleUpdateSpecPath))
            {
                paths.Add(new CBPair<string, string>(RuleUpdateSpecPath, "UpdateSpec"));
            }
            if (!String.IsNullOrEmpty(RuleRebuildPath))
            {
                paths.Add(new CBPair<string, string>(RuleRebuildPath, "Rebuild"));
            }
            if (!String.IsNullOrEmpty(RuleRefreshPath))
            {
                paths.Add(new CBPair<string, string>(RuleRefreshPath, "PostRefreshValues"));
            }
            if (!String.IsNullOrEmpty(RuleApplyPath))
            {
                paths.Add(new CBPair<string, string>(RuleApplyPath, "ApplyValues"));
            }
            if (!String.IsNullOrEmpty(RuleValidatePath))
            {
                paths.Add(new CBPair<string, string>(RuleValidatePath, "ValidateValues"));
            }
            if (!String.IsNullOrEmpty(RuleBeforeCommit))
            {
                paths.Add(new CBPair<string, string>(RuleBeforeCommit, "BeforeCommit"));
            }

            foreach (var path in paths)
            {
                if (!String.IsNullOrEmpty(path.First))
                {
                    // A path may resolve to several objects. Each rules container found adds its
                    // entry for that rule name, and other objects are ignored.
                    foreach (var obj in PathComm.FindObjects(path.First, context))
                    {
                        if (obj is IRulesContainerBase)
                        {
                            retval.Add((IRuleAction)((IRulesContainerBase)obj)[path.Second]);
                        }
                    }
                }
            }

            return retval;
        }

        /// <summary>
        /// Idempotent: each helper is created only if missing, so repeated calls keep existing
        /// state.
        /// </summary>
        public virtual void InitializeDataHandlers(ICommContext context)
        {
            if (m_data == null)
            {
                m_data = new VirtualDataHandlerComm();
                m_data.Name = "Data";
                // The data handler is created first because the aid's DataPath is set to the
                // handler's GUID.
                Add(m_data);
                m_data.DataPath = DataPath;
            }
            if (m_aid == null)
            {
                m_aid = new GuiSetupAid();
                m_aid.Name = "Aid";
                m_aid.DataPath = m_data.GUID;
                // The aid records this spec's GUID so it can refer back to this editor.
                m_aid.ViewSpec = this.GUID;
                Add(m_aid);
            }
        }

        /// <summary>
        /// Rebuilds the editor from scratch. GUI updates are suspended, the aid and copy are
        /// reloaded, the aid's items are updated from the front copy, and existing child view specs
        /// are removed before the base class builds new ones.
        /// </summary>
        public override void BuildSpec(ICommContext context, bool recurse)
        {
            SuspendGuiUpdates(context);

            m_aid.Initialize(context);

            m_data.DataPath = DataPath;
            m_data.ReloadData(context);

            m_aid.UpdateDataItems(m_aid.GetFrontCopy(context), context);

            Clear<IViewSpec>();
            base.BuildSpec(context, recurse);

            // The layout is normalized after the build so the newly created children are included.
            EditorLayout.Normalize(this);

            ResumeGuiUpdates(context);
        }

        /// <summary>
        /// Runs "UpdateSpec" rules after the base update and before normalizing, so changes the
        /// rules make to the layout are normalized too.
        /// </summary>
        public override void UpdateSpec(ICommContext context, bool recurse)
        {
            SuspendGuiUpdates(context);
            base.UpdateSpec(context, recurse);

            runRules("UpdateSpec", context);
            EditorLayout.Normalize(this);

            ResumeGuiUpdates(context);
        }

        public override void InitializeSpec(ICommContext context, bool recurse)
        {
            base.InitializeSpec(context, recurse);
            // Registers this editor under "ObjectRemoved" by GUID. closeOut removes the same
            // entry.
            context.CurrentApplication.GetDataSystem(context).AddDataItem("ObjectRemoved", "Editor", this.GUID, context);
        }

        /// <summary>
        /// Synchronization is enabled only for an editor proxy, when RemoveSynchronization is false
        /// and the "General" preference "Keep Editors Synchronized" is true.
        /// </summary>
        public override void InitializeControl(ICommContext context, bool recurse)
        {
            base.InitializeControl(context, recurse);

            if (ControlProxy is IEditorProxy)
            {
                var src = PathComm.FindObject(DataPath, context);

                var prefsLib = (IPreferencesComm)context.CurrentMainApplication["Preferences"];
                var canKeepSynchronized = (!RemoveSynchronization && prefsLib.GetPreferenceAsBool("General", "Keep Editors Synchronized", context));
                m_aid.KeepSynchronized(canKeepSynchronized, context);
            }
        }

        /// <summary>
        /// Pushes group values into the working copy only, without touching the source object.
        /// </summary>
        public virtual void ApplyValuesToCopy(ICommContext context, bool recurse)
        {
            // m_aid is read before the null check, so the aid must already exist. Events are
            // turned off while values are copied and turned back on only if they were on before.
            var canHandle = m_aid.GetCanHandleEvents();

            if (canHandle && m_aid != null)
            {
                m_aid.SetCanHandleEvents(false);
            }

            try
            {
                // Only direct EditorGroupViewSpec children are applied here. Each one is asked to
                // apply recursively.
                foreach (var child in GetCommChildren<EditorGroupViewSpec>(false))
                {
                    child.ApplyValues(context, true);
                }

                // Rules read the editor from the context under these keys, so they must be set
                // before runRules.
                context.CurrentNode = this;
                context.AddObjectItem("ViewSpec", this);
                context.AddObjectItem("EditorView", this);

                if (!String.IsNullOrEmpty(RuleApplyPath))
                {
                    runRules("ApplyValues", context);
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
            finally
            {
                // Script requests are processed even when applying failed, and before events are
                // turned back on.
                if (m_aid != null)
                {
                    doScriptRequests(context);
                    if (canHandle)
                    {
                        m_aid.SetCanHandleEvents(true);
                    }
                }
            }
        }

        /// <summary>
        /// This is the full commit. The order of steps is: take the undo snapshot, apply reserved
        /// names, fill the working copy, run the BeforeCommit rules, store defaults if requested,
        /// write the copy back to the source, refresh the document and mark it changed, then handle
        /// script requests and announce "ApplyData". Exceptions are reported to the message library
        /// and are not rethrown.
        /// </summary>
        public override void ApplyValues(ICommContext context, bool recurse)
        {
            // When this runs, events are turned off. The nested ApplyValuesToCopy then reads the
            // flag as false and leaves it off, so only this method turns events back on.
            var canHandle = m_aid.GetCanHandleEvents();
            if (canHandle && m_aid != null)
            {
                m_aid.SetCanHandleEvents(false);
            }

            // The source is resolved before the try block so that the catch can use its name in
            // the reported exception.
            var src = PathComm.FindObject(DataPath, context);

            try
            {
                /* Save off the current state of what we are editing to the redo/undo lib */
                if (src is IDocumentComm && context.CurrentRootDocument != null)
                {
                    // An undo snapshot is taken only when the source is a document and a root
                    // document exists. It is taken before anything is written.
                    context.CurrentApplication.GetRecycleLibrary().TakeSnapShot(context.CurrentRootDocument, (IDocumentComm)src, null, new Dictionary<string, object>(), context);
                }

                if (m_data != null)
                {
                    m_data.ApplyReservedDataNames(context);
                }

                context.CurrentNode = this;
                context.AddObjectItem("ViewSpec", this);
                context.AddObjectItem("EditorView", this);

                ApplyValuesToCopy(context, true);
                runRules("BeforeCommit", context);

                var prefsLib = (IPreferencesComm)context.CurrentMainApplication["Preferences"];
                // Both the cast and the "Defaults" lookup run on every apply, not only when a
                // default is stored.
                var defaultsStateApplier = (DefaultsStateApplier)((IStateApplierSpecSystem)context.CurrentApplication["StateAppliers"])["Defaults"];
                if (ControlProxy is IEditorProxy && src is IDefaultId)
                {
                    var editorProxy = (IEditorProxy)ControlProxy;
                    var asDefault = editorProxy.IsDefault;

                    // A default is stored only when the proxy's default box is set and the source
                    // lists default property names.
                    if (asDefault && !String.IsNullOrEmpty(((IDefaultId)src).DefaultPropertyNames))
                    {
                        // If we get this far we need to change the default for this editor...

                        var tests = new Dictionary<string, string>();
                        var values = new Dictionary<string, string>();
                        // Values come from the working copy, since it now holds the edited values.
                        // The source is used if there is no copy yet.
                        var working = GetWorkingData() ?? src;

                        foreach (var name in ((IDefaultId)src).DefaultPropertyTests.SplitByComma())
                        {
                            tests[name] = (string)working.GetPropertyOrAtomValue(name, true);
                        }

                        foreach (var name in ((IDefaultId)src).DefaultPropertyNames.SplitByComma())
                        {
                            values[name] = (string)working.GetPropertyOrAtomValue(name, true);
                        }

                        // The same test and value maps go to the preferences store and to the
                        // in-memory defaults for the source's full type.
                        defaultsStateApplier.AddDefaultToPreferences(src.FullType, tests, values, "General", context);
                        defaultsStateApplier.AddDefaultForTypeAndPropValues(src.FullType, tests, values);
                    }
                }

                if (m_aid != null)
                {
                    // The edited object is flagged as no longer new before the copy is committed.
                    m_aid.SetAsNotNew();
                }

                if (m_data != null)
                {
                    // Commits the copy to the source, then updates the handler's defaults.
                    m_data.ApplyData(context);
                    m_data.UpdateDefaults(context);
                }

                if (context.CurrentRootDocument != null)
                {
                    // Pending refreshes run before the document is marked changed.
                    context.CurrentRootDocument.RefreshPending(context);
                    context.CurrentRootDocument.DocumentHasChanged(context);
                }

                if (m_aid != null)
                {
                    doScriptRequests(context);
                }
                FireEditorAction("ApplyData", true, context);
            }
            catch(Exception ex)
            {
                context.CurrentApplication.GetMessageLibrary().AddException(ex, src.Name, context);
            }
            finally
            {
                if (m_aid != null && canHandle)
                {
                    m_aid.SetCanHandleEvents(true);
                }
            }
        }

        /// <summary>
        /// Pushes the working copy into the groups without reloading it from the source. Group
        /// refresh, the "PostRefreshValues" rules and script requests all run inside one layout
        /// batch.
        /// </summary>
        public virtual void RefreshValuesFromCopy(ICommContext context, bool recurse)
        {
            var canHandle = m_aid.GetCanHandleEvents();
            if (canHandle && m_aid != null)
            {
                m_aid.SetCanHandleEvents(false);
            }

            try
            {
                // The batch covers this editor's and each group's stylable object. The using block
                // disposes it when the refresh ends, even after an exception.
                using (this.batchLayout())
                {
                    foreach (var child in GetCommChildren<EditorGroupViewSpec>(false))
                    {
                        child.RefreshValues(context, true);
                    }
                    // The "PostRefreshValues" rules run only after every group has refreshed, so
                    // they see the final control values.
                    if (!String.IsNullOrEmpty(RuleRefreshPath))
                    {
                        runRules("PostRefreshValues", context);
                    }

                    if (m_aid != null)
                    {
                        doScriptRequests(context);
                    }
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
            finally 
            {
                if (m_aid != null && canHandle)
                {
                    m_aid.SetCanHandleEvents(true);
                }
            }
        }

        /// <summary>
        /// Reloads the copy from the source, updates the proxy's default flag, then delegates to
        /// RefreshValuesFromCopy.
        /// </summary>
        public override void RefreshValues(ICommContext context, bool recurse)
        {
            var canHandle = m_aid.GetCanHandleEvents();
            if (canHandle && m_aid != null)
            {
                m_aid.SetCanHandleEvents(false);
            }

            try
            {
                // DataPath is reassigned when it has changed or when the copy is empty. ReloadData
                // then always runs.
                if (m_data.DataPath != DataPath || m_data.DataCopy.Count == 0)
                {
                    m_data.DataPath = DataPath;
                }
                m_data.ReloadData(context);

                context.CurrentNode = this;
                context.AddObjectItem("ViewSpec", this);
                context.AddObjectItem("EditorView", this);

                var src = PathComm.FindObject(DataPath, context);

                if (ControlProxy is IEditorProxy && src is IDefaultId)
                {
                    var editorProxy = (IEditorProxy)ControlProxy;

                    var srcDefaults = (IDefaultId)src;
                    var prefsLib = (IPreferencesComm)context.CurrentMainApplication["Preferences"];
                    var defaultsStateApplier = (DefaultsStateApplier)((IStateApplierSpecSystem)context.CurrentApplication["StateAppliers"])["Defaults"];
                    // Looks up the stored defaults for the source's type that match its current
                    // test property values.
                    var props = defaultsStateApplier.GetDefaultProperties(src.FullType, GetDefaultTestProperties(src));

                    // The proxy shows this object as default only if the stored defaults name its
                    // GUID. A missing "GUID" entry clears the flag.
                    if (props.ContainsKey("GUID") && props["GUID"] == ((IGuidComm)src).GUID)
                    {
                        editorProxy.IsDefault = true;
                    }
                    else
                    {
                        editorProxy.IsDefault = false;
                    }
                }

                RefreshValuesFromCopy(context, true);
            }
            catch (Exception ex)
            {
                throw ex;
            }
            finally
            {
                if (m_aid != null && canHandle)
                {
                    m_aid.SetCanHandleEvents(true);
                }
            }
        }

        /// <summary>
        /// The list may hold nulls when a proxy is missing, because of the null-conditional calls.
        /// </summary>
        private IDisposable batchLayout()
        {
            var styleables = new List<object> { this.ControlProxy?.GetStylableObject() };
            foreach(var child in this.GetCommChildren<EditorGroupViewSpec>(false))
            {
                styleables.Add(child.ControlProxy?.GetStylableObject());
            }
            return EditorLayout.Batch(styleables);
        }

        /// <summary>
        /// Handles at most one pending script request per pass, with priority Refresh, Apply,
        /// RefreshFromCopy, ApplyToCopy.
        /// </summary>
        protected void doScriptRequests(ICommContext context)
        {
            // Nested calls made by the handlers below see a non-zero depth and leave the reset to
            // this outermost call.
            var outermost = m_scriptDepth == 0;
            try
            {
            // The counter is shared with nested calls, so the combined number of passes before the
            // depth check fails is three. For example, depth 0 passes, becomes 1, and a nested
            // call starting at 1 gets at most two passes.
            while (m_scriptDepth++ < 3 && (m_aid.ScriptRequestsRefresh || m_aid.ScriptRequestsApply || m_aid.ScriptRequestsApplyToCopy || m_aid.ScriptRequestsRefreshFromCopy))
            {
                if (m_aid.ScriptRequestsRefresh)
                {
                    // Each flag is cleared before its handler runs, so a handler that sets the
                    // flag again queues a new request instead of being lost.
                    m_aid.ScriptRequestsRefresh = false;
                    RefreshValues(context, true);
                    // A reload can change the controls, so the layout is marked as changed.
                    m_aid.LayoutHasChanged = true;
                }
                else if (m_aid.ScriptRequestsApply)
                {
                    m_aid.ScriptRequestsApply = false;
                    ApplyValues(context, true);
                }
                else if (m_aid.ScriptRequestsRefreshFromCopy)
                {
                    m_aid.ScriptRequestsRefreshFromCopy = false;
                    RefreshValuesFromCopy(context, true);
                    m_aid.LayoutHasChanged = true;
                }
                else if (m_aid.ScriptRequestsApplyToCopy)
                {
                    m_aid.ScriptRequestsApplyToCopy = false;
                    ApplyValuesToCopy(context, true);
                }

                // The aid can ask to stop the loop early, and any remaining requests then stay
                // flagged.
                if (m_aid.DiscontinueEventProcessing)
                {
                    break;
                }
            }
            }
            finally
            {
                if (outermost)
                {
                    m_scriptDepth = 0;
                }
            }
        }

        /// <summary>
        /// A removal of the edited object is checked first, whoever sent the event. Commands raised
        /// by this editor are dispatched by name, and all other events go to the aid's context and
        /// then the base class.
        /// </summary>
        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            try
            {
                // Compared against DataPath, so an editor closes when the object it edits is
                // removed.
                if (args.Data.ContainsKey("RemovedObjectGuid") && (string)args.Data["RemovedObjectGuid"] == DataPath)
                {
                    // A dockable parent is closed as a whole, and otherwise the proxy is
                    // force-cancelled.
                    if (this.Parent is DockableEditorViewSpec)
                    {
                        var container = (DockableEditorViewSpec)this.Parent;
                        container.PrepareForCloseOut(args.Context);
                        container.CloseOut(args.Context);
                    }
                    else
                    {
                        ForceCancel(args.Context);
                    }                        
                }
                else if (sender == this)
                {
                    if (args.CommandName == "EditorApply")
                    {
                        ApplyValues(args.Context, true);
                    }
                    else if (args.CommandName == "EditorOK")
                    {
                        // The editor is hidden before applying and closing.
                        if (ControlProxy is IEditorProxy)
                        {                         
                            ((IEditorProxy)ControlProxy).Hide();
                        }
                        // Applying is skipped when the aid reports that it is synching.
                        if (m_aid == null || !m_aid.IsSynching(args.Context))
                        {    
                            ApplyValues(args.Context, true);
                        }
                        
                        PrepareForCloseOut(args.Context);
                        CloseOut(args.Context);
                        // Cached rule containers are dropped on close, so a reopened editor looks
                        // up its rule paths again.
                        m_cachedRulesContainers.Clear();
                    }
                    else if (args.CommandName == "EditorCancel")
                    {
                        PrepareForCloseOut(args.Context);
                        CloseOut(args.Context);
                        m_cachedRulesContainers.Clear();
                    }
                    else if (args.CommandName == "EditorAddToLibrary")
                    {
                    }
                    else if (args.CommandName == "NameReserveRequest")
                    {
                        var result = true;

                        var name = (string)args.Data["RequestedName"];
                        // The result of the local rename decides whether the proxy accepts the
                        // name.
                        result = m_data.RenameDataLocally(name, args.Context);

                        if (ControlProxy is IEditorProxy)
                        {
                            var editorProxy = (IEditorProxy)ControlProxy;
                            editorProxy.AcceptedNameRequest(result, name);
                        }

                        // When synching, an accepted name is written to the source at once instead
                        // of at the next apply.
                        if(result && m_aid != null && m_aid.IsSynching(args.Context))
                        {
                            // save to central...
                            m_data.ApplyReservedDataNames(args.Context);
                        }
                    }
                    else if (args.CommandName == "EditorAddToLibraryCompleted")
                    {   
                    }
                    else if (args.CommandName == "EditorExport")
                    {
                    }
                    else if (args.CommandName == "EditorReset")
                    {
                        // Reset puts back the object's stored values: as when the editor opens, the
                        // copy is reloaded from the object, the groups refreshed and laid out again.
                        Reset(args.Context, true);
                        RefreshValues(args.Context, true);
                        PerformLayout(args.Context, true);
                    }
                    else if (args.CommandName == "EditorDefault")
                    {
                        // The data must contain "IsDefault" as a bool, which FireEditorDefault
                        // supplies.
                        var isDefault = (bool)args.Data["IsDefault"];

                        // The aid records the default first, and then the proxy reflects it.
                        this.GetGuiAid().SetDefault(isDefault, args.Context);

                        if (ControlProxy is IEditorProxy)
                        {
                            var editorProxy = (IEditorProxy)ControlProxy;
                            editorProxy.IsDefault = isDefault;
                        }
                        var src = PathComm.FindObject(DataPath, args.Context);
                    }
                    else if (args.CommandName == "EditorSynchronize")
                    {
                        // Current values are applied before the synchronization mode changes.
                        ApplyValues(args.Context, true);
                        // RemoveSynchronization wins over the requested state, so synchronization
                        // stays off while it is set.
                        var isSynchronized = (RemoveSynchronization == false && (bool)args.Data["IsSynching"]);
                        this.GetGuiAid().KeepSynchronized(isSynchronized, args.Context);
                    }
                }
                else
                {
                    GetGuiAid().UpdateContext(args.Context);
                    base.HandleCommandEvent(sender, args);
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Order matters: the "ObjectRemoved" registration is removed, the base close runs, and
        /// then any reserved name is released on the source's parent.
        /// </summary>
        protected override void closeOut(ICommContext context)
        {
            context.CurrentApplication.GetDataSystem(context).RemoveDataItem("ObjectRemoved", "Editor", this.GUID, context);
            base.closeOut(context);
            if (!String.IsNullOrEmpty(this.m_lastReserved))
            {
                PathComm.FindObject(DataPath, context).Parent.UnreserveName(m_lastReserved);
                m_lastReserved = string.Empty;
            }
        }

        /// <summary>
        /// Returns the working copy, or null before InitializeDataHandlers has run.
        /// </summary>
        public virtual ICommBase GetWorkingData()
        {
            if (m_data != null) return m_data.DataCopy;
            return null;
        }

        public virtual IGuiSetupAid GetGuiAid()
        {
            return m_aid;
        }

        /// <summary>
        /// Announces an editor change with its type and the edited object's path. A null context
        /// falls back to CurrentContext.
        /// </summary>
        public virtual void FireEditorAction(string editorChangeType, bool fireEvent, ICommContext context)
        {
            var dict = new Dictionary<string, object>();
            dict["EditorChangeType"] = editorChangeType;
            dict["Id"] = DataPath;

            var args = new CommandEventArgs("EditorChange", buildTarget("EditorChange", context), context == null ? this.CurrentContext : context, dict);
            FireEvent(args, fireEvent);
        }

        /// <summary>
        /// The NameReserveRequest branch of HandleCommandEvent reads "RequestedName" from this
        /// data.
        /// </summary>
        public virtual void FireEditorNameReserveRequest(string name, bool fireEvent)
        {
            var dict = new Dictionary<string, object>();
            dict["RequestedName"] = name;
            dict["Id"] = DataPath;

            var target = buildTarget("NameReserveRequest", this.CurrentContext);
            var args = new CommandEventArgs("NameReserveRequest", target, this.CurrentContext, dict);
            FireEvent(args, fireEvent);
        }

        /// <summary>
        /// Selections in the root document are cleared before the apply command is raised.
        /// </summary>
        public virtual void FireEditorApply(bool fireEvent)
        {
            ClearSelection(this.CurrentContext);
            var dict = new Dictionary<string, object>();
            var target = buildTarget("EditorApply", this.CurrentContext);
            var args = new CommandEventArgs("EditorApply", target, this.CurrentContext, dict);
            FireEvent(args, fireEvent);
        }

        /// <summary>
        /// Only clears surface planes. It raises no command.
        /// </summary>
        public virtual void FireEditorOKButton(bool fireEvent)
        {
            ClearSurfacePlane(this.CurrentContext);
        }

        /// <summary>
        /// CloseResults is set to "OK" before the command is raised, so it is already set when the
        /// command is handled.
        /// </summary>
        public virtual void FireEditorOK(bool fireEvent)
        {
            ClearSelection(this.CurrentContext);
            m_closeResults = "OK";
            var dict = new Dictionary<string, object>();
            var target = buildTarget("EditorOK", this.CurrentContext);
            var args = new CommandEventArgs("EditorOK", target, this.CurrentContext, dict);
            FireEvent(args, fireEvent);
        }

        /// <summary>
        /// CloseResults is set to "Cancel" before the command is raised.
        /// </summary>
        public virtual void FireEditorCancel(bool fireEvent)
        {
            ClearSelection(this.CurrentContext);
            m_closeResults = "Cancel";
            var dict = new Dictionary<string, object>();
            var target = buildTarget("EditorCancel", this.CurrentContext);
            var args = new CommandEventArgs("EditorCancel", target, this.CurrentContext, dict);
            FireEvent(args, fireEvent);
        }

        public virtual void FireEditorRemove(Point location, bool fireEvent)
        {
            var dict = new Dictionary<string, object>();
            var target = buildTarget("EditorRemove", this.CurrentContext);
            var args = new CommandEventArgs("EditorRemove", target, this.CurrentContext, dict);
            FireEvent(args, fireEvent);
        }

        /// <summary>
        /// Sends the editor, the front copy and the aid both as GUIDs and as objects, so that
        /// handlers can use either form.
        /// </summary>
        public virtual void FireEditorExport(bool fireEvent)
        {
            var dict = new Dictionary<string, object>();
            dict["Editor"] = GUID;
            dict["DataCopy"] = m_aid.GetFrontCopy(CurrentContext).GUID;
            dict["Aid"] = m_aid.GUID;
            dict["EditorObj"] = this;
            dict["DataCopyObj"] = m_aid.GetFrontCopy(CurrentContext);
            dict["AidObj"] = m_aid;
            var target = buildTarget("EditorExport", this.CurrentContext);
            var args = new CommandEventArgs("EditorExport", target, this.CurrentContext, dict);
            FireEvent(args, fireEvent);
        }

        public virtual void FireEditorReset(bool fireEvent)
        {
            var dict = new Dictionary<string, object>();
            var target = buildTarget("EditorReset", this.CurrentContext);

            var args = new CommandEventArgs("EditorReset", target, this.CurrentContext, dict);
            FireEvent(args, fireEvent);
        }

        /// <summary>
        /// The proxy must be an IEditorProxy, or the cast throws.
        /// </summary>
        public virtual void FireEditorDefault(bool fireEvent)
        {
            var dict = new Dictionary<string, object>();
            dict["IsDefault"] = ((IEditorProxy)ControlProxy).IsDefault;
            var target = buildTarget("EditorDefault", this.CurrentContext);
            var args = new CommandEventArgs("EditorDefault", target, this.CurrentContext, dict);
            FireEvent(args, fireEvent);
        }

        public virtual void FireEditorSynchronize(bool fireEvent)
        {
            var dict = new Dictionary<string, object>();
            var target = buildTarget("EditorSynchronize", this.CurrentContext);  
            var args = new CommandEventArgs("EditorSynchronize", target, this.CurrentContext, dict);
            // "IsSynching" is read by the EditorSynchronize branch of HandleCommandEvent.
            dict["IsSynching"] = ((IEditorProxy)ControlProxy).IsSynchronize;
            FireEvent(args, fireEvent);
        }

        /// <summary>
        /// Runs one rule from the first rules container found under the paths.
        /// </summary>
        protected virtual void runRulePaths(string rule, string paths, ICommContext context)
        {
            // SkipScriptRun is one-shot: it suppresses exactly one run and is then cleared.
            if (m_aid != null && m_aid.SkipScriptRun)
            {
                m_aid.SkipScriptRun = false;
                return;
            }

            // Rules read this editor from the context as "Target" and "ViewSpec".
            context.AddObjectItem("Target", this);
            var specGuiSys = context.GetObject("ViewSpec");
            context.AddObjectItem("ViewSpec", this);

            // A cached container is used without looking at paths again, even if a different path
            // string is passed.
            if (m_cachedRulesContainers.ContainsKey(rule))
            {
               m_cachedRulesContainers[rule].RunRule(rule, rule, context);
               return;
            }

            foreach (var cont in PathComm.FindObjects(paths, context))
            {
                if (cont is IRulesContainerBase)
                {
                    // Only the first rules container is cached and run. Later matches under the
                    // same paths are ignored.
                    m_cachedRulesContainers[rule] = (IRulesContainerBase)cont;
                    ((IRulesContainerBase)cont).RunRule(rule, rule, context);
                    break;
                }
            }
        }

        /// <summary>
        /// An action runs only if its name appears in the comma-separated Rules list, the
        /// application contains "Rules", and that action's path is non-empty. The parts of Rules
        /// are not trimmed, so a space after a comma stops a name from matching.
        /// </summary>
        protected override void runRules(string action, ICommContext context)
        {
            // GUI updates stay suspended for the whole run and are resumed in finally, even if a
            // rule throws.
            SuspendGuiUpdates(context);         
            try
            {
            context.AddObjectItem("Target", this);
            context.AddObjectItem("EditorView", this);

            if (!String.IsNullOrEmpty(Rules) && context.CurrentApplication.Contains("Rules"))
            {
                var rules = Rules.Split(',');

                foreach (var rule in rules)
                {
                    // A name listed twice in Rules runs that rule twice.
                    if (action == rule)
                    {
                        switch (rule)
                        {
                            case "BuildSpec":
                                if (String.IsNullOrEmpty(RuleBuildSpecPath))
                                {
                                    // Inside the switch, continue moves on to the next listed
                                    // rule.
                                    continue;
                                }
                                runRulePaths(rule, RuleBuildSpecPath, context);
                                break;
                            case "UpdateSpec":
                                if (String.IsNullOrEmpty(RuleUpdateSpecPath))
                                {
                                    continue;
                                }
                                runRulePaths(rule, RuleUpdateSpecPath, context);
                                break;
                            case "Rebuild":
                                if (String.IsNullOrEmpty(RuleRebuildPath))
                                {
                                    continue;
                                }
                                runRulePaths(rule, RuleRebuildPath, context);
                                break;
                            case "PostRefreshValues":
                                if (String.IsNullOrEmpty(RuleRefreshPath))
                                {
                                    continue;
                                }
                                runRulePaths(rule, RuleRefreshPath, context);
                                break;
                            case "ApplyValues":
                                if (String.IsNullOrEmpty(RuleApplyPath))
                                {
                                    continue;
                                }
                                runRulePaths(rule, RuleApplyPath, context);
                                break;
                            case "ValidateValues":
                                if (String.IsNullOrEmpty(RuleValidatePath))
                                {
                                    continue;
                                }
                                runRulePaths(rule, RuleValidatePath, context);
                                break;
                            case "BeforeCommit":
                                if (String.IsNullOrEmpty(RuleBeforeCommit))
                                {
                                    continue;
                                }
                                runRulePaths(rule, RuleBeforeCommit, context);
                                break;
                        }
                    }
                }
            }
            }
            finally
            {
                ResumeGuiUpdates(context);
            }
        }

        /// <summary>
        /// The long-operation events are sent straight to the session's command system, not through
        /// FireEvent.
        /// </summary>
        public virtual void StartBusy(ICommContext context)
        {
            fireStartLongOperationEvent(context);
        }

        public virtual void EndBusy(ICommContext context)
        {
            fireEndLongOperationEvent(context);
        }

        protected virtual void fireStartLongOperationEvent(ICommContext context)
        {
            var dict = new Dictionary<string, object>();
            dict["EditingObjectId"] = this.DataPath;
            // Needs the aid, since the front copy's GUID is sent along with the edited object's
            // path.
            dict["EditingCopyObjectId"] = m_aid.GetFrontCopy(context).GUID;
            var cmdArgs = new CommandEventArgs("StartLongOperation", buildTarget("StartLongOperation", context), context, dict);
            context.CurrentApplication.Session.Commands.SendCommandEvent(this, cmdArgs);
        }

        protected virtual void fireEndLongOperationEvent(ICommContext context)
        {
            var dict = new Dictionary<string, object>();
            dict["EditingObjectId"] = this.DataPath;
            dict["EditingCopyObjectId"] = m_aid.GetFrontCopy(context).GUID;
            var cmdArgs = new CommandEventArgs("EndLongOperation", buildTarget("EndLongOperation", context), context, dict);
            context.CurrentApplication.Session.Commands.SendCommandEvent(this, cmdArgs);
        }

        /// <summary>
        /// Script requests flagged during validation are handled at once.
        /// </summary>
        public override void ValidateValues(ICommContext context, bool recurse)
        {          
            base.ValidateValues(context, recurse);
            doScriptRequests(context);
        }
        private void ClearSurfacePlane(ICommContext context)
        {
            var doc = context.CurrentDocument;
            var rootDoc = this.CurrentContext.CurrentRootDocument;
            // The root document is taken from CurrentContext, while the context argument is passed
            // on. Only a root document whose Type equals the literal checked here is cleared.
            if (rootDoc != null && rootDoc.Type == "CoolSimDoc")
            {
                rootDoc.RemoveSurfacePlanes("Graphics", context);
            }
        }

        /// <summary>
        /// This has an effect only when the proxy is an editor proxy.
        /// </summary>
        public virtual void ForceCancel(ICommContext context)
        {
            if(ControlProxy is IEditorProxy)
            {
                var editorProxy = (IEditorProxy)ControlProxy;
                editorProxy.ForceCancel();
            }
        }

        private void ClearSelection(ICommContext context)
        {
            var doc = context.CurrentDocument;
            var rootDoc = this.CurrentContext.CurrentRootDocument;
            // Same type test as ClearSurfacePlane, but this clears selections instead of surface
            // planes.
            if(rootDoc != null && rootDoc.Type == "CoolSimDoc")
            {
                rootDoc.RemoveSelections("Graphics", context);
            }
        }
    }
}

/*
 * Supplies the main application window's view spec, which acts as the central hub for dialogs,
 * busy state, window placement and the title. The spec builds the window title from its label and
 * the current package. It opens dialogs and collects their results, and it handles command events
 * sent up by dialogs and long operations. It also saves and restores window geometry and
 * state-applier state in the application's preferences. Preferences are read on Reset and written
 * on ApplyValues, under a group keyed by the screen manager's group id. The busy stack and the
 * open-dialog map are the state that the command handlers and OpenDialog share.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Utils;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    /// <summary>
    /// The main-form spec, which receives commands addressed to the application and routes any it
    /// does not recognise to the base FormViewSpec.
    /// </summary>
    public class ApplicationViewSpec : FormViewSpec, IApplicationViewSpec
    {
        #region Member Variables

        /// <summary>
        /// Holds one entry per StartLongOperation not yet matched by an EndLongOperation, with its
        /// sender and arguments, so nested long operations only toggle the busy state at the
        /// outermost start and end.
        /// </summary>
        Stack<CBPair<ICommBase, CommandEventArgs>> m_busyStack;
        /// <summary>
        /// Maps a dialog GUID to the result container that OpenDialog returned for it, so
        /// HandleCommandEvent can tell that a DialogClosingResults sender is a dialog this spec
        /// opened.
        /// </summary>
        Dictionary<string, IContainerComm> m_openDialogs;

        /// <summary>
        /// Set between ClosingRequestStarted and ClosingRequestCancelled; while it is set, a dialog
        /// giving up topmost does not clear the form's topmost owner.
        /// </summary>
        bool m_closingRequestInitiated;

        #endregion
        #region Constructors
        public ApplicationViewSpec()
        {
            // The title is a format string that UpdateCurrentTitle fills with the label and the
            // current package's display name.
            m_type = ControlTypes.MainForm;
            m_title = "{0} - {1}";
            // The window starts hidden and fully transparent (see Opacity below); the zero start
            // width and height are replaced when Reset loads the saved window geometry.
            this.Visible = false;
            m_windowStartCentered = true;
            m_windowStartWidth = 0;
            m_windowStartHeight = 0;
            m_busyStack = new Stack<CBPair<ICommBase, CommandEventArgs>>();
            m_openDialogs = new Dictionary<string, IContainerComm>();

            Dock = AlignmentTypes.DockFill;
            // State appliers run after a rebuild and again on activation.
            AppliersRunAt = "PostRebuild,Activate";
            Opacity = 0.0;
            m_showInTaskbar = true;
            m_dontCheckTriggers = false;
        }


        #endregion
        #region Properties

        #endregion
        #region Public Methods
        [LaunchableMethod("App")]
        public override void UpdateCurrentTitle(ICommContext context)
        {
            // Falls back to the bare label when Title is empty or no package is current.
            string newCurrentTitle = this.Label;
            if (!string.IsNullOrEmpty(this.Title))
            {
                IPackageComm pkg = context.CurrentApplication.Session.CurrentContext.CurrentPackage;
                if (pkg != null)
                {
                    // The display name is refreshed before formatting so the title reflects the
                    // package's latest name; e.g. Label "Editor" and DisplayName "Plan A" with
                    // Title "{0} - {1}" give "Editor - Plan A".
                    pkg.UpdateDisplayName(context);
                    newCurrentTitle = string.Format(this.Title, this.Label, pkg.DisplayName);
                }
            }

            // The title-change event fires only on an actual change, so repeated refreshes do not
            // spam listeners.
            if (CurrentTitle != newCurrentTitle)
            {
                CurrentTitle = newCurrentTitle;
                FireTitleChange(true);
            }
        }

        /// <summary>
        /// Reports whether a close of the application is in progress, which decides how
        /// DialogWantsTopMost handles a release request.
        /// </summary>
        public virtual bool HasClosingRequestBeenInitiated(ICommContext context)
        {
            return m_closingRequestInitiated;
        }
        public void ClosingRequestStarted(ICommContext context)
        {
            m_closingRequestInitiated = true;
        }
        /// <summary>
        /// Cancelling a close also drops any topmost assignment on the main form, because the flag
        /// had been suppressing that release.
        /// </summary>
        public void ClosingRequestCancelled(ICommContext context)
        {
            m_closingRequestInitiated = false;
            ((IForm)ControlProxy).AssignTopmost(null);
        }

        /// <summary>
        /// Prepares and shows a dialog, then returns a container describing the outcome. For a
        /// modal dialog the container holds "DialogClosingResults" plus one entry per property
        /// named in PropertiesForResults. For a non-modal dialog it holds only "Dialog" with the
        /// GUID, and closing happens later in HandleCommandEvent.
        /// </summary>
        public IContainerComm OpenDialog(IStandardFormView dialog, ICommContext context)
        {
            var rdr = new SimpleContainerComm();

            /* ******************************************************************* */
            /* Put the form into the application before being closed if necessary */
            if (dialog.Parent == null)
            {
                Add(dialog);
            }
            /* End Put the form into the application before being closed if necessary */
            /* ******************************************************************* */

            m_openDialogs[dialog.GUID] = rdr;
            if (dialog.WindowStartCentered)
            {
                dialog.WindowStartX = (int)((this.WindowStartX + WindowStartWidth) / 2.0 - dialog.WindowStartWidth / 2.0);
                dialog.WindowStartY = (int)((this.WindowStartY + WindowStartHeight) / 2.0 - dialog.WindowStartHeight / 2.0);
            }
            else
            {
                // A non-centred dialog is offset 30 units right and down from the application's
                // start position.
                dialog.WindowStartX = WindowStartX + 30;
                dialog.WindowStartY = WindowStartY + 30;
            }


            // The dialog goes through the full lifecycle, from building and initialising the spec
            // through rebuild, control setup, reset and value refresh, before it is shown.
            dialog.BuildSpec(context, true);
            dialog.InitializeSpec(context, true);
            dialog.UpdateSpec(context, true);
            dialog.Rebuild(context, true);
            dialog.InitializeControl(context, true);
            dialog.Reset(context, true);
            dialog.RefreshValues(context, true);

            if (dialog.IsModal)
            {
                dialog.PerformLayout(context, true);
                // For a modal dialog, the results below are read straight after Activate returns,
                // and the dialog is then closed out in the same call.
                dialog.Activate(context, false);

                var strrdr = new Welvoro.Comm.Atoms.StringComm();
                strrdr.Name = "DialogClosingResults";
                strrdr.Value = dialog.DialogResults.ToString();
                rdr.Add(strrdr);
                if (!string.IsNullOrEmpty(dialog.PropertiesForResults))
                {
                    // PropertiesForResults is a comma-separated list; each name is read as a
                    // property or atom value and wrapped as a comm object stored under that same
                    // name.
                    string[] props = StringUtilities.SplitByComma(dialog.PropertiesForResults).ToArray();
                    foreach (var p in props)
                    {
                        var prop = dialog.GetPropertyOrAtomValue(p);
                        rdr.Add(p, CommFactory.ConvertToComm(prop));
                    }
                }

                dialog.PrepareForCloseOut(context);
                dialog.CloseOut(context);

                if (context.CurrentApplication.IsRunningInDebugMode(context))
                {
                    // In debug mode a duplicate named with a " Copy" suffix is passed to the
                    // recycle library after close-out.
                    context.CurrentApplication.GetRecycleLibrary().RecycleObject((IGuidComm)dialog.Duplicate(dialog.Name + " Copy"), context);
                }

            }
            else
            {
                var strrdr = new Welvoro.Comm.Atoms.StringComm();
                strrdr.Name = "Dialog";
                strrdr.Value = dialog.GUID;
                rdr.Add(strrdr);

                // A non-modal dialog is activated and then refreshed and laid out again.
                dialog.Activate(context, false);
                dialog.RefreshValues(context, true);
                dialog.PerformLayout(context, true);
            }

            return rdr;
        }

        [LaunchableMethod("ApplicationViewSpec")]
        public virtual void SelectObject(string guid, ICommContext context)
        {
            doSelectObject(guid, context);
        }

        public virtual void DeselectObject(string guid, ICommContext context)
        {
            doDeselectObject(guid, context);
        }
        /// <summary>
        /// Fires a targeted RequestSelectMultipleObject event carrying the id list under
        /// "SelectedIds", built from CurrentContext; fireEvent is passed through to FireEvent.
        /// </summary>
        public virtual void SelectObjects(List<string> guids, bool fireEvent)
        {
            Dictionary<string, object> data = new Dictionary<string, object>();
            data["SelectedIds"] = guids;
            string target = buildTarget("RequestSelectMultipleObject", CurrentContext);
            CommandEventArgs args = new CommandEventArgs("RequestSelectMultipleObject", target, CurrentContext
                , data, "", CommandMode.Targeted);
            FireEvent(args, fireEvent);
        }

        /// <summary>
        /// Empty hook for subclasses; SelectObject and DeselectObject only forward here.
        /// </summary>
        protected virtual void doSelectObject(string guid, ICommContext context)
        {

        }
        protected virtual void doDeselectObject(string guid, ICommContext context)
        {

        }

        #endregion
        #region Implements IStateApplierUser
        /// <summary>
        /// Dispatches commands by name. Each branch that fully handles a command returns early;
        /// only names that match no branch reach the base handler at the end.
        /// </summary>
        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            // Acts only when the sender's GUID was registered by OpenDialog; other
            // DialogClosingResults senders are dropped by this branch.
            if (args.CommandName == "DialogClosingResults" && (m_openDialogs.Keys).Contains(((IGuidComm)sender).GUID))
            {

                var rd = m_openDialogs[((IGuidComm)sender).GUID];
                var dialog = (IStandardFormView)sender;
                if (dialog.Parent == this)
                {
                    // Modal dialogs were already closed out inside OpenDialog, so only non-modal
                    // dialogs owned directly by this spec are closed here.
                    if (!dialog.IsModal)
                    {
                        dialog.PrepareForCloseOut(args.Context);
                        dialog.CloseOut(args.Context);

                        if (args.Context.CurrentApplication.IsRunningInDebugMode(args.Context))
                        {
                            args.Context.CurrentApplication.GetRecycleLibrary().RecycleObject((IGuidComm)dialog.Duplicate(dialog.Name + " Copy")
                                , args.Context);
                        }
                        return;
                    }
                }
            }
            else if (args.CommandName == "StartLongOperation")
            {
                // Nesting example: Start, Start, End, End fires StartAllBusy and sets the wait
                // cursors only on the first Start, and fires EndAllBusy only on the last End.
                IsBusy = true;
                if (m_busyStack.Count == 0)
                {
                    // Refresh and layout run before the wait cursor is set, while the stack is
                    // still empty, so RefreshValues still updates the title.
                    RefreshValues(args.Context, true);
                    PerformLayout(args.Context, true);
                    ((IForm)ControlProxy).UseWaitCursorForAll = true;
                    ((IForm)ControlProxy).UseWaitCursorForSelf = true;

                    Dictionary<string, object> data = new Dictionary<string, object>();
                    CommandEventArgs startBusyArgs = new CommandEventArgs("StartAllBusy", buildTarget("Application.StartAllBusy", args.Context), args.Context, data
                        );
                    FireEvent(startBusyArgs, true);
                }
                m_busyStack.Push(new CBPair<ICommBase, CommandEventArgs>(sender, args));

                return;
            }
            else if (args.CommandName == "EndLongOperation")
            {
                // An End with no matching Start is ignored; in debug mode it also records a
                // warning whose text is this spec's stack trace.
                if (m_busyStack.Count == 0)
                {
                    if (args.Context.CurrentApplication.IsRunningInDebugMode(args.Context))
                    {
                        MessageLibrary messages = ((MessageLibrary)args.Context.CurrentApplication["Messages"]);
                        string title = EnvironmentUtilities.GetStackTrace(this);
                        messages.AddWarning("Busy Mismatch Warning", title, args.Context);
                    }
                    return;
                }
                else
                {
                    m_busyStack.Pop();
                    if (m_busyStack.Count == 0)
                    {
                        IsBusy = false;
                        ((IForm)ControlProxy).UseWaitCursorForAll = false;
                        ((IForm)ControlProxy).UseWaitCursorForSelf = false;


                        Dictionary<string, object> data = new Dictionary<string, object>();
                        CommandEventArgs endBusyArgs = new CommandEventArgs("EndAllBusy", buildTarget("Application.EndAllBusy", args.Context), args.Context, data
                            );
                        FireEvent(endBusyArgs, true);

                        // After the last long operation ends, Play updates the title that
                        // RefreshValues skipped while busy, and refreshes the control.
                        Play(args.Context, true);
                        PerformLayout(args.Context, true);
                    }
                    return;
                }
            }
            else if (args.CommandName == "Open" || args.CommandName == "Import")
            {
                // A view refresh follows only when the data carries a Status of OpenSuccess or
                // OpenFailed; any other status is swallowed without refreshing.
                Dictionary<string, object> data = args.Data;
                if (data != null)
                {
                    if (data.ContainsKey("Status"))
                    {
                        var status = (OpenStatus)(data["Status"]);
                        if (status == OpenStatus.OpenSuccess || status == OpenStatus.OpenFailed)
                        {
                            RefreshValues(args.Context, true);
                            PerformLayout(args.Context, true);
                        }
                    }
                }
                return;
            }
            else if (args.CommandName == "Selected")
            {
                // Selection state is copied from the event data only when the control supports
                // selection and the data holds "Selected"; "SelectedId" is optional.
                if (ControlProxy.HasSelected)
                {
                    var data = args.Data;
                    if (data != null)
                    {
                        if (data.ContainsKey("Selected"))
                        {
                            Selected = (bool)(data["Selected"]);

                            if (data.ContainsKey("SelectedId"))
                            {
                                SelectedId = (string)(data["SelectedId"]);
                            }
                            return;
                        }
                    }
                }
            }
            else if (args.CommandName == "DialogWantsTopMost")
            {
                Dictionary<string, object> data = args.Data;
                if (data == null)
                {
                    return;
                }
                // A missing data dictionary or a missing "WantsTop" key ends the handling with
                // nothing done.
                var wantsTop = data.ContainsKey("WantsTop");
                if (!wantsTop)
                {
                    return;
                }

                IControlProxy requestor = ControlProxy;

                // True makes the sending dialog's form the main form's topmost owner; this needs
                // both the main proxy and the sender's proxy to be forms.
                if ((bool)data["WantsTop"])
                {
                    if (requestor is IForm && sender is IFormViewSpec)
                    {
                        var senderForm = ((IFormViewSpec)sender).ControlProxy as IForm;
                        if (senderForm != null)
                        {
                            ((IForm)requestor).AssignTopmost(senderForm);
                            return;
                        }
                    }
                }
                else
                {
                    if (requestor is IForm)
                    {
                        // Releasing topmost is held back during a close request;
                        // ClosingRequestCancelled clears it later instead.
                        if (!m_closingRequestInitiated)
                        {
                            ((IForm)requestor).AssignTopmost(null);
                        }
                    }
                }
            }
            else if (args.CommandName == "DialogPrepareForModal")
            {
                // Lets the main form prepare itself before the sender's form is shown modally;
                // this also needs both proxies to be forms.
                IControlProxy requestor = ControlProxy;
                if (requestor is IForm && sender is IFormViewSpec)
                {
                    var senderForm = ((IFormViewSpec)sender).ControlProxy as IForm;
                    if (senderForm != null)
                    {
                        ((IForm)requestor).PrepareForModal(senderForm);
                        return;
                    }
                }
            }
            else
            {
                base.HandleCommandEvent(sender, args);
            }
        }

        public override void Reset(ICommContext context, bool recurse)
        {
            // Saved window geometry and state are loaded before the base reset, so the reset sees
            // the stored values.
            GetFromPreferences(context);
            base.Reset(context, recurse);
        }
        /// <summary>
        /// Only updates the title and refreshes the control; it does not call the base Play.
        /// </summary>
        public override void Play(ICommContext context, bool recurse)
        {
            UpdateCurrentTitle(context);
            if (ControlProxy != null)
            {
                ControlProxy.Refresh();
            }
        }
        public override void InitializeControl(ICommContext context, bool recurse)
        {
            base.InitializeControl(context, recurse);
        }
        public override void RefreshValues(ICommContext context, bool recurse)
        {
            // After initialisation the title is left alone while any long operation is pending;
            // EndLongOperation calls Play to update it once the stack empties.
            if (!IsInitialized || m_busyStack.Count == 0)
            {
                UpdateCurrentTitle(context);
            }
            base.RefreshValues(context, recurse);
        }
        
        public override void ApplyValues(ICommContext context, bool recurse)
        {
            base.ApplyValues(context, recurse);

            // Values are stored after the base applies them, so the saved preferences match the
            // applied state.
            StorePreferences(context);
        }
        public override void InitializeSpec(ICommContext context, bool recurse)
        {
            base.InitializeSpec(context, recurse);
            // Preferences are set up only after the base has initialised the spec, because
            // SetupPreferences uses Name and the StateApplier.
            SetupPreferences(context);
        }

        /// <summary>
        /// Registers data items under "App" with this spec's GUID; the registered names include the
        /// busy targets and the dialog and long-operation commands handled above.
        /// </summary>
        protected override void buildSpec(ICommContext context)
        {
            base.buildSpec(context);

            var ds = context.CurrentApplication.GetDataSystem(context);
            ds.AddDataItem("Application.StartAllBusy", "App", GUID, context);
            ds.AddDataItem("Application.EndAllBusy", "App", GUID, context);

            ds.AddDataItem("DialogWantsTopMost", "App", GUID, context);
            ds.AddDataItem("DialogPrepareForModal", "App", GUID, context);

            ds.AddDataItem("Import", "App", GUID, context);
            ds.AddDataItem("SelectionChanged", "App", GUID, context);

            ds.AddDataItem("StartLongOperation", "App", GUID, context);
            ds.AddDataItem("EndLongOperation", "App", GUID, context);

            ds.AddDataItem("DialogClosingResults", "App", GUID, context);

            ds.AddDataItem("KeyStrokeAction", "App", GUID, context);

        }

        protected override void updateSpec(ICommContext context)
        {
            base.updateSpec(context);
        }
        public virtual void PrepareForShutdown(ICommContext context)
        {
            if (ControlProxy is IForm)
            {
                ((IForm)ControlProxy).Hide();
            }
        }
        /// <summary>
        /// Registers this spec's preferences and loads its saved state-applier state. The
        /// General/Window group is added with true when running in admin or debug mode.
        /// </summary>
        public virtual void SetupPreferences(ICommContext context)
        {
            var prefs = (IPreferencesComm)context.CurrentApplication["Preferences"];

            prefs.AddPreferenceStringValue("RSF", "Queue Prefix", "rsf_normal", false, context);

            bool isAdminMode = context.CurrentApplication.IsRunningInAdminMode(context);
            isAdminMode |= context.CurrentApplication.IsRunningInDebugMode(context);
            prefs.AddGroup("General/Window", isAdminMode, context);

            initializeScreenLayoutPreferences(context);

            // On the first run no preference object named after this spec exists, so one is
            // created from the current state and becomes the stored default.
            if (!prefs.HasPreference("General", Name, context))
            {
                var sa = CreateStateApplier(context, false, true);
                sa.Name = Name;
                prefs.AddPreferenceObject("General", sa, false, context);
            }

            var stateApplier = (IStateApplierContainer)prefs.GetPreferenceObject("General", Name, context);
            // The stored applier's State is copied into this spec's own StateApplier, which is
            // then attached.
            StateApplier.State = stateApplier.State;
            StateApplierAttach(StateApplier, context);
        }
        /// <summary>
        /// Registers the per-screen window group "General/Window/&lt;id&gt;" and records &lt;id&gt;
        /// as the current Screen Setup Id. Positions and sizes default to Int32.MinValue, the
        /// margin percents default to 5 within 0 to 100, and Maximized defaults to false.
        /// </summary>
        protected virtual void initializeScreenLayoutPreferences(ICommContext context)
        {
            string id = context.CurrentApplication.Session.ScreenManager.GetGroupId(context);
            var prefs = (IPreferencesComm)context.CurrentApplication["Preferences"];
            prefs.AddPreferenceStringValue("General/Window", "Screen Setup Id", id, true, context);

            string name = "General/Window" + "/" + id;
            bool isAdminMode = context.CurrentApplication.IsRunningInAdminMode(context);
            isAdminMode |= context.CurrentApplication.IsRunningInDebugMode(context);
            prefs.AddGroup(name, isAdminMode, context);

            prefs.AddPreferenceIntegerValue(name, "Window Start X", Int32.MinValue, false, context);
            prefs.AddPreferenceIntegerValue(name, "Window Start Y", Int32.MinValue, false, context);
            prefs.AddPreferenceIntegerValue(name, "Window Start Width", Int32.MinValue, false, context);
            prefs.AddPreferenceIntegerValue(name, "Window Start Height", Int32.MinValue, false, context);

            prefs.AddPreferenceBooleanValue(name, "Window Start Maximized", false, false, context);
            prefs.AddPreferenceDoubleValue(name, "Window Start Left Percent", 5, 0.0, 100.0, false, context);
            prefs.AddPreferenceDoubleValue(name, "Window Start Top Percent", 5, 0.0, 100.0, false, context);
            prefs.AddPreferenceDoubleValue(name, "Window Start Right Percent", 5, 0.0, 100.0, false, context);
            prefs.AddPreferenceDoubleValue(name, "Window Start Bottom Percent", 5, 0.0, 100.0, false, context);
        }
        public virtual void GetFromPreferences(ICommContext context)
        {
            var prefs = (IPreferencesComm)context.CurrentApplication["Preferences"];

            string id = context.CurrentApplication.Session.ScreenManager.GetGroupId(context);
            // Check if screen setup id has been changed
            var prefId = prefs.GetPreferenceAsString("General/Window", "Screen Setup Id", context);
            // When the screen group id differs from the one stored, the group for the new id is
            // registered before its values are read, so reads below target a group that exists.
            if (id != prefId)
            {
                initializeScreenLayoutPreferences(context);
            }

            string name = "General/Window" + "/" + id;
            WindowStartX = prefs.GetPreferenceAsInt(name, "Window Start X", context);
            WindowStartY = prefs.GetPreferenceAsInt(name, "Window Start Y", context);
            WindowStartWidth = prefs.GetPreferenceAsInt(name, "Window Start Width", context);
            WindowStartHeight = prefs.GetPreferenceAsInt(name, "Window Start Height", context);

            WindowStartLeftPercent = prefs.GetPreferenceAsDouble(name, "Window Start Left Percent", context);
            WindowStartTopPercent = prefs.GetPreferenceAsDouble(name, "Window Start Top Percent", context);
            WindowStartRightPercent = prefs.GetPreferenceAsDouble(name, "Window Start Right Percent", context);
            WindowStartBottomPercent = prefs.GetPreferenceAsDouble(name, "Window Start Bottom Percent", context);

            WindowStartMaximized = prefs.GetPreferenceAsBool(name, "Window Start Maximized", context);
            // Restored windows are placed from the saved coordinates, so centring is turned off.
            WindowStartCentered = false;

            var stateApplier = (IStateApplierContainer)prefs.GetPreferenceObject("General", Name, context);

            StateApplier.State = stateApplier.State;
            StateApplierAttach(StateApplier, context);
        }
        /// <summary>
        /// Writes the current geometry under the current screen group and replaces the stored state
        /// applier with a fresh one built from the current state.
        /// </summary>
        public virtual void StorePreferences(ICommContext context)
        {
            var prefs = (IPreferencesComm)context.CurrentApplication["Preferences"];

            string id = context.CurrentApplication.Session.ScreenManager.GetGroupId(context);
            string name = "General/Window" + "/" + id;

            prefs.AddPreferenceStringValue("General/Window", "Screen Setup Id", id, true, context);
            prefs.AddPreferenceIntegerValue(name, "Window Start X", WindowStartX, true, context);
            prefs.AddPreferenceIntegerValue(name, "Window Start Y", WindowStartY, true, context);
            prefs.AddPreferenceIntegerValue(name, "Window Start Width", WindowStartWidth, true, context);
            prefs.AddPreferenceIntegerValue(name, "Window Start Height", WindowStartHeight, true, context);

            prefs.AddPreferenceDoubleValue(name, "Window Start Left Percent", WindowStartLeftPercent, 0.0, 100.0, true, context);
            prefs.AddPreferenceDoubleValue(name, "Window Start Top Percent", WindowStartTopPercent, 0.0, 100.0, true, context);
            prefs.AddPreferenceDoubleValue(name, "Window Start Right Percent", WindowStartRightPercent, 0.0, 100.0, true, context);
            prefs.AddPreferenceDoubleValue(name, "Window Start Bottom Percent", WindowStartBottomPercent, 0.0, 100.0, true, context);


            var stateApplier = CreateStateApplier(context, false, true);
            prefs.AddPreferenceObject("General", stateApplier, true, context);
        }

        protected override void closeOut(ICommContext context)
        {
            // Forces the form to close before the base close-out runs.
            if (ControlProxy is IForm)
            {
                ((IForm)ControlProxy).ForceClose();
            }

            base.closeOut(context);
        }

        protected override void initializeSpec(ICommContext context)
        {
            base.initializeSpec(context);
        }
        /// <summary>
        /// Marks the application as up: it updates the title, refreshes this spec alone, lays out
        /// recursively, and fires a title change even when the title has not changed.
        /// </summary>
        public virtual void SetAppAsUp(ICommContext context)
        {
            UpdateCurrentTitle(context);
            RefreshValues(context, false);
            PerformLayout(context, true);

            FireTitleChange(true);
        }

        /// <summary>
        /// Fires a targeted AppIsUp event with an empty data dictionary.
        /// </summary>
        public virtual void FireAppIsUp(bool fireEvent)
        {
            Dictionary<string, object> data = new Dictionary<string, object>();
            string target = buildTarget("AppIsUp", CurrentContext);
            CommandEventArgs args = new CommandEventArgs("AppIsUp", target, CurrentContext
                , data, "", CommandMode.Targeted);
            FireEvent(args, fireEvent);
        }
        /// <summary>
        /// Sends the current title to listeners under "CurrentTitle" in a targeted
        /// AppForm.TitleChange event.
        /// </summary>
        public virtual void FireTitleChange(bool fireEvent)
        {
            Dictionary<string, object> data = new Dictionary<string, object>();
            data["CurrentTitle"] = CurrentTitle;
            string target = buildTarget("AppForm.TitleChange", CurrentContext);
            CommandEventArgs args = new CommandEventArgs("AppForm.TitleChange", target, CurrentContext
                , data, "", CommandMode.Targeted);
            FireEvent(args, fireEvent);
        }

        #region Hidden Private Methods

        #endregion
        #endregion

    }

}

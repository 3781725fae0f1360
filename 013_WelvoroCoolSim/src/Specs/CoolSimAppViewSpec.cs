namespace Welvoro.CoolSim.Specs
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.IO;
    using System.Runtime.InteropServices;
    using System.Windows.Forms;
    using Welvoro.Comm;
    using Welvoro.Comm.Atoms;
    using Welvoro.Comm.AtomLists;
    using Welvoro.Comm.Base;
    using Welvoro.Comm.Commands;
    using Welvoro.Comm.Containers;
    using Welvoro.Comm.Context;
    using Welvoro.Comm.Extensions;
    using Welvoro.Comm.Graphics.Interfaces;
    using Welvoro.Comm.Gui;
    using Welvoro.Comm.Gui.Extensions;
    using Welvoro.Comm.Gui.Interfaces;
    using Welvoro.Comm.Gui.ViewSpecs;
    using Welvoro.Comm.Specs;
    using Welvoro.CoolSim;
    using Welvoro.CoolSim.Commands;
    using Welvoro.CoolSim.Extensions;
    using Welvoro.Comm.Graphics;
    using System.IO.Compression;

    /// <summary>
    /// CoolSimViewSpec is the root Gui class for the application.  It responds
    /// to the commands and activities that engulf the whole 'Form'.  This would
    /// include the main menu, the main toolbar, the main status bar, etc.
    /// </summary>
    public class CoolSimAppViewSpec : ApplicationViewSpec
    {
        #region Private Attributes
        private string m_appProduct;
        private DateTime m_timerMark;
        private SplitterViewSpec m_split1;
        private SplitterViewSpec m_split2;
        private SplitterViewSpec m_split3;

        // behavior attributes
        private bool m_isMsgVisible;
        private bool m_isTasksVisible;
        private bool m_isTreeVisible;
        private bool m_isViewerVisible = true;
        #endregion

        #region Public Attributes
        /// <summary>
        /// Generate a flag indicating that the message/log view is currently displayed.
        /// </summary>
        public virtual bool IsMsgVisible
        {
            get { return m_isMsgVisible; }
            set { m_isMsgVisible = value; }
        }

        /// <summary>
        /// Generate a flag indicating that the tasks view is currently displayed.
        /// </summary>
        public virtual bool IsTasksVisible
        {
            get { return m_isTasksVisible; }
            set { m_isTasksVisible = value; }
        }

        /// <summary>
        /// Generate a flag indicating that the tree view is currently displayed.
        /// </summary>
        public virtual bool IsTreeVisible
        {
            get { return m_isTreeVisible; }
            set { m_isTreeVisible = value; }
        }

        /// <summary>
        /// Generate a flag indicating that the viewer is currently displayed.
        /// </summary>
        public virtual bool IsViewerVisible
        {
            get { return m_isViewerVisible; }
            set { m_isViewerVisible = value; }
        }

        #endregion
        #region Construction
        /// <summary>
        /// Construct a Coolsim root view spec.  See comments for class.
        /// </summary>
        public CoolSimAppViewSpec()
        {
            m_appProduct = "CoolSim 5.4";

            this.SmallIconResource = this.TitleIconResourceId = this.ResourceId = "coolsim_logo_nowords_64.ico";
            this.PassEventsToActions = true;
            this.Visible = false;

            this.Dock = AlignmentTypes.DockFill;
            this.Width = this.Height = -1;

            m_timerMark = System.DateTime.Now;
        }
        #endregion
        #region Initialization & Building
        /// <summary>
        /// Perform any standard and common pre-initialzation for this specification instance.
        /// This method should be called BEFORE the childrens' performInitialization() method is called.
        /// </summary>
        /// <param name="context">The context to be used to allow for this.FindObject() to work.</param>
        protected override void initializeSpec(ICommContext context)
        {
            base.initializeSpec(context);

            // This replaces the product label set in the constructor with the application's
            // product name plus a build suffix; UpdateCurrentTitle uses it as the window label.
            m_appProduct = context.CurrentMainApplication.GetProductName() + " 5.4.180 preview 12";
            IDataSystem dataSystem = context.CurrentApplication.GetDataSystem(context);
            // Each registration adds this view spec's GUID under the named item in the data system
            // so the matching commands can reach it. A command that is not registered here may
            // never reach HandleCommandEvent.
            dataSystem.AddDataItem("RequestSelectObject", "App", this.GUID, context);
            dataSystem.AddDataItem("RequestAddSelectObject", "App", this.GUID, context);
            dataSystem.AddDataItem("RequestDeselectObject", "App", this.GUID, context);
            dataSystem.AddDataItem("RequestToggleSelectObject", "App", this.GUID, context);
            dataSystem.AddDataItem("NewProject", "App", this.GUID, context);
            dataSystem.AddDataItem("ObjectRemoved", "App", this.GUID, context);
            dataSystem.AddDataItem("SaveFile", "App", this.GUID, context);
            dataSystem.AddDataItem("Open", "App", this.GUID, context);
            dataSystem.AddDataItem("ImportFile", "App", this.GUID, context);
            dataSystem.AddDataItem("Graphics.ObjectRecentlyAdded", "App", this.GUID, context);
            dataSystem.AddDataItem("Editor.SelectDocument", "App", this.GUID, context);
            dataSystem.AddDataItem("Application.TimerNotification", "App", this.GUID, context);

            // status strip
            dataSystem.AddDataItem("StatusStrip.ToggleMessageView", "App", this.GUID, context);
            dataSystem.AddDataItem("StatusStrip.ToggleTasksView", "App", this.GUID, context);
            dataSystem.AddDataItem("StatusStrip.ToggleTreeView", "App", this.GUID, context);
            dataSystem.AddDataItem("EditorExport", "App", this.GUID, context);
            dataSystem.AddDataItem("AddToLibrary", "App", this.GUID, context);


            //New Added functions
            dataSystem.AddDataItem("AttachDetachSensors", "App", this.GUID, context);
            dataSystem.AddDataItem("EditGroup", "App", this.GUID, context);
        }


        /// <summary>
        /// Update the window's title according to the current state of the application & package.
        /// This method is called whenever the context's name is set or cleared
        /// and whenever the context's package name is changed.
        /// It may also be useful to call this whenever the current package or its
        /// contents have changed regarding dirty/saved state as well.
        /// </summary>
        /// <param name="context">Context from which to derive the state of the world</param>
        public override void UpdateCurrentTitle(ICommContext context)
        {
            if (context.CurrentPackage != null)
            {


                bool isModified = context.CurrentPackage.IsModified || context.CurrentPackage.IsPostModified;
                // A modified package puts "* " before the second placeholder of the title format;
                // the base class fills in the placeholders.
                this.Title = isModified ? "{0} - * {1}" : "{0} - {1}";
                base.Label = m_appProduct;
            }
            base.UpdateCurrentTitle(context);
        }

        /// <summary>
        /// Close all open editor dialogs and direct edit dialogs.
        /// </summary>
        /// <param name="context">The Context in which command resolution took place</param>
        public void CloseAllEditors(ICommContext context)
        {
            IGuiSpecSystem dialogs = (IGuiSpecSystem)((IContainerComm)context.CurrentApplication)["Dialogs"];
            // Editors docked in a DockableEditorViewSpec are closed through their container so the
            // dock is prepared before it closes. Other editors are force-cancelled, which drops
            // their pending edits.
            foreach (IEditorViewSpec child in ((IViewSpec)((IContainerComm)((IViewSpec)((IContainerComm)dialogs)[0]))["EditorDialogs"]).GetCommChildren<IEditorViewSpec>(true))
            {
                if (child.Parent is DockableEditorViewSpec)
                {
                    DockableEditorViewSpec parent = (DockableEditorViewSpec)child.Parent;
                    parent.PrepareForCloseOut(context);
                    parent.CloseOut(context);
                }
                else
                {
                    child.ForceCancel(context);
                }
            }

            // Direct edit dialogs are closed after the editor dialogs.
            foreach (CommBase child in ((IViewSpec)((IContainerComm)((IViewSpec)((IContainerComm)dialogs)[0]))["DirectEditDialogs"]).GetCommChildren<CommBase>(true))
            {
                child.CloseOut(context);
            }
        }


        /// <summary>
        /// Construct the data portion of the current Gui Specification.
        /// </summary>
        /// <param name="context">Context in which the resolution took place.</param>
        protected override void buildSpec(ICommContext context)
        {
            //////////////////
            // main dialog
            DockableContainerViewSpec root = new DockableContainerViewSpec();
            root.Name = "Dockable";
            root.IsTopLevelDock = true;
            root.Dock = AlignmentTypes.DockFill;
            this.Add(root);

            //////////////////
            // configure the status bar

            CoolSimStatusStripViewSpec statusStrip = new CoolSimStatusStripViewSpec();
            statusStrip.Name = "Status Strip";
            statusStrip.BuddyId = this.GUID;
            this.Add(statusStrip);

            ////////////////
            // configure the menu strip
            CoolSimMenuStripViewSpec menu = new CoolSimMenuStripViewSpec();
            menu.Dock = AlignmentTypes.DockTop;
            menu.Name = "MainMenu";
            this.Add(menu);

            SplitterViewSpec spec = new SplitterViewSpec();
            spec.Name = "Split1";
            // Split1's distance is absolute pixels (300), while Split2 and Split3 split at half
            // their size.
            spec.Distance = 300;
            spec.IsDistancePercent = false;
            spec.Dock = AlignmentTypes.DockFill;
            spec.IsHorizontal = false;
            // Collapsed states start from the visibility flags. Only the viewer flag starts true,
            // so the tree, tasks and message panels begin collapsed.
            spec.Panel2Collapsed = ! this.IsViewerVisible;
            spec.Panel1Collapsed = ! this.IsTreeVisible;
            root.Add(spec);

            SplitterViewSpec rightSplit = new SplitterViewSpec();
            rightSplit.Name = "Split2";
            rightSplit.Distance = 0.5f;
            rightSplit.IsDistancePercent = true;
            rightSplit.IsHorizontal = true;
            rightSplit.Dock = AlignmentTypes.DockFill;
            rightSplit.LeftPadding = 2;
            rightSplit.RightPadding = 2;
            rightSplit.TopPadding = 2;
            rightSplit.BottomPadding = 2;
            rightSplit.Panel2Collapsed = ! this.IsTasksVisible;
            rightSplit.Panel1Collapsed = ! this.IsTreeVisible;
            spec.Add(rightSplit);

            TabsViewSpec tabsRightUpper = new TabsViewSpec();
            tabsRightUpper.Name = "RightTabs";
            tabsRightUpper.ShowTabsAtBottom = true;
            tabsRightUpper.Dock = AlignmentTypes.DockFill;
            spec.Add(tabsRightUpper);

            LinkerViewSpec designLinker = new LinkerViewSpec();
            designLinker.Name = "DesignLink";
            designLinker.LinkPath = "$(CurrentApplication)/Graphics/[0]/MainGraphicsLink";
            tabsRightUpper.Add(designLinker);

            LinkerViewSpec reportLinker = new LinkerViewSpec();
            reportLinker.Name = "ReportLink";
            reportLinker.LinkPath = "$(CurrentApplication)/Reports/[0]/ReportsLink";
            tabsRightUpper.Add(reportLinker);

            if (context.CurrentApplication.IsRunningInBetaMode(context))
            {
                LinkerViewSpec canvasLinker = new LinkerViewSpec();
                {
                    canvasLinker.Name = "CanvasLink";
                    canvasLinker.LinkPath = "$(CurrentApplication)/Canvas/[0]/CanvasLink";
                };
                tabsRightUpper.Add(canvasLinker);
            }

            LinkerViewSpec browserLinker = new LinkerViewSpec();
            browserLinker.Name = "BrowserLinker";
            browserLinker.LinkPath = "$(CurrentApplication)/Browser/[0]/BrowserLink";
            rightSplit.Add(browserLinker);

            SplitterViewSpec innerSpec = new SplitterViewSpec();
            innerSpec.Name = "Split3";
            innerSpec.Distance = 0.5f;
            innerSpec.IsDistancePercent = true;
            innerSpec.IsHorizontal = true;
            innerSpec.Dock = AlignmentTypes.DockFill;
            innerSpec.ScrollType = ScrollTypes.None;
            innerSpec.ScrollTypePanel1 = ScrollTypes.Vertical;
            innerSpec.ScrollTypePanel2 = ScrollTypes.Vertical;
            innerSpec.Panel2Collapsed = ! this.IsMsgVisible;
            innerSpec.Panel1Collapsed = ! this.IsTasksVisible;
            rightSplit.Add(innerSpec);

            // The splitters are kept so the toggle handlers can collapse and reset them later; the
            // panel-visibility methods assume buildSpec has run.
            m_split1 = spec;
            m_split2 = rightSplit;
            m_split3 = innerSpec;

            LinkerViewSpec tasksLinker = new LinkerViewSpec();
            tasksLinker.Name = "TasksLinker";
            tasksLinker.LinkPath = "$(CurrentApplication)/Tasks/[0]/TasksLink";
            innerSpec.Add(tasksLinker);

            LinkerViewSpec messagesLinker = new LinkerViewSpec();
            messagesLinker.Name = "MessagesTableLinker";
            messagesLinker.LinkPath = "$(CurrentApplication)/MessageView/[0]/MessagesLink";
            innerSpec.Add(messagesLinker);

            base.buildSpec(context);
        }
        #endregion
        #region Event Handling
        /// <summary>
        /// Handle the occurence 'command' for the given application.  Each screen/panel/view spec
        /// is given the first shot at the occurence, irrespective of its presence within the
        /// current highwater mark.  Take appropriate action now, and be sure to call the
        /// specHandleCommand() method to allow the method to be acted on in accordance to the rule.
        /// </summary>
        /// <param name="sender">The ICommBase that generate the command event</param>
        /// <param name="args">Command event argument, usually named 'e' after .NET convention.</param>
        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            ICommBase canvasSystem = args.Context.CurrentApplication.GetChildByName("Canvas");
            if (canvasSystem is IGuiSpecSystem)
            {
                ICommBase commCanvas = ((IGuiSpecSystem)canvasSystem).GetChildByName("RootSpec");


                ///////////////////////////////////////////////////////////////////
                // TimerNotification : Collect the incoming events to see if there
                //                     is a need to do periodic events like backups.
                if (args.CommandName == "TimerNotification")
                {
                    IPreferencesComm preferenceSystem = (IPreferencesComm)((IContainerComm)args.Context.CurrentApplication)["Preferences"];
                    preferenceSystem.GetPreferenceAsInt("Advanced/Session", "Minutes To Backup Project", args.Context);
                    // Backups run at most once per 10 minutes, counted from construction or the
                    // last backup. The preference value read above is discarded, so the 10-minute
                    // span is fixed.
                    if (m_timerMark < System.DateTime.Now.Subtract(new TimeSpan(0, 0, 10, 0)))       // 10 min
                    {
                        IContainerComm packages = args.Context.CurrentApplication;
                        // Only direct package children of the application are backed up; false
                        // limits the search to that single level.
                        List<IPackageComm> packageList = packages.GetCommChildren<IPackageComm>(false);
                        foreach (IPackageComm package in packageList)
                        {
                            package.PerformBackup(args.Context);
                        }
                        // The mark is reset after every package is backed up, so the next interval
                        // starts when this pass ends and not when it began.
                        m_timerMark = System.DateTime.Now;
                    }
                }


                //////////////////////////////////////////////////////////////////
                // Selection Request : A view/control has requested object selection.
                else if (args.CommandName == "RequestSelectObject" ||
                    args.CommandName == "RequestAddSelectObject" ||
                    args.CommandName == "RequestDeselectObject" ||
                    args.CommandName == "RequestToggleSelectObject")
                {

                    // A request without SelectedId, or with an empty one, is dropped before any lookup.
                    CoolSimDoc rootDoc = (CoolSimDoc)args.Context.CurrentApplication.Session.CurrentContext.CurrentRootDocument;
                    if (!args.Data.ContainsKey("SelectedId")) return;
                    string selectedId = (string)args.Data["SelectedId"];

                    if (string.IsNullOrEmpty(selectedId)) return;

                    IGeometryComm selObj = args.Context.CurrentApplication.FindObject<IGeometryComm>(selectedId, args.Context);
                    // Objects that can be selected on their own are left to the normal selection
                    // path. Only objects that cannot be selected individually are redirected to a
                    // parent below.
                    if (selObj == null || selObj.CanBeSelectedIndividually) return;


                    //////////////////////////////////////////////////////
                    // Check improper requests.
                    if (selObj is Welvoro.CoolSim.Comms.Rack)
                    {
                        args.Data["SelectedId"] = selObj.GeometryParent;
                        args.Data["OriginalSelectedId"] = selectedId;

                        FireEvent(args, true);
                    }
                    else if (selObj is Welvoro.CoolSim.Comms.Tile)
                    {
                        args.Data["SelectedId"] = selObj.GeometryParent;
                        args.Data["OriginalSelectedId"] = selectedId;

                        FireEvent(args, true);
                    }
                    else if (selObj is Welvoro.CoolSim.Comms.NewDuct || selObj is Welvoro.CoolSim.Comms.Diffuser)
                    {
                        // A duct selects the root of its duct chain, not its immediate parent, so
                        // the whole run becomes the selection; a diffuser uses its geometry
                        // parent.
                        if (selObj is Welvoro.CoolSim.Comms.NewDuct)
                            args.Data["SelectedId"] = ((Welvoro.CoolSim.Comms.NewDuct)selObj).GetRootDuct((Welvoro.CoolSim.Comms.NewDuct)selObj, args.Context).GUID;
                        else
                            args.Data["SelectedId"] = selObj.GeometryParent;
                        args.Data["OriginalSelectedId"] = selectedId;
                        FireEvent(args, true);
                    }
                    // Every selection request returns here, including redirected ones, so the base
                    // handler never processes the original unredirected request.
                    return;
                }


                //////////////////////////////////////////////////////////////////
                // NewProject commad : the selector has responded to a NewProject command.
                else if (args.CommandName == "NewProject")
                {
                    // 1. close any open editors
                    CloseAllEditors(args.Context);
                    // 2. apply default state and menu spec changes
                    this.RefreshValues(args.Context, false);
                    // apply animator listed item
                    this.Play(args.Context, true);

                    if (args.Context.CurrentApplication.Contains("Graphics"))
                    {
                        IGuiSpecSystem graphicsSpec = (IGuiSpecSystem)((IContainerComm)args.Context.CurrentApplication)["Graphics"];
                        graphicsSpec.ApplyDefaults(args.Context);
                        graphicsSpec.Refresh(args.Context);
                        graphicsSpec.ApplyState(args.Context);
                    }

                }



                ///////////////////////////////////////////////////////////////////
                // SaveFile responses 
                else if (args.CommandName == "SaveFile")
                {
                    //1. check for open database:
                    if (args.Data.ContainsKey("Status") && (SaveStatus)args.Data["Status"] == SaveStatus.SaveFailed &&
                        args.Context.CurrentPackage is CoolSimPackage)
                    {
                        CoolSimPackage thePackage = (CoolSimPackage)args.Context.CurrentPackage;
                        FireClearReportData(thePackage.GUID, true);
                    }


                    // check if new packge or doesn't have a file path, then do a save as
                    if (args.Data.ContainsKey("Status") && (SaveStatus)args.Data["Status"] == SaveStatus.PromptForFilename)
                    {
                        IPackageComm pkg = args.Context.CurrentPackage;
                        if (pkg is CoolSimPackage)
                        {
                            CoolSimPackage thePackage = (CoolSimPackage)pkg;
                            // A first save, or a package with no user-chosen location, opens the
                            // Save dialog. SaveNew is cleared first so later saves of this package
                            // skip the dialog.
                            if (thePackage.SaveNew || String.IsNullOrEmpty(thePackage.LastKnownUserSetFileLocation))
                            {
                                thePackage.SaveNew = false;
                                FileDialogViewSpec dialog = (FileDialogViewSpec)((IContainerComm)((IGuiSpecSystem)((IContainerComm)args.Context.CurrentMainApplication)["Dialogs"]).Root)["CommonDialogs.SaveDialog"];
                                dialog.FileName = thePackage.Name;
                                dialog.Activate(args.Context, false);
                                // A cancelled dialog is taken to leave FileName empty; the stored
                                // location is then left unchanged.
                                if (!String.IsNullOrEmpty(dialog.FileName))
                                {
                                    thePackage.LastKnownUserSetFileLocation = dialog.FileName;
                                }
                            }
                        }
                    }

                    else if (args.Data.ContainsKey("Status") && (SaveStatus)args.Data["Status"] == SaveStatus.SaveEnd)
                    {


                        // The title is refreshed after saving so the modified marker, "* " in the
                        // format string, disappears once the package is clean.
                        this.UpdateCurrentTitle(args.Context);


                        // update recent list
                        if (args.Context.CurrentApplication is CoolSimApplication && args.Data.ContainsKey("FileName") && args.Data["FileName"] != null && (!String.IsNullOrEmpty((string)args.Data["FileName"])))
                            ((CoolSimApplication)args.Context.CurrentApplication).AddToRecentList(@"File/Recent List", (string)args.Data["FileName"], args.Context);


                        // refresh is needed to change name in the menu item
                        this.RefreshValues(args.Context, false);
                        this.PerformLayout(args.Context, true);
                    }
                }


                ///////////////////////////////////////////////////////////////////
                // ObjectRecentlyAdded responses
                else if (args.CommandName == "ObjectRecentlyAdded")
                {
                    if (args.Data.ContainsKey("Id"))
                    {
                        string recentId = (string)args.Data["Id"];
                    }
                }

                else if (args.CommandName == "SelectDocument")
                {
                    if (args.Data.ContainsKey("SelectedDocument"))
                    {
                        string guid = (string)args.Data["SelectedDocument"];
                        FireSelectGraphicsObject(guid, true);
                    }
                }


                /////////////////////////////////////////////////////////////////
                // ClearReportData
                else if (args.CommandName == "ClearReportData")
                {
                    ICommBase command = PathComm.FindObject("$(CurrentApplication)/Commands/[0]/CommonCommands/ClearReportData", args.Context);
                    if (command is Welvoro.CoolSim.Commands.ClearReportCommand)
                    {
                        ((Welvoro.Comm.Commands.CommandBase)(Welvoro.CoolSim.Commands.ClearReportCommand)command).Run(this, args);
                    }
                }


                /////////////////////////////////////////////////////////////////
                // ImportFile
                else if (args.CommandName == "ImportFile")
                {
                    // Import data must carry Status; unlike Open, there is no ContainsKey guard,
                    // so a missing key throws.
                    OpenStatus openStatus = (OpenStatus)args.Data["Status"];
                    if (openStatus == OpenStatus.OpenStart)
                    {
                        // Editors are closed before the import starts, so no open dialog keeps
                        // editing objects the import may replace.
                        this.CloseAllEditors(args.Context);
                    }
                    else if (openStatus == OpenStatus.OpenEnd)
                    {
                        if (args.Context.CurrentApplication is CoolSimApplication)
                            ((CoolSimApplication)args.Context.CurrentApplication).AddToRecentList(@"File/Recent Import List", (string)args.Data["FileName"], args.Context);
                    }
                    else if (openStatus == OpenStatus.OpenSuccess)
                    {
                        this.RefreshValues(args.Context, true);
                        this.UpdateCurrentTitle(args.Context);
                        this.PerformLayout(args.Context, true);
                        this.Play(args.Context, false);
                    }
                }


                /////////////////////////////////////////////////////////////////
                // OpenFile
                else if (args.CommandName == "Open")
                {
                    if (args.Data.ContainsKey("Status"))
                    {
                        OpenStatus openStatus = (OpenStatus)args.Data["Status"];
                        if (openStatus == OpenStatus.OpenStart)
                        {
                            this.CloseAllEditors(args.Context);
                        }
                        else if (openStatus == OpenStatus.OpenEnd)
                        {
                            if (args.Context.CurrentApplication is CoolSimApplication)
                                ((CoolSimApplication)args.Context.CurrentApplication).AddToRecentList(@"File/Recent List", (string)args.Data["FileName"], args.Context);
                            // switch to the report browser and load the new dynamic report if needed

                            TabViewSpec reportsPanel = (TabViewSpec)((Welvoro.Comm.Gui.ViewSpecs.LinkRootViewSpec)((ContainerComm)((IGuiSpecSystem)((IContainerComm)args.Context.CurrentApplication)["Reports"]).Root)["ReportsLink"])["Reports Panel"];
                            WebBrowserViewSpec reportsBrowser = (WebBrowserViewSpec)reportsPanel["Reports Browser"];

                            string address = "about:blank";

                            // get avz server info from package (but just current one)
                            List<IPackageComm> packages = args.Context.CurrentMainApplication.GetCommChildren<IPackageComm>(false);
                            // The last package child is taken as the one just opened, and it
                            // becomes the current package before its report state is read.
                            IPackageComm packageObj = packages[packages.Count - 1];
                            args.Context.CurrentPackage = packageObj;
                            if (packageObj is CoolSimPackage)
                            {
                                CoolSimPackage package = (CoolSimPackage)packageObj;
                                RemoteContainer remote = (RemoteContainer)package.GetChildByName("Remote");
                                string htmlReportsFolder = String.Empty;
                                if (remote != null)
                                {
                                    // Reports are loaded at open only for packages marked as
                                    // downloaded from RSF that hold a Report file group.
                                    BoolComm value = (BoolComm)remote.GetChildByName("Downloaded From RSF");
                                    if (value != null && value.Value)
                                    {
                                        FileGroupingComm group = (FileGroupingComm)package.GetChildByName("Report");
                                        if (group != null)
                                        {
                                            package.ReportOnLoad = true;
                                            FileComm file = null;
                                            // The report file is looked up under its stored name,
                                            // then with dots replaced by underscores as a
                                            // fallback.
                                            if (group.Contains(((StringComm)remote["Report File Name"]).Value)) file = (FileComm)group[((StringComm)remote["Report File Name"]).Value];
                                            else if (group.Contains(((StringComm)remote["Report File Name"]).Value.Replace('.', '_'))) file = (FileComm)group[((StringComm)remote["Report File Name"]).Value.Replace('.', '_')];

                                            string fullPath = file != null ? file.FullPath : String.Empty;
                                            int pos = fullPath.IndexOf("AVZServer");
                                            int serverPort = 8122;
                                            string pathModifier = "";
                                            if (pos != -1)
                                            {
                                                pos += "AVZServer".Length + 1;
                                                pathModifier = fullPath.Substring(pos);
                                            }

                                            // The address is built only when a report file was
                                            // found; otherwise it stays about:blank.
                                            if (file != null)
                                                address = "http://localhost:" + serverPort + "/" + pathModifier;
                                        }
                                    }
                                }
                            }


                            reportsBrowser.Address = address;
                            // A real report address makes the reports panel visible and rebuilds
                            // it so the browser loads the address.
                            if (reportsBrowser.Address != "about:blank")
                            {
                                reportsPanel.Visible = true;
                                reportsPanel.Reset(args.Context, true);
                                reportsPanel.RefreshValues(args.Context, true);
                                reportsPanel.PerformLayout(args.Context, true);
                                reportsPanel.Activate(args.Context, true);
                                reportsPanel.RebuildControls(args.Context, true);
                                reportsPanel.Activate(args.Context, true);
                            }
                            else
                            {
                                // With no report, the old browser is closed and a new blank one is
                                // added, so a previous project's report does not stay on screen.
                                reportsBrowser.CloseOut(args.Context);
                                WebBrowserViewSpec browser = CoolSimApplication.NewReportsBrowser();
                                reportsPanel.Add(browser);
                                browser.RedoAll(args.Context, true);
                                reportsPanel.RebuildControls(args.Context, false);
                            }

                            ((IGuiSpecSystem)((IContainerComm)args.Context.CurrentApplication)["Graphics"]).ApplyState(args.Context);
                        }
                        else if (openStatus == OpenStatus.OpenSuccess)
                        {
                            TabViewSpec gui = (TabViewSpec)((Welvoro.Comm.Gui.ViewSpecs.LinkRootViewSpec)((ContainerComm)((IGuiSpecSystem)((IContainerComm)args.Context.CurrentApplication)["Reports"]).Root)["ReportsLink"])["Reports Panel"];
                            this.RefreshValues(args.Context, true);
                            this.PerformLayout(args.Context, true);
                            this.Play(args.Context, false);
                        }
                    }
                }

                else if (args.CommandName == "ToggleMessageView" || args.CommandName == "ToggleTasksView" || args.CommandName == "ToggleTreeView")
                {
                    // Toggle data must carry a bool under Checked, or the cast throws.
                    bool pushed = (bool)args.Data["Checked"];
                    setPanelCollapsedBasedOnToggles(args.CommandName, pushed, args.Context);
                }

                else if (args.CommandName == "EditorExport")
                {
                    // The object to export is stored in the context under CurrentExportObject
                    // before the dialog opens, so the export dialog can find it. The default file
                    // name is the object's name with a .cso extension.
                    IGuidComm guidComm = GuidComm.GetComm((string)args.Data["DataCopy"], args.Context);
                    args.Context.AddObjectItem("CurrentExportObject", guidComm);
                    FileDialogViewSpec dialog = this.FindObject<FileDialogViewSpec>("$(CurrentApplication)/Dialogs/[0]/CommonDialogs/ExportDialog", args.Context);
                    dialog.FileName = guidComm.Name + ".cso";
                    dialog.Activate(args.Context, true);
                }
            }
            else
            {
                // Without a Canvas GUI system no command is handled, and the base handler is not
                // called either.
                return;
            }

            // Commands not handled above, and every handled one except selection requests, go on
            // to the base handler.
            base.HandleCommandEvent(sender, args);
        }

        #endregion
        #region Public Methods
        /// <summary>
        /// Determine whether the message panel is currently shown.
        /// </summary>
        /// <param name="context">Application context</param>
        public virtual bool IsMessagePanelVisible(ICommContext context)
        {
            // The message panel shows only when all three levels are open: its own bottom half of
            // Split3, the right half of Split2, and the left panel of Split1.
            return !m_split3.Panel2Collapsed && !m_split1.Panel1Collapsed && !m_split2.Panel2Collapsed;
        }


        /// <summary>
        /// Determine whether the tasks panel is currently shown.
        /// </summary>
        /// <param name="context">Application context</param>
        public virtual bool IsTasksPanelVisible(ICommContext context)
        {
            // Tasks are reported visible only in alpha mode, so outside alpha mode a tasks toggle
            // always sees a change and a hide never counts tasks as showing.
            return !m_split3.Panel1Collapsed && !m_split1.Panel1Collapsed && !m_split2.Panel2Collapsed && context.CurrentApplication.IsRunningInAlphaMode(context);
        }

        /// <summary>
        /// Determine whether the overview (tree) panel is currently shown.
        /// </summary>
        /// <param name="context">Application context</param>
        public virtual bool IsOverviewPanelVisible(ICommContext context)
        {
            // The tree is reported visible only in alpha mode, which the message and tasks toggles
            // rely on when deciding whether Split1's left panel may collapse.
            return !m_split1.Panel1Collapsed && !m_split2.Panel1Collapsed && context.CurrentApplication.IsRunningInAlphaMode(context);
        }
        #endregion
        #region Utility Methods
        /// <summary>
        /// Utility method to set up the collapsed state based on the push/pull status of the 
        /// toggles.
        /// </summary>
        /// <param name="toggleName">Which toggle is being affected?</param>
        /// <param name="pushed">Is the toggle being pushed (true) or up (false)?</param>
        /// <param name="context">Application context</param>
        protected void setPanelCollapsedBasedOnToggles(string toggleName, bool pushed, ICommContext context)
        {
            // Visibility is read before any splitter is changed, so each branch below decides from
            // the layout as it was when the toggle arrived.
            bool showingMessages = this.IsMessagePanelVisible(context);
            bool showingTasks = this.IsTasksPanelVisible(context);
            bool showingTree = this.IsOverviewPanelVisible(context);
            bool quit = false;
            bool resetSplit3 = false;
            bool resetSplit2 = false;
            bool resetSplit1 = false;
            switch (toggleName)
            {
                case "ToggleMessageView":

                    // A toggle that matches what is already shown changes no splitter, but the
                    // stored flag below is still set to the pushed state.
                    if (pushed != showingMessages) // we are actually changing something
                    {
                        if (pushed)   // we are turning view back on, so no more adding or subtracting
                        {
                            // Showing a panel opens every level on its path at once, since any one
                            // of them being collapsed would keep it hidden.
                            m_split1.Panel1Collapsed = m_split2.Panel2Collapsed = m_split3.Panel2Collapsed = false;
                            resetSplit3 = resetSplit2 = resetSplit1 = true;
                        }
                        else
                        {
                            m_split3.Panel2Collapsed = true;
                            // Hiding messages collapses the parent levels only when nothing else
                            // still lives in them: Split2's right panel only if tasks are hidden,
                            // and Split1's left panel only if the tree is hidden too.
                            if (!showingTasks)
                            {
                                m_split2.Panel2Collapsed = true;
                                resetSplit2 = true;
                                if (!showingTree)
                                {
                                    resetSplit1 = true;
                                    m_split1.Panel1Collapsed = true;
                                }
                            }
                            resetSplit3 = true;   // since we changed something there
                        }
                    }
                    IsMsgVisible = pushed;
                    break;
                case "ToggleTasksView":
                    // This mirrors the message branch with the two halves of Split3 swapped: tasks
                    // use Panel1 and messages use Panel2.
                    if (pushed != showingTasks) // we are actually changing something
                    {
                        if (pushed)   // we are turning view back on, so no more adding or subtracting
                        {
                            m_split1.Panel1Collapsed = m_split2.Panel2Collapsed = m_split3.Panel1Collapsed = false;
                            resetSplit3 = resetSplit2 = resetSplit1 = true;
                        }
                        else
                        {
                            m_split3.Panel1Collapsed = true;
                            if (!showingMessages)
                            {
                                m_split2.Panel2Collapsed = true;
                                resetSplit2 = true;
                                if (!showingTree)
                                {
                                    resetSplit1 = true;
                                    m_split1.Panel1Collapsed = true;
                                }
                            }
                            resetSplit3 = true;   // since we changed something there
                        }
                    }
                    IsTasksVisible = pushed;
                    break;
                case "ToggleTreeView":
                    // The tree sits in Split2's left panel, so Split3 is never touched here and
                    // only Split1 and Split2 are reset.
                    if (pushed != showingTree) // we are actually changing something
                    {
                        if (pushed)   // we are turning view back on, so no more adding or subtracting
                        {
                            m_split1.Panel1Collapsed = m_split2.Panel1Collapsed = false;
                            resetSplit1 = resetSplit2 = true;
                        }
                        else
                        {
                            m_split2.Panel1Collapsed = true;
                            resetSplit2 = true;
                            // Split1's left panel holds both the tree and the message/task stack,
                            // so it collapses only when neither messages nor tasks are showing.
                            if (!showingMessages && !showingTasks)
                            {
                                m_split1.Panel1Collapsed = true;
                                resetSplit1 = true;
                            }
                        }
                    }
                    IsTreeVisible = pushed;
                    break;
                // Unknown toggle names change nothing and set no refresh flag, so nothing below
                // runs; quit is not read afterwards.
                default:
                    quit = true;
                    break;
            }

            // Only the outermost changed splitter is reset, on the assumption that resetting a
            // splitter also rebuilds the splitters nested inside it, so one reset covers every
            // change made above.
            if (resetSplit1)
            {
                m_split1.Reset(context, true);
                m_split1.RefreshValues(context, true);
            }
            else if (resetSplit2)
            {
                m_split2.Reset(context, true);
                m_split2.RefreshValues(context, true);
            }
            else if (resetSplit3)
            {
                m_split3.Reset(context, true);
                m_split3.RefreshValues(context, true);
            }
        }
        #endregion
        #region Synchronization with WM
        /// <summary>
        /// Force the object corresponding to the 'guid' to be solely selected.  Note that
        /// 'guid' contains the Guid of the graphical shape, not the doc.
        /// </summary>
        /// <param name="guid">The Selection Id item</param>
        /// <param name="context">Context for error reporting if needed.</param>
        protected override void doSelectObject(string guid, ICommContext context)
        {
            this.FireSelectGraphicsObject(guid, true);
        }

        /// <summary>
        /// Force the object corresponding to the 'guid' to be deselected.  Note that
        /// 'guid' contains the Guid of the graphical shape, not the doc.
        /// </summary>
        /// <param name="guid">The Selection Id item</param>
        /// <param name="context">Context for error reporting if needed.</param>
        protected override void doDeselectObject(string guid, ICommContext context)
        {
            this.FireRemoveSelectionOfGraphicsObject(guid, true);
        }
        #endregion
        #region Fire Events
        /// <summary>
        /// Create and fire an event to remove the graphical object from selection.
        /// </summary>
        /// <param name="guid">The GeometryId to be deselected, and NOT the related doc</param>
        /// <param name="fireEvent">True if event is intended to be sent now</param>
        public virtual void FireRemoveSelectionOfGraphicsObject(string guid, bool fireEvent)
        {
            Dictionary<string, object> dataItems = new Dictionary<string, object>();
            dataItems["SelectedId"] = guid;
            // Deselection fires a request to clear all selection, so every selected object is
            // cleared, not only the one given.
            string target = this.buildTarget("RequestClearAllSelection", this.CurrentContext);
            CommandEventArgs args = new CommandEventArgs("RequestClearAllSelection", target, this.CurrentContext, dataItems,
                string.Empty, CommandMode.Targeted);
            this.FireEvent(args, fireEvent);
        }

        /// <summary>
        /// Create and fire an event to select this graphical object.
        /// </summary>
        /// <param name="guid">The GeometryId of the object to be selected</param>
        /// <param name="fireEvent">True if the event is to be processed and forwarded now.</param>
        public virtual void FireSelectGraphicsObject(string guid, bool fireEvent)
        {
            Dictionary<string, object> dataItems = new Dictionary<string, object>();
            dataItems["SelectedId"] = guid;
            string target = this.buildTarget("RequestSelectObject", this.CurrentContext);
            CommandEventArgs args = new CommandEventArgs("RequestSelectObject", target, this.CurrentContext, dataItems,
                string.Empty, CommandMode.Targeted);
            this.FireEvent(args, fireEvent);
        }

        /// <summary>
        /// Create and fire an event to clear the report data of a package.
        /// </summary>
        /// <param name="guid">The Guid of the package whose report data is cleared</param>
        /// <param name="fireEvent">True if the event is to be processed and forwarded now.</param>
        public virtual void FireClearReportData(string guid, bool fireEvent)
        {
            Dictionary<string, object> dataItems = new Dictionary<string, object>();
            dataItems["PackageId"] = guid;
            string target = this.buildTarget("Package.ClearReportData", this.CurrentContext);
            CommandEventArgs args = new CommandEventArgs("ClearReportData", target, this.CurrentContext, dataItems,
                string.Empty, CommandMode.Targeted);
            this.FireEvent(args, fireEvent);
        }
        #endregion
    }
}

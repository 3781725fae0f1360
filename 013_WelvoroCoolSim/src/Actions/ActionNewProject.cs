/*
 * Replaces the current project with a new empty CoolSim package under the "NewProject" command.
 * doAction starts a long operation, clears the SurfacePlot instance, and returns early if a
 * modified open package may not be removed. Otherwise it closes editor and direct-edit dialogs,
 * clears file names on save-package commands, and swaps in a new reports browser. In debug mode it
 * recycles a duplicate of the old package, then closes it. Finally it builds and wires a new
 * package and document the same way as the LoadCanvas action, and ends the long operation.
 */
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Singletons;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Actions;
using Welvoro.CoolSim.Comms;


namespace Welvoro.CoolSim.Actions
{
    public class ActionNewProject : ActionGuiCommand
    {
        #region Constructors
        public ActionNewProject()
            : base()
        {
            m_commandKey = "NewProject";
        }
        #endregion

        #region Public Methods

        public override bool IsMatch(CommandEventArgs args)
        {
            if (args.CommandName == "NewProject")
            {
                return true;
            }
            return false;
        }

        protected override void run(ICommBase caller, CommandEventArgs args)
        {
            doAction(string.Empty, string.Empty, caller, args);
        }

        protected override void doAction(string objectId, string viewSpecId, ICommBase caller, CommandEventArgs args)
        {
                // Started first so that both exit paths, the early return and the normal end,
                // close it.
                this.fireStartLongOperationEvent(args.Context);
                
                // Stays null when the main application is not a CoolSimApplication; the ?. call
                // below then skips hiding the power view.
                CoolSimApplication coolsimApp = null;
                if (args.Context.CurrentMainApplication is CoolSimApplication)
                {
                    coolsimApp = (CoolSimApplication)args.Context.CurrentMainApplication;
                }

                // Clears the static SurfacePlot instance left from the previous project.
                if (SurfacePlot.getInstance != null)
                {
                    SurfacePlot.getInstance = null;
                }

                if (args.Context.CurrentPackage != null)
                {
                    // Replacement is refused only when the package has unsaved model or
                    // post-processing changes and IsOkToRemove(true, …) returns false; the long
                    // operation is then ended and the old package stays.
                    if ((args.Context.CurrentPackage.IsModified || args.Context.CurrentPackage.IsPostModified) && !args.Context.CurrentPackage.IsOkToRemove(true, args.Context))
			        {	
				        this.fireEndLongOperationEvent(args.Context);
				        return;
			        }
                    // Without braces only the next call depends on this test: the power view is
                    // hidden when the package has no model changes.
                    if (!args.Context.CurrentPackage.IsModified)
                    coolsimApp?.HidePowerViewIfVisible(args.Context);


                // Editor dialogs sit under the first child of the "Dialogs" spec system, in its
                // "EditorDialogs" and "DirectEditDialogs" children.
                IGuiSpecSystem dialogs = (IGuiSpecSystem)(((IContainerComm)args.Context.CurrentApplication))["Dialogs"];
                foreach (var editorSpec in (((IViewSpec)(((IViewSpec)(dialogs[0]))["EditorDialogs"])).GetCommChildren<IEditorViewSpec>(true)))
                    {
                        // Docked editors are prepared and closed through their dockable parent;
                        // all other editors are force-cancelled.
                        if (editorSpec.Parent is DockableEditorViewSpec)
                        {
                            DockableEditorViewSpec spec = (DockableEditorViewSpec) editorSpec.Parent;
                            spec.PrepareForCloseOut(args.Context);
                            spec.CloseOut(args.Context);
                        }
                        else
                        { 
                            editorSpec.ForceCancel(args.Context);
                        }
                    }

                foreach (var editorSpec in (((IViewSpec)(((IViewSpec)(dialogs[0]))["DirectEditDialogs"])).GetCommChildren<CommBase>(true)))
                {
			        editorSpec.CloseOut(args.Context);
                }

                //close all the save as package commands
                foreach (ICommBase item in ((IViewSpec)((IContainerComm)((Welvoro.Comm.Gui.Interfaces.IGuiSpecSystem)(((IContainerComm)args.Context.CurrentApplication))["Commands"]))[0]).GetCommChildrenByType("SavePackageCommand",true))
                {
                    
                    // Clearing FileName stops the save commands from keeping the old project's
                    // file name.
                    if (item is SavePackageCommand sv)
                    {
			            (item as SavePackageCommand).FileName = null;
                    }
                }

//reports
		TabViewSpec pageSpec = (TabViewSpec)((LinkRootViewSpec)((ContainerComm)((GuiSpecSystem)((IContainerComm)(((CoolSimApplication)args.Context.CurrentApplication)))["Reports"]).Root)["ReportsLink"])["Reports Panel"];
		WebBrowserViewSpec rptBrowserSpec = (WebBrowserViewSpec)((ContainerComm)pageSpec)["Reports Browser"];
		// The old reports browser is removed, a fresh one from NewReportsBrowser is added, and the
		// tab is redone so no old report view carries over.
		pageSpec.Remove(rptBrowserSpec);
		pageSpec.Add(CoolSimApplication.NewReportsBrowser());
		pageSpec.RedoAll(args.Context, true);
                    //////end reports
                    IPackageComm packageBeingExited = args.Context.CurrentPackage;

                    IPreferencesComm preferencesComm = ((IPreferencesComm)(((IContainerComm)args.Context.CurrentMainApplication))["Preferences"]);
			        bool debugMode = preferencesComm.GetPreferenceAsBool("Debug", "Debug Mode", args.Context);
			        // In debug mode a duplicate named with " Copy" appended is handed to the
			        // recycle library before the package is closed.
			        if (debugMode)
			        {
				        object duplicateCopy = packageBeingExited.Duplicate(packageBeingExited.Name + " Copy");
				         args.Context.CurrentApplication.GetRecycleLibrary().RecycleObject((IGuidComm)duplicateCopy, args.Context);
			        }

                    // The old package is closed only after its dialogs, save commands and reports
                    // have been handled above.
                    packageBeingExited.CloseOut(args.Context);
                }
   
                // From here on the steps match the LoadCanvas action: package added, document and
                // engine initialized, then the document added and its room fetched.
                CoolSimPackage coolsimPackage = new CoolSimPackage();
                args.Context.CurrentApplication.AddPackage(coolsimPackage);
                CoolSimDoc coolsimDoc = new CoolSimDoc();
                coolsimDoc.InitializeDocument(args.Context);
                coolsimDoc.InitializeEngine(args.Context);
                coolsimPackage.AddDocument(coolsimDoc);

                coolsimDoc.GetRoom();			
		
                args.Context.CurrentApplication.Session.CurrentContext.CurrentDocument = coolsimDoc;
                args.Context.CurrentApplication.Session.CurrentContext.CurrentRootDocument = coolsimDoc;
                args.Context.CurrentDocument = coolsimDoc;
                args.Context.CurrentPackage = coolsimPackage;
                args.Context.CurrentRootDocument = coolsimDoc;
                args.Context.CurrentApplication.Session.CurrentContext.CurrentRootDocument = coolsimDoc;

                args.Context.CurrentApplication.Session.CurrentContext.CurrentPackage = coolsimPackage;
                args.Context.CurrentApplication.Session.CurrentContext.CurrentPackage.CurrentContext.CurrentRootDocument = coolsimDoc;
                args.Context.CurrentApplication.Session.CurrentContext.CurrentPackage.CurrentContext.CurrentDocument = coolsimDoc;

                coolsimDoc.RefreshGeometry();

                // Recycle-library snapshots are cleared once the new document is current, before
                // the event is raised.
                args.Context.CurrentApplication.GetRecycleLibrary().ClearAllSnapShots(args.Context);

                RaiseEvent(this, args.Context);
                fireEndLongOperationEvent(args.Context);
        }
        #endregion
    }
}

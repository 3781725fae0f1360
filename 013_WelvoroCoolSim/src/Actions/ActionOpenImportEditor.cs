/*
 * Opens a modal import editor on a fresh ImportComm and, if the user confirms, runs the import and
 * reports the outcome. The constructor disables add-to-library, apply, reset, name display and
 * docking, and sets the Import rule paths. run creates the import object, registers it and stores
 * its GUID for doAction. After the editor closes, FinishUp acts only on an "OK" result.
 */
using System;
using Welvoro.Comm.Guids;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Context;
using Welvoro.Comm.Commands;

namespace Welvoro.CoolSim.Actions
{
    public class ActionOpenImportEditor : ActionOpenEditor
    {
        
        ImportComm m_importInfo;

        public ActionOpenImportEditor() : base()
        {
            this.m_canEditorAddToLibrary = false;
            this.m_canApply = false;
            this.m_canReset = false;
            this.m_showName = false;
            this.m_cannotBeDocked = true;

            this.ResourceId = "AddExp.ico";
            this.m_isModal = true;
            this.Name = "ImportObjects";
            this.RuleApplyPath = "$(CurrentApplication)/Rules/Main/Editors/Import ApplyValues";
            this.RuleRefreshPath = "$(CurrentApplication)/Rules/Main/Editors/Import RefreshValues";
            this.RuleBuildSpecPath = "$(CurrentApplication)/Rules/Main/Editors/Import";
            this.RuleValidatePath = "$(CurrentApplication)/Rules/Main/Editors/Import ValidateValues";
        }

        protected override void run(ICommBase caller, CommandEventArgs args)
        {
            IViewSpec commViewSpec = (IViewSpec)args.Context.CurrentMainApplication.AppSpec;

            m_importInfo = new ImportComm();
            m_importInfo.Name = "Import";
            // The import object is registered in the data system under "Editors.Import", keyed by
            // the same GUID that is then passed on as EditingObjectId.
            args.Context.CurrentApplication.GetDataSystem(args.Context).AddCommItem("Editors.Import", m_importInfo.GUID, m_importInfo, args.Context);

            this.EditingObjectId = m_importInfo.GUID;
            this.ViewSpecObjectId = commViewSpec.GUID;

            base.run(caller, args);
        }

        protected override void doAction(string objectId, string viewSpecId, ICommBase caller, CommandEventArgs args)
        {
            base.doAction(this.EditingObjectId, this.ViewSpecObjectId, caller, args);

            this.FinishUp(args.Context);
        }

        /// <summary>
        /// Performs the import only on an "OK" close. A returned message containing "Successful" is
        /// posted as information, any other non-empty message as a warning, and an empty one posts
        /// nothing. An exception is posted as "Import Failed" instead of propagating.
        /// </summary>
        public virtual void FinishUp(ICommContext context)
        {
            if (this.ResultData != "OK")
                return;

            RunResultComm result = new RunResultComm();

            IApplicationComm ownerApplication = context.CurrentApplication;
            try
            {
                string r = this.m_importInfo.PerformImport(result, context);
                if (!string.IsNullOrEmpty(r))
                    if (r.IndexOf("Successful")>=0)
                        ((MessageLibrary)ownerApplication["Messages"]).AddInformation("Import Notification", r, 8, ownerApplication.Session.CurrentContext );
                    else
                        ((MessageLibrary)ownerApplication["Messages"]).AddWarning("Import Warning", r, ownerApplication.Session.CurrentContext);
                    
            }
            catch (Exception e)
            {
                ((MessageLibrary)ownerApplication["Messages"]).AddException(e, "Import Failed", ownerApplication.Session.CurrentContext);
            }
        }
    }
}

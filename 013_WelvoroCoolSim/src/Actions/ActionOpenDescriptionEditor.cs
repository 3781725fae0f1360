/*
 * Opens the modal model description editor on the current root document. run sets EditingObjectId
 * to the root document's GUID and ViewSpecObjectId to the main application spec's GUID, then calls
 * the base run. doAction looks up the document by the passed id and opens the editor through the
 * base class. FinishUp marks the package modified when the editor closed with OK.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui.Interfaces;

namespace Welvoro.CoolSim.Actions
{
    /// <summary>
    /// Opens the model description editor.
    /// </summary>
    public class ActionOpenDescriptionEditor : ActionOpenEditor
    {
        private CoolSimDoc m_description;

        public ActionOpenDescriptionEditor()
        {
            CanEditorAddToLibrary = false;
            m_canApply = false;
            m_canReset = false;
            m_showName = false;
            m_cannotBeDocked = true;

            ResourceId = "AddExp.ico";
            // The editor opens modal, with no library add, apply, reset, name field or docking.
            m_isModal = true;
            this.Name = "ModelDescription";

            RuleApplyPath = "$(CurrentApplication)/Rules/Main/Editors/Description ApplyValues";
            RuleRefreshPath = "$(CurrentApplication)/Rules/Main/Editors/Description RefreshValues";
            RuleBuildSpecPath = "$(CurrentApplication)/Rules/Main/Editors/Description";
            RuleValidatePath = "$(CurrentApplication)/Rules/Main/Editors/Description ValidateValues";
        }

        protected override void run(ICommBase caller, CommandEventArgs args)
        {
            string editingObjectId = this.EditingObjectId;
            string viewSpecObjectId = this.ViewSpecObjectId;

            IRootDocumentComm parentDoc = args.Context.CurrentApplication.Session.CurrentContext.CurrentRootDocument;

            IViewSpec activeSpec = (IViewSpec)args.Context.CurrentMainApplication.AppSpec;
                        
            // Overwrites any stored id, so the editor always targets the root document current at
            // run time.
            EditingObjectId = parentDoc.GUID;
            ViewSpecObjectId = activeSpec.GUID;
            
            base.run(caller, args);
        }

        protected override void doAction(string objectId, string viewSpecId, ICommBase caller, CommandEventArgs args)
        {
            // Looked up before the editor opens; FinishUp receives it but decides only on
            // ResultData.
            CoolSimDoc currentDescription = FindObject< CoolSimDoc >(objectId, args.Context);

            base.doAction(EditingObjectId, ViewSpecObjectId, caller, args);
            
            FinishUp(currentDescription, args.Context);

        }
        public virtual void FinishUp(CoolSimDoc description, Welvoro.Comm.Context.ICommContext context)
        {
            if (this.ResultData == "OK")
            {
                // Any other result leaves IsModified as it was, so a cancel does not clear earlier
                // changes.
                context.CurrentPackage.IsModified = true;
            }
        }
    }
}

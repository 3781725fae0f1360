/*
 * Opens the modal advanced post-processing editor on the "Post Processing" object under the
 * current root document's parent, creating a new one when none exists. Before the editor opens,
 * run parks the package's IsModified flag in IsModelModified and clears IsModified. This lets
 * edits made in the editor be told apart from earlier model changes. doAction opens the editor
 * through the base class using the ids set in run. FinishUp then updates IsPostModified and
 * restores IsModified from the parked value.
 */
using System;
using System.Linq;

using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;

using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Gui.Interfaces;

using Welvoro.CoolSim.DataComms;

namespace Welvoro.CoolSim.Actions
{
	/// <summary>
	/// Opens the advanced post-processing editor.
	/// </summary>
	internal class ActionOpenAdvPostProcessingEditor : ActionOpenEditor
	{
        /// <summary>
        /// Set in run and read again in doAction, so doAction relies on run having executed first.
        /// </summary>
        private AdvPostProcessingComm m_advpostInfo;
		public ActionOpenAdvPostProcessingEditor()
		{
            // The editor has no apply, reset, name field or docking, and it opens modal.
            CanEditorAddToLibrary = false;
            m_canApply = false;
			m_canReset = false;
			m_showName = false; 
			m_cannotBeDocked = true;

			ResourceId = "AddExp.ico";
			m_isModal = true;
			this.Name = "AdvPostProcessing";

			RuleApplyPath = "$(CurrentApplication)/Rules/Main/Editors/AdvPostProcessing ApplyValues";
			RuleRefreshPath = "$(CurrentApplication)/Rules/Main/Editors/AdvPostProcessing RefreshValues";
			RuleBuildSpecPath = "$(CurrentApplication)/Rules/Main/Editors/AdvPostProcessing";
			RuleValidatePath = "$(CurrentApplication)/Rules/Main/Editors/AdvPostProcessing ValidateValues";
		}

		protected override void run(ICommBase caller, CommandEventArgs args)
		{
			string editingObjectId = this.EditingObjectId;
			string viewSpecObjectId = this.ViewSpecObjectId;

			Welvoro.Comm.Containers.IApplicationComm currentApplication = args.Context.CurrentApplication;
			IRootDocumentComm parentDoc = currentApplication.Session.CurrentContext.CurrentRootDocument;

			IViewSpec activeSpec = (IViewSpec)args.Context.CurrentMainApplication.AppSpec;

            CoolSimPackage currentPackage = (CoolSimPackage)currentApplication.CurrentContext.CurrentPackage;

            // Example: IsModified true becomes IsModelModified true and IsModified false; FinishUp
            // later turns IsModified back to true.
            if(currentPackage.IsModified)
            {
                currentPackage.IsModelModified = true;
                currentPackage.IsModified = false;
            }
            else
            {
                currentPackage.IsModelModified = false;
            }

            if (parentDoc.Parent !=null && parentDoc.Parent.Contains("Post Processing")) 
			{
				// The cast throws if the child named "Post Processing" is not an
				// AdvPostProcessingComm.
				m_advpostInfo = (AdvPostProcessingComm) parentDoc.Parent["Post Processing"];
				m_advpostInfo.Name = "Post Processing";
			}
			else
			{
				m_advpostInfo = new AdvPostProcessingComm();
				m_advpostInfo.Name = "Post Processing";
			}		

			// Overwrites the command's stored ids, so each run targets the current post-processing
			// object and the main application spec.
			EditingObjectId = m_advpostInfo.GUID;
			ViewSpecObjectId = activeSpec.GUID;
			base.run(caller, args);
		}

		protected override void doAction(string objectId, string viewSpecId, ICommBase caller, CommandEventArgs args)
		{
			// The ids passed in are ignored in favour of the properties set in run.
			base.doAction(EditingObjectId, ViewSpecObjectId, caller, args);

			FinishUp(m_advpostInfo, args.Context);
		}

		public virtual void FinishUp(AdvPostProcessingComm advPostProInfo, Welvoro.Comm.Context.ICommContext context)
		{
            
			// OK marks post-processing as modified; any other close keeps the mark of an earlier OK
			// and marks what a synchronized editor already wrote (it set the parked IsModified).
			// The model-modified flag is restored from the parked value in both branches.
			if (this.ResultData == "OK")
			{
                CoolSimPackage coolsimPackage = (CoolSimPackage)context.CurrentPackage;
                // Example on OK: IsModelModified true gives IsModified true and IsModelModified
                // false, and IsPostModified becomes true either way.
                if(coolsimPackage.IsModelModified)
                {
                    coolsimPackage.IsModified = true;
                    coolsimPackage.IsModelModified = false;
                }
                else
                {
                    coolsimPackage.IsModified = false;
                }

                coolsimPackage.IsPostModified = true;
			}
            else
            {
                CoolSimPackage coolsimPackage = (CoolSimPackage)context.CurrentPackage;
                // Example on cancel: IsModified true (written by a synchronized editor) with
                // IsModelModified false gives IsPostModified true and IsModified false.
                coolsimPackage.IsPostModified |= coolsimPackage.IsModified;
                if (coolsimPackage.IsModelModified)
                {
                    coolsimPackage.IsModified = true;
                    coolsimPackage.IsModelModified = false;
                }
                else
                {
                    coolsimPackage.IsModified = false;
                }
            }
        }
	}
}

/*
 * Opens the modal CRAC parameter variation editor on the "CRAC Parameter Variation" object under
 * the current root document's parent, creating one if none is there. run stores that object in a
 * field and points EditingObjectId and ViewSpecObjectId at it and at the main application spec,
 * then calls the base run. doAction opens the editor through the base class. FinishUp then
 * rebuilds run containers and marks the package modified only when the editor closes with OK.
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
	/// Opens the CRAC parameter variation editor.
	/// </summary>
	internal class ActionOpenCracFailureAnalysisEditor : ActionOpenEditor
	{
        /// <summary>
        /// Set by run and read by FinishUp, so doAction relies on run having executed first.
        /// </summary>
        private CracFailureAnalysisComm m_cfaInfo;
		public ActionOpenCracFailureAnalysisEditor()
		{
			// The editor has no library add, apply, reset, name field or docking, and it opens
			// modal.
			m_canEditorAddToLibrary = false;
			m_canApply = false;
			m_canReset = false;
			m_showName = false; 
			m_cannotBeDocked = true;

			m_isModal = true;
			this.Name = "CracFailureAnalysis";

			RuleApplyPath = "$(CurrentApplication)/Rules/Main/Editors/CracFailureAnalysis ApplyValues";
			RuleRefreshPath = "$(CurrentApplication)/Rules/Main/Editors/CracFailureAnalysis RefreshValues";
			RuleBuildSpecPath = "$(CurrentApplication)/Rules/Main/Editors/CracFailureAnalysis";
			RuleValidatePath = "$(CurrentApplication)/Rules/Main/Editors/CracFailureAnalysis ValidateValues";
 		}

		protected override void run(ICommBase caller, CommandEventArgs args)
		{
			string editingObjectId = this.EditingObjectId;
			string viewSpecObjectId = this.ViewSpecObjectId;

			IRootDocumentComm parentDoc = args.Context.CurrentApplication.Session.CurrentContext.CurrentRootDocument;

			IViewSpec activeSpec = (IViewSpec)args.Context.CurrentMainApplication.AppSpec;

			// The cast throws if the child with this name is of another type.
			if (parentDoc.Parent !=null && parentDoc.Parent.Contains("CRAC Parameter Variation")) 
			{
				m_cfaInfo = (CracFailureAnalysisComm) parentDoc.Parent["CRAC Parameter Variation"];
                m_cfaInfo.Name = "CRAC Parameter Variation";
			}
			else
			{
				m_cfaInfo = new CracFailureAnalysisComm();
                m_cfaInfo.Name = "CRAC Parameter Variation";
			}		

			// Overwrites the command's stored ids each time, so the editor always targets the
			// object chosen just above.
			EditingObjectId = m_cfaInfo.GUID;
			ViewSpecObjectId = activeSpec.GUID;

			base.run(caller, args);
		}

		protected override void doAction(string objectId, string viewSpecId, ICommBase caller, CommandEventArgs args)
		{
			// The ids passed in are ignored in favour of the properties set in run.
			base.doAction(this.EditingObjectId, this.ViewSpecObjectId, caller, args);
			FinishUp(m_cfaInfo, args.Context);

		}
		public virtual void FinishUp(CracFailureAnalysisComm cfaInfo, Welvoro.Comm.Context.ICommContext context)
		{
			// Run containers are rebuilt, and the design marked changed, only when the editor closes
			// with OK. The m_cfaInfo field is used, not the parameter.
			if (this.ResultData == "OK")
			{
                m_cfaInfo.UpdateRunContainers(context);
                context.CurrentPackage.IsModified = true;
            }
		}
	}
}

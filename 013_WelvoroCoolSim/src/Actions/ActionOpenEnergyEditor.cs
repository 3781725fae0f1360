/*
 * Opens the modal energy calculation editor on an EnergyResultsComm. The constructor turns off
 * add-to-library, apply, reset, name display and docking, and points the rules at the Energy
 * editor paths. run selects the object to edit and stores its GUID and the application spec's GUID
 * before calling the base run. doAction opens the editor with those ids and then lets FinishUp
 * react to the close result.
 */
using System;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Context;
using Welvoro.CoolSim.Comms;

namespace Welvoro.CoolSim.Actions
{
    public class ActionOpenEnergyEditor : ActionOpenEditor
    {
        EnergyResultsComm m_energyInfo;

        public ActionOpenEnergyEditor() : base()
        {
            this.CanEditorAddToLibrary = false;
            this.m_canApply = false;
            this.m_canReset = false;          
            this.m_showName = false;
            this.m_cannotBeDocked = true;

            this.ResourceId = "AddExp.ico";
            this.m_isModal = true;
            this.Name = "EnergyCalculation";
            this.RuleApplyPath = "$(CurrentApplication)/Rules/Main/Editors/Energy ApplyValues";
            this.RuleRefreshPath = "$(CurrentApplication)/Rules/Main/Editors/Energy RefreshValues";
            this.RuleBuildSpecPath = "$(CurrentApplication)/Rules/Main/Editors/Energy";
            this.RuleValidatePath = "$(CurrentApplication)/Rules/Main/Editors/Energy ValidateValues";
        }

        protected override void run(ICommBase caller, CommandEventArgs args)
        {
            IRootDocumentComm document = args.Context.CurrentApplication.Session.CurrentContext.CurrentRootDocument;

            IViewSpec commViewSpec = (IViewSpec)args.Context.CurrentMainApplication.AppSpec;

            // Reuses the "Energy Calculation Form" item when the root document's parent holds one,
            // so the editor opens on it; otherwise a new EnergyResultsComm with that name is
            // edited.
            if (document.Parent != null && document.Parent.Contains("Energy Calculation Form"))
            {
                m_energyInfo = (EnergyResultsComm)document.Parent["Energy Calculation Form"];
                m_energyInfo.Name = "Energy Calculation Form";
            }
            else
            {
                m_energyInfo = new EnergyResultsComm();
                
                m_energyInfo.Name = "Energy Calculation Form";
            }
            this.EditingObjectId = m_energyInfo.GUID;
            this.ViewSpecObjectId = commViewSpec.GUID;
            
            base.run(caller, args);
        }

        /// <summary>
        /// The objectId and viewSpecId arguments are ignored in favour of the ids set in run, and
        /// FinishUp runs once base.doAction returns.
        /// </summary>
        protected override void doAction(string objectId, string viewSpecId, ICommBase caller, CommandEventArgs args)
        {
            base.doAction(this.EditingObjectId, this.ViewSpecObjectId, caller, args);

            this.FinishUp(m_energyInfo, args.Context);
        }

        public virtual void FinishUp(EnergyResultsComm energyInfo, ICommContext context)
        {
            // Only an "OK" close marks the current package as modified; the energyInfo argument is
            // not read here.
            if (this.ResultData == "OK")
            {
                context.CurrentPackage.IsModified = true;
            }
        }
    }
}

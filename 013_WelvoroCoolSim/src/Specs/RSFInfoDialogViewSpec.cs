/*
 * Shows a modal status dialog for RSF jobs. buildSpec binds a session list and a CPU-hour balance
 * field to the "RSF Jobs" and "CPUHours" entries of the session's current package, so the dialog
 * only displays data held there. The Fire methods raise refresh, retrieve, remove and kill
 * commands for one named session, each with the name under the key "Session".
 */
using System.Collections.Generic;

using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Atoms;


namespace Welvoro.CoolSim.Specs
{
    public class RSFInfoDialogViewSpec : StandardFormViewSpec
    {
        /// <summary>
        /// A hidden, modal form with only a Close button, whose icons come from the named
        /// resources.
        /// </summary>
        public RSFInfoDialogViewSpec()
        {
            this.FormButtonType = StandardFormButtonType.CloseOnly;
            this.IsModal = true;
            this.Visible = false;
            this.Name = "Simulation Status";
            this.Label = "Simulation Status";

            this.SmallIconResource = "RSFStatus.png";
            this.TitleIconResourceId = "prirolio.ico";
            this.FormSizeType = StandardFormSizeType.LargeMedium;
            this.FormType = StandardFormType.NoIcon;
        }

        #region CommCommands

        /// <summary>
        /// Ignores value-change and check events from a text-box-and-button view whose DataPath
        /// equals this spec's GUID; dialog-button presses are not caught here and go on to the base
        /// class with everything else.
        /// </summary>
        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            if ((args.CommandName == "ValueChanged") && (sender is TextBoxAndButtonViewSpec) && (((TextBoxAndButtonViewSpec)sender).DataPath == this.GUID))
            {
                // Do nothing.
            }
            else if ((args.CommandName == "Checked") && (sender is TextBoxAndButtonViewSpec) && (((TextBoxAndButtonViewSpec)sender).DataPath == this.GUID))
            {
                // Do nothing.
            }
            else
            {
                base.HandleCommandEvent(sender, args);
            }
        }

        #endregion

        #region Overridden Methods
        /// <summary>
        /// Returns true whatever the base activation reports.
        /// </summary>
        protected override bool activate(ICommContext context)
        {
            base.activate(context);
            return true;
        }

        /// <summary>
        /// Called by the base class when the spec should be built. This is the main purpose of deriving from this class.
        /// </summary>
        /// <param name="context"></param>
        protected override void buildSpec(ICommContext context)
        {
            // Both views take their data from this package through paths built from its name.
            IPackageComm package = context.CurrentApplication.Session.CurrentContext.CurrentPackage;
            // Now add the views
            this.Clear<IViewSpec>();

            VerticalLayoutViewSpec outerlayout = new VerticalLayoutViewSpec();
            outerlayout.Name = "Vertical Layout";
            Add(outerlayout);

            RSFListManagerViewSpec rsJob = new RSFListManagerViewSpec();
            rsJob.Name = "SessionsList";
            // There are different columns in different versions of CoolSim; be absolutely explicit here.
            rsJob.ColumnFieldsToDisplay = "Name,SessionStatus,CPUHours,StartDate,StoppedDate";  // It is not a candidate for globalization.
            // The display names pair with the field list by position: SessionStatus shows as
            // Status, StartDate as Started and StoppedDate as Finished.
            rsJob.ColumnFieldsDisplayNames = "Name,Status,CPU Hours,Started,Finished";  // Not a candidate for globalization.
            // With a DataPath of "X/" and a package named "P", the list binds to "X/P/RSF Jobs".
            rsJob.DataPath = DataPath + package.Name + "/RSF Jobs";
            rsJob.Height = 500;
            rsJob.Alignment = AlignmentTypes.CenterMiddle;
            outerlayout.Add(rsJob);

            // Bound to the package's CPUHours entry and placed below the job list in the vertical
            // layout.
            FloatViewSpec rsCPU = new FloatViewSpec();
            rsCPU.Name = "CPU Balance";
            rsCPU.Label = "CPU Hour Balance";
            rsCPU.DataPath = DataPath + package.Name + "/CPUHours";
            rsCPU.Alignment = AlignmentTypes.LeftTop;
            outerlayout.Add(rsCPU);

        }

        /// <summary>
        /// Adds nothing to the base refresh.
        /// </summary>
        protected override void refreshValues(ICommContext context)
        {
            base.refreshValues(context);
        }

        /// <summary>
        /// Each Fire method sends a command named after it, carrying the session name; fireEvent
        /// goes unchanged to FireEvent.
        /// </summary>
        public virtual void FireRefreshSelectedSession(string name, bool fireEvent)
        {
            var dict = new Dictionary<string, object>();
            dict["Session"] = name;
            CommandEventArgs args = new CommandEventArgs("RefreshSelectedSession", this, CurrentContext, dict);
            FireEvent(args, fireEvent);
        }
        public virtual void FireRetrieveSelectedSession(string name, bool fireEvent)
        {
            var dict = new Dictionary<string, object>();
            dict["Session"] = name;
            CommandEventArgs args = new CommandEventArgs("RetrieveSelectedSession", this, CurrentContext, dict);
            FireEvent(args, fireEvent);
        }
        public virtual void FireRemoveSelectedSession(string name, bool fireEvent)
        {
            var dict = new Dictionary<string, object>();
            dict["Session"] = name;
            CommandEventArgs args = new CommandEventArgs("RemoveSelectedSession", this, CurrentContext, dict);
            FireEvent(args, fireEvent);
        }
        public virtual void FireKillSelectedSession(string name, bool fireEvent)
        {
            var dict = new Dictionary<string, object>();
            dict["Session"] = name;
            CommandEventArgs args = new CommandEventArgs("KillSelectedSession", this, CurrentContext, dict);
            FireEvent(args, fireEvent);
        } 
        #endregion
    }
}

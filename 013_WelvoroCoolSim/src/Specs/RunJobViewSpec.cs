/*
 * Defines a modal, topmost Run/Cancel form for setting up a simulation job. The constructor fixes
 * the window and registers two string values, Analysis and Simulation Name, and buildSpec lays out
 * controls bound to them. PropertiesForResults names the same two keys, so those strings must
 * match the ones passed to Add. A press on any ButtonViewSpec tied to this form by its GUID closes
 * the form through CloseOut.
 */
using System.Windows.Forms;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Specs;
using Welvoro.CoolSim.Comms;

namespace Welvoro.CoolSim.Specs
{
    /// <summary>
	/// Spec used for simulation setups
	/// </summary>
	public class RunJobViewSpec : StandardFormViewSpec
    {
		#region Add Attributes
		public virtual StringComm Analysis
        {
            get { return this["Analysis"] as StringComm; }
        }

        public virtual StringComm SimulationName
        {
            get { return this["Simulation Name"] as StringComm; }
        }
		#endregion

        public RunJobViewSpec()
        {
			#region Add Constructors
			this.FormButtonType = StandardFormButtonType.CancelOk;
			this.Width = 320;
			this.Height = 325;
			this.IsModal = true;
			this.IsTopMost = true;
			// The form starts hidden; nothing in this class shows it.
			this.Visible = false;
			this.Name = "Send To RSF";
			this.Label = "Coolsim Simulation Setup";
			this.FormSizeType = StandardFormSizeType.Large;
			this.FormType = StandardFormType.NoIcon;
			// One comma-separated string supplies the captions Run and Cancel for the CancelOk
			// button pair.
			this.ButtonLabels = "Run, Cancel";
			this.Add("Analysis", new StringComm());
			this.Add("Simulation Name", new StringComm());
			this.PropertiesForResults = "Analysis,Simulation Name";
			#endregion
		}

        public override void CloseOut(ICommContext context)
        {
			base.CloseOut(context);
        }

        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            // Any Pressed command from a ButtonViewSpec carrying this GUID closes the form,
            // including the Pre-Simulation Report button. Events that do not match are dropped
            // here and never passed to the base class.
            if (args.CommandName == "Pressed" && sender is ButtonViewSpec && (sender as ButtonViewSpec).BuddyId == this.GUID)
            {
				var doc = (CoolSimDoc)args.Context.CurrentRootDocument;
                CloseOut(args.Context);
            }
        }

        protected override void buildSpec(ICommContext context)
        {
            // Clearing the view-spec children first means each build starts from an empty layout
            // rather than adding a second copy.
            this.Clear<IViewSpec>();

            // add vertical layout to this spec
            var layout = new VerticalLayoutViewSpec();
            layout.Name = "Vertical Layout";
            layout.Height = -1;
            this.Add(layout);

            // Group of run analsyis options 
            var analysisGrp = new LineGroupViewSpec();
            analysisGrp.Name = "Analysis Group";
            analysisGrp.ShowBorder = true;
            analysisGrp.Label = "Mesh Resolution";
            analysisGrp.Height = 120;
            layout.Add(analysisGrp);

            // Radio Buttons for setting analysis properties
            var btnCoarse = new RadioButtonViewSpec();
            btnCoarse.Name = "Coarse";
            btnCoarse.BuddyId = this.GUID;
            // All three radio buttons use the Analysis data path, so they write one shared string
            // value rather than three separate ones.
            btnCoarse.DataPath = "Analysis";
            btnCoarse.Label = "Coarse";
            btnCoarse.Alignment = AlignmentTypes.LeftMiddle;
            analysisGrp.Add(btnCoarse);

            var btnMedium = new RadioButtonViewSpec();
            btnMedium.Name = "Medium";
            btnMedium.BuddyId = this.GUID;
            btnMedium.Label = "Medium";
            btnMedium.DataPath = "Analysis";
            btnMedium.Alignment = AlignmentTypes.LeftMiddle;
            analysisGrp.Add(btnMedium);

            var btnFine = new RadioButtonViewSpec();
            btnFine.Name = "Fine";
            btnFine.BuddyId = this.GUID;
            btnFine.Label = "Fine";
            btnFine.DataPath = "Analysis";
            btnFine.Alignment = AlignmentTypes.LeftMiddle;
            analysisGrp.Add(btnFine);

            // simulation name input
            var simName = new StringViewSpec();
            simName.Name = "Simulation Name Input";
            simName.Label = "Simulation Name";
            simName.DataPath = "Simulation Name";
            simName.BuddyId = this.GUID;
            simName.Alignment = AlignmentTypes.DockFill;
            // The name field is bound to Simulation Name but created disabled, so it displays the
            // value without letting the user edit it here.
            simName.Enabled = false;
            layout.Add(simName);

            var postNote = new LabelViewSpec();
            postNote.Name = "Adv Post Note";
			postNote.Label = "Before submitting the job\n" +
							 "- Review post-processing setup\n" +
							 "- Review CRAC Parameter Variation setup\n\n ";
            postNote.TopPadding = 5;
            postNote.LeftPadding = 10;
            postNote.Alignment = AlignmentTypes.DockFill;
            layout.Add(postNote);

            var preSimButton = new ButtonViewSpec();
            preSimButton.Name = "Pre-Simulation Report";
            preSimButton.Label = "Review Pre-Simulation Report";
            // Giving this button the form's GUID routes its press to HandleCommandEvent, which
            // closes the form.
            preSimButton.BuddyId = this.GUID;
            preSimButton.Width = 200;
            layout.Add(preSimButton);
        }
    }
}

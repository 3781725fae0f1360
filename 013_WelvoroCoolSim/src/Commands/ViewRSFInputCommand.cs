using System.Windows.Forms;
using System.IO;

using Welvoro.Comm;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Base;
using Welvoro.Comm.Graphics.Setup;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Graphics.Extensions;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Graphics.ViewSpecs;

using Welvoro.RSFLib;


namespace Welvoro.CoolSim.Commands
{
    /// <summary>
    /// Generates the model and parameter input so the solver script output can be looked at.
    /// </summary>
    public class ViewRSFInputCommand : ModelCommand
    {
        public ViewRSFInputCommand()
            : base()
        {
            CommandKey = "ViewRSFInput";
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            // Raises the event before and after generation; the final raise runs even when the
            // application is not a CoolSimApplication.
            this.RaiseEvent(this, args.Context);

            if(args.Context.CurrentApplication is CoolSimApplication)
            {
                CoolSimApplication mainApp = args.Context.CurrentApplication as CoolSimApplication;
                CoolSimPackage mainPackage = mainApp.CurrentContext.CurrentPackage as CoolSimPackage;

                //Check if the temp directory exists
                string tempDirectory = System.IO.Path.GetTempPath();
                // The system temp path normally exists, but it is created here in case it was
                // removed.
                if(!Directory.Exists(tempDirectory))
                {
                    Directory.CreateDirectory(tempDirectory);
                }

                // Turn on RSF Script output in Preferences and then reset it after an RSF file is generated.
                IPreferencesComm prefs = args.Context.CurrentMainApplication["Preferences"] as IPreferencesComm;
                // The debug preference is forced on for this run only, and restored afterwards
                // only if it was off before.
                bool turnOnPref = false;      // start off assuming output will stay off
                if (!prefs.GetPreferenceAsBool("Debug", "View RSF Script Output", args.Context))
                {
                    turnOnPref = true;        // since it is off, we will turn off after the script is generated.
                    prefs.AddPreferenceBooleanValue("Debug", "View RSF Script Output", true, true, args.Context);
                }

                // If generation throws, the preference is left switched on.
                mainPackage.GenerateModel(args.Context);
                mainPackage.GeneratePara(args.Context);

                if (turnOnPref)
                {
                    // put prefence back to what it was before
                    prefs.AddPreferenceBooleanValue("Debug", "View RSF Script Output", false, false, args.Context);
                }

                this.RaiseEvent(this, args.Context);
            }

            this.RaiseEvent(this, args.Context);
        }
    }
}

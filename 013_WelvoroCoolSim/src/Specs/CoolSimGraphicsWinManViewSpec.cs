using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.ViewSpecs;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Atoms;
using Welvoro.Graphics.Interfaces;

namespace Welvoro.CoolSim.Specs
{
    /// <summary>
    /// Window manager of the Design tab: CoolSim viewports, and the main toolbar buttons the
    /// menus press by name (ActionPressToolbarButton). A press runs the common command of the
    /// button, or opens the library browser.
    /// </summary>
    public class CoolSimGraphicsWinManViewSpec : GraphicsWinManViewSpec
    {
        const string c_commands = "$(CurrentApplication)/Commands/[0]/CommonCommands/";

        protected override GraphicsMainViewSpec getViewport(StandardView orientation, string name)
        {
            return new CoolSimGraphicsMainViewSpec() { InitialView = orientation, Name = name };
        }

        protected override void addCustomBuild(ICommContext context)
        {
            // The non-primary copy in the second window shows the views only.
            if (!IsPrimaryLayout)
                return;
            addButton("Libraries", "Library", "Open the library browser", "tb_Library_48x48.png", false);
            addButton("PowerView", "Power\nView", "Colour the racks by their power", "tb_PowerView_48x48.png", true);
            addButton("Smart Measure", "Smart\nMeasure", "Measure distances in the room", "tb_SmartMeasure_48x48.png", false);
            addButton("PreSimulationReport", "Pre-Sim\nReport", "Show the pre-simulation report", "tb_PreSimulationReport_48x48.png", false);
            addButton("Run Job", "Run\nSimulation", "Run the simulation", "tb_RunJob_48x48.png", false);
            addButton("View Report", "Status\nReport", "Show the status of the simulation", "tb_ViewReport_48x48.png", false);
        }

        void addButton(string name, string label, string tooltip, string resourceId, bool canToggle)
        {
            ButtonViewSpec button = new ButtonViewSpec();
            button.Name = name;
            button.Label = label;
            button.Tooltip = tooltip;
            button.ResourceId = resourceId;
            button.BuddyId = this.GUID;
            button.CanToggle = canToggle;
            button.HasImage = true;
            button.Alignment = AlignmentTypes.CenterMiddle;
            m_toolbar.Add(button);
        }

        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            base.HandleCommandEvent(sender, args);
            ButtonViewSpec button = sender as ButtonViewSpec;
            if (args.CommandName != "Pressed" || button == null || button.BuddyId != this.GUID)
                return;
            switch (button.Name)
            {
                case "Libraries":
                    ((CoolSimApplication)args.Context.CurrentApplication).LibraryBrowser.Open(args.Context);
                    break;
                case "PowerView":
                case "Smart Measure":
                case "PreSimulationReport":
                    runCommand(button.Name, args);
                    break;
                case "Run Job":
                    runCommand("RunJob", args);
                    break;
                case "View Report":
                    runCommand("ViewReport", args);
                    break;
            }
        }

        void runCommand(string name, CommandEventArgs args)
        {
            ICommandBase command = PathComm.FindObject(c_commands + name, args.Context) as ICommandBase;
            if (command != null)
                command.Run(this, args);
        }
    }
}

/*
 * Prepares export of one object to a .cso file. Run looks up the object at the command's DataPath
 * and stores it in the context under "CurrentExportObject". It then prefills the file name and
 * opens the application's common export dialog. A GeometryGroup is named "Group.cso"; any other
 * object uses its own name, for example "Rack1.cso".
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.CoolSim.Comms;

namespace Welvoro.CoolSim.Commands
{
	public class ExportGroupCommand : ModelCommand
	{
		public ExportGroupCommand()
		{
			base.CommandKey = "ExportGroup";
			m_dataArgPropertyNames = "TargetPaths";
		}

		public override void Run(ICommBase caller, CommandEventArgs args)
		{
			IGuidComm guidComm = GuidComm.GetComm(DataPath, args.Context);
			args.Context.AddObjectItem("CurrentExportObject", guidComm);
			FileDialogViewSpec fileDialogViewSpec = FindObject<FileDialogViewSpec>("$(CurrentApplication)/Dialogs/[0]/CommonDialogs/ExportDialog", args.Context);
			if (guidComm is GeometryGroup)
			{
				fileDialogViewSpec.FileName = "Group.cso";
			}
			else
			{
				fileDialogViewSpec.FileName = guidComm.Name + ".cso";
			}
			fileDialogViewSpec.Activate(args.Context, false);
		}
	}
}

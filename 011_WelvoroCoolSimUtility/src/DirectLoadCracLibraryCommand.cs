/*
 * Loads a CRAC library through the legacy importer, using the command's FileName without any
 * sender lookup. It follows the import's event order: long-operation start, OpenStart, clear and
 * load, OpenEnd, Idle, long-operation end.
 */
using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Expressions;
using Welvoro.Comm.Containers;
using Welvoro.CoolSim;
using CoolSimLegacy.Utility;
namespace Welvoro.CoolSimUtility
{
	public class DirectLoadCracLibraryCommand : OpenCommand
	{
		public DirectLoadCracLibraryCommand()
		{
			CommandKey = "LoadCracLibrary";
            m_currentStatus = OpenStatus.Idle;
		}
		protected override void run(ICommBase sender, CommandEventArgs args)
		{
			fireStartLongOperationEvent(args.Context);
			Status = OpenStatus.OpenStart;
			RaiseEvent(this, args.Context);
			if (args.Context.CurrentApplication is CoolSimApplication)
			{
				CoolSimUtilityApp ap = (CoolSimUtilityApp) args.Context.CurrentApplication;
				// As in the import, the package is cleared only when one is loaded.
				if (ap.Session.CurrentContext.CurrentPackage != null)
					ap.Session.CurrentContext.CurrentPackage.ClearAll();
				PushReporter(args.Context);
				ap.FireLegacyCRACImport(FileName);
				PopReporter(args.Context);
				// The result carries no document GUID, only an empty string, and it is set only
				// when the application matched.
				ResultData = "";
			}
			Status = OpenStatus.OpenEnd;
			RaiseEvent(this, args.Context);
			Status = OpenStatus.Idle;
			RaiseEvent(this, args.Context);
			fireEndLongOperationEvent(args.Context);
		}
	}
}

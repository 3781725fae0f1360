/*
 * Declares the application-level contract that is both an application spec and a view spec. It
 * covers title refresh, a closing request that can be started, cancelled or queried, opening
 * dialogs, shutdown preparation, preference setup, loading and storing, and app-up and
 * title-change notifications.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Specs;

namespace Welvoro.Comm.Gui.Interfaces
{
	public interface IApplicationViewSpec : IApplicationSpec, IViewSpec
	{
		void UpdateCurrentTitle(ICommContext context);

		bool HasClosingRequestBeenInitiated(ICommContext context);
		void ClosingRequestStarted(ICommContext context);
		void ClosingRequestCancelled(ICommContext context);

		IContainerComm OpenDialog(IStandardFormView dialog, ICommContext context);

		void PrepareForShutdown(ICommContext context);

		void SetupPreferences(ICommContext context);
		void GetFromPreferences(ICommContext context);
		void StorePreferences(ICommContext context);

		void SetAppAsUp(ICommContext context);

		void FireAppIsUp(bool fireEvent);

		void FireTitleChange(bool fireEvent);
	}
}

/*
 * Declares a plugin-capable GUI spec system with a control target, a root node and an
 * auto-generate flag. Its lifecycle steps are Setup, Build, FinalInitialize, ApplyState and
 * Refresh, each taking a context, plus ApplyDefaults.
 */
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.ViewSpecs;

namespace Welvoro.Comm.Gui.Interfaces
{
	public interface IGuiSpecSystem : ISpecSystem, IPluginableSystem
	{
		ControlTargets ControlTarget { get; set; }

		RootNodeViewSpec Root { get; set; }

		bool AutoGenerate { get; set; }

		void Setup( ICommContext context );
		void Build( ICommContext context );
		void FinalInitialize( ICommContext context );
		void ApplyState( ICommContext context );
		void Refresh( ICommContext context );
	
		void ApplyDefaults( ICommContext context );
	}
}

/*
 * Declares a thread manager that adds and runs IThreadComm work, stops one thread by string id or
 * all of them, reports whether any are running and joins them all.
 */
using Welvoro;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;

namespace Welvoro.Comm.Containers
{
	public interface IThreadHandlerComm : IDocumentComm
	{
		void AddAndRun(IThreadComm thread, IContainerComm data, ICommContext context);

		void Stop(string id);

		void StopAll();

		bool HasRunningThreads();

		void JoinAllThreads();
	}
}

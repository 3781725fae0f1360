/*
 * Declares a background calculation that runs on a data container under an object taskId.
 * CancelAsync and Join take a taskId of the same type, and progress and completion are reported
 * through two events.
 */
using Welvoro;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;

namespace Welvoro.Comm.Containers
{
	public interface IThreadComm : IGuidComm
	{
		event CalculationCompletedEventHandler CalculationCompleted;
		event CalculationProgressChangedEventHandler CalculationProgressChanged;

		void CalculationWorkerAsync(IContainerComm data, object taskId);

		void CancelAsync(object taskId);

		bool IsRunning();

		void Join(object taskId);
	}
}

/*
 * Describes a chain of handlers for one argument type: subscribers attach to ChainedEvent, and
 * Fire sends an args object carrying a Handled flag, Position, Count and a stack of parent
 * objects. CloseOut is called with the sender.
 */
using System.Collections.Generic;
using System.Windows.Forms;

using Welvoro.Comm.Base;
using Welvoro.Comm.Context;

#pragma warning disable 1591

namespace Welvoro.Comm.Utils
{
	public delegate void EventChainHandlerDlgt<T>(object sender, T arg) where T : IEventChainArgs;
	public interface IEventChainArgs
	{
		bool Handled { get; set; }
		int Position { get; set; }
		int Count { get; set; }
		Stack<object> Parents { get; }
		bool IsUninstallNotification { get; }

		void PushParent(object parent);
		object PopParent();
	}

	public interface IEventChain<T> where T : IEventChainArgs
	{
		event EventChainHandlerDlgt<T> ChainedEvent;
		bool Fire(object sender, T arg);
		void CloseOut(object sender);
	}


}

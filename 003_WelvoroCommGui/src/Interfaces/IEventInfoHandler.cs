/*
 * Records an event by id, with its time and its data string.
 */
using System;

namespace Welvoro.Comm.Gui.Interfaces
{
	public interface IEventInfoHandler
	{
		void AddEvent( string eventId, DateTime time, string data );
	}
}

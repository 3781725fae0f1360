/*
 * Declares the spec system, a document and command handler with initialize, play and close steps.
 * It keeps a cache of event handlers, dispatches targeted events to named handlers and looks up
 * child containers by path, optionally creating missing ones.
 */
using System.Collections.Generic;

using Welvoro;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Expressions;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Commands;

namespace Welvoro.Comm.Containers
{
	public interface ISpecSystem : IDocumentComm, ICommandHandler
	{
		void InitializeSystem(ICommContext context);

		void CloseSystem(ICommContext context);

		void Play(ICommContext context);

		void AddEventHandlerToCache(IBasicCommandHandler handler);

		void RemoveEventHandlerFromCache(IBasicCommandHandler handler);

		void HandleTargetedEvent(List<string> handlers, ICommBase sender, CommandEventArgs args);

		IContainerComm GetChildFromPath(string group, bool createIfNotExist, ICommContext context);
	}
}

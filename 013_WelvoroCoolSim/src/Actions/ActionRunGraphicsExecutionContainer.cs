/*
 * Handles a run request by resolving the object whose GUID is in the event data, then playing each
 * GraphicsObjectActionSystem execution container of the current application on that object, in
 * list order.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Gui.Singletons;
using Welvoro.Comm.Specs;
using System.Windows.Forms;
using Welvoro.CoolSim.Extensions;
using Welvoro.CoolSim.Specs;

namespace Welvoro.CoolSim.Actions
{
	public class ActionRunGraphicsExecutionContainer : ActionGuiCommand
	{
		public override void Run(ICommBase sender, CommandEventArgs args)
		{
			// The event data must hold a string "ObjectId", or the cast throws.
			string objectId = (string)args.Data["ObjectId"];
			// The sender must be an IViewSpec, or this cast throws.
			var target = (IViewSpec)sender;
			List<GraphicsObjectActionSystem> systems = args.Context.CurrentApplication.GetExecutionContainerSystems<Welvoro.CoolSim.Extensions.GraphicsObjectActionSystem>();
			// With no such systems, the method returns before resolving the GUID.
			if (systems.Count <= 0)
				return;

			foreach (GraphicsObjectActionSystem system in systems)
				system.Play(PathComm.GetFromGUID(objectId, args.Context), args.Context);
		}
	}
}

/*
 * Handles a run request by looking up the object named by the "ObjectId" entry of the event data
 * in the current application. It then plays each SystemObjectsActionSystem execution container on
 * that object, in list order.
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
	public class ActionRunSystemObjectsExecutionContainer : ActionGuiCommand
	{
		public override void Run(ICommBase sender, CommandEventArgs args)
		{
			// The data must hold "ObjectId" as a string, or the cast throws.
			string objectId = (string)args.Data["ObjectId"];
			var target = (IViewSpec)sender;
			List<SystemObjectsActionSystem> systems = args.Context.CurrentApplication.GetExecutionContainerSystems<SystemObjectsActionSystem>();
			// With no such systems, nothing is looked up or played.
			if (systems.Count <= 0)
				return;

			foreach (SystemObjectsActionSystem system in systems)
				system.Play(args.Context.CurrentApplication.FindObject<ICommBase>(objectId, args.Context), args.Context);
		}
	}
}

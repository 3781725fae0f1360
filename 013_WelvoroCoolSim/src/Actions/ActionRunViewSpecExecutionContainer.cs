/*
 * Builds and shows a view spec by running ViewSpecBuilderActionSystem execution containers. The
 * first system flagged IsContainerViewSpec is played on the resolved target. Then the context's
 * "CurrentRun" result is read, and the ResultData of its first entry is looked up as the view spec
 * to build. Every other builder system is played on that view spec once per task in the run, while
 * the context's "CacheKey" holds that task's key. Finally the view spec goes through its build,
 * initialize, update, rebuild, control, reset, refresh, layout and activate calls. The context
 * items set here are how the systems see their inputs.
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
	public class ActionRunViewSpecExecutionContainer : ActionGuiCommand
	{
		System.Collections.Generic.Dictionary<string, string> m_viewSpecRunCache;

		public ActionRunViewSpecExecutionContainer()
		{
			m_viewSpecRunCache = new System.Collections.Generic.Dictionary<string, string>(); 
		}


		public override void Run(ICommBase sender, CommandEventArgs args)
		{
			string objectId = (string)args.Data["ObjectId"];
			// The target comes from ResolveTarget, not the sender, and is stored in the context
			// before any system runs.
			var target = (IViewSpec)args.ResolveTarget();
			args.Context.AddObjectItem("ViewSpecId", target);
			foreach (string itemKey in args.Data.Keys)
			{
				// Keys beginning with "Originating", for example "OriginatingPositionX", are
				// copied into the context data for the systems to read.
				if (itemKey.StartsWith("Originating"))
					args.Context.AddDataItem(itemKey, args.Data[itemKey]);
			}

			List<ViewSpecBuilderActionSystem> systems = args.Context.CurrentApplication.GetExecutionContainerSystems<ViewSpecBuilderActionSystem>();
			if (systems.Count <= 0)
				return;

			ViewSpecBuilderActionSystem builder = null;
			// This read happens before the container system runs and can be null.
			IRunResultComm currentRun = (IRunResultComm)args.Context.GetObject("CurrentRun");
			foreach (ViewSpecBuilderActionSystem system in systems)
			{
				if (system.IsContainerViewSpec)
				{
					builder = system;
					system.Play(target, args.Context);
					// Only the first container system is played, and the others are skipped.
					break;
				}
			}

			if (builder == null)
				return;

			// Should have only one executable container
			IRunResultComm results = (IRunResultComm)args.Context.GetObject("CurrentRun");
			// A missing or empty run result stops the build before any view spec is looked up.
			if (results == null || results.Count <= 0)
				return;

			args.Context.AddObjectItem("ViewSpecRootBuilder", builder);
			ICommandBase view = (ICommandBase)results[0];
			// The first result's ResultData is used as the id of the view spec to build.
			IViewSpec viewSpec = args.Context.CurrentApplication.FindObject<IViewSpec>(view.ResultData, args.Context);
			if (currentRun == null)
				currentRun = (IRunResultComm)args.Context.GetObject("CurrentRun");
			if (viewSpec == null)
				return;

			if (args.Data.ContainsKey("OriginatingPositionX"))
			{
				// Both positions must be boxed doubles, and Y is read whenever X is present. A
				// value of 120.7 becomes 120, because the cast to int truncates.
				viewSpec.LeftPosition = (int)(double)args.Data["OriginatingPositionX"];
				viewSpec.TopPosition = (int)(double)args.Data["OriginatingPositionY"];
			}

			args.Context.AddObjectItem("ViewSpecObjectId", target);
			args.Context.AddObjectItem("ViewSpecContainer", viewSpec);
			args.Context.AddObjectItem("TaskActions", currentRun);
			foreach (ICommandBase task in currentRun.GetCommChildren<ICommandBase>(false))
			{
				args.Context.AddObjectItem("CurrentTask", task);

				// The previous CacheKey is saved, or "Auto Direct" when there is none, and the
				// task's own key is visible only while the systems play.
				string cacheKey = "Auto Direct";
				if (args.Context.HasDataItem("CacheKey"))
					cacheKey = (string)args.Context.GetDataItem("CacheKey");
				args.Context.AddDataItem("CacheKey", task.GetCacheKey(args.Context));

				foreach (ViewSpecBuilderActionSystem system in systems)
				{
					if (!system.IsContainerViewSpec)
						system.Play(viewSpec, args.Context);
				}

				args.Context.RemoveDataItem("CacheKey");
				// The saved key is put back. An empty saved key is not restored, so CacheKey is
				// left removed.
				if (!string.IsNullOrEmpty(cacheKey))
					args.Context.AddDataItem("CacheKey", cacheKey);
			}

			// These calls run in this fixed order on the built view spec, and only Activate is
			// passed false.
			viewSpec.BuildSpec(args.Context, true);
			viewSpec.InitializeSpec(args.Context, true);
			viewSpec.UpdateSpec(args.Context, true);
			viewSpec.Rebuild(args.Context, true);
			viewSpec.InitializeControl(args.Context, true);
			viewSpec.Reset(args.Context, true);
			viewSpec.RefreshValues(args.Context, true);
			viewSpec.PerformLayout(args.Context, true);
			viewSpec.Activate(args.Context, false);
		}
	}
}

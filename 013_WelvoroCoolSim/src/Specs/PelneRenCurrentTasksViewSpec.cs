using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Specs;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.ExecutionContainers;
using Welvoro.CoolSim.Extensions;

namespace Welvoro.CoolSim.Specs
{
	/// <summary>
	/// The Tasks panel: one button for each task ("Edit ...", "Remove ...") that the application's
	/// "GeometryTasks" system passes for the selected objects, found by object type as
	/// CoolSimGraphicsComm.OpenEditor finds the editor.
	/// </summary>
	public class PelneRenCurrentTasksViewSpec : CoolSimCurrentTasksViewSpec
	{
		// The selected object GUIDs the buttons were made for, and each button's task and object.
		private string m_shownFor = string.Empty;
		private Dictionary<string, KeyValuePair<ActionGuiCommand, string>> m_tasks = new Dictionary<string, KeyValuePair<ActionGuiCommand, string>>();

		public override void RegenerateTaskList(ICommContext context)
		{
			IGeometryDocument doc = context.CurrentApplication.Session.CurrentContext.CurrentRootDocument as IGeometryDocument;
			GraphicsObjectActionSystem geomSys = ((CommBase)context.CurrentApplication).GetChildByName("GeometryTasks") as GraphicsObjectActionSystem;
			if (doc == null || geomSys == null)
				return;

			List<IGeometryComm> selected = new List<IGeometryComm>();
			string shownFor = string.Empty;
			// A new project has no selection list until something is first selected.
			foreach (ISelectionComm item in doc.GetSelection("Graphics", true, context)?.GetCommChildren<ISelectionComm>(false) ?? new List<ISelectionComm>())
			{
				IGeometryComm geom = doc.FindObject<IGeometryComm>(item.DataPath, context);
				if (geom != null)
				{
					selected.Add(geom);
					shownFor += geom.GUID + ",";
				}
			}
			// The list is rebuilt only when the selection changed.
			if (shownFor == m_shownFor)
				return;
			m_shownFor = shownFor;

			foreach (ButtonViewSpec old in GetCommChildren<ButtonViewSpec>(false))
			{
				if (old.ControlProxy != null && old.ControlProxy.RawControl is System.Windows.Forms.Control)
					((System.Windows.Forms.Control)old.ControlProxy.RawControl).Dispose();
				Remove(old);
			}
			m_tasks.Clear();

			foreach (IGeometryComm geom in selected)
			{
				// All IBlock types except "PDU" share the single "IBlock" task container.
				string geomType = (geom is IBlock && geom.Type != "PDU") ? "IBlock" : geom.Type;
				GraphicsObjectExecutionContainer container = ((ContainerComm)geomSys)[geomType] as GraphicsObjectExecutionContainer;
				if (container == null)
					continue;
				foreach (ActionGuiCommand task in container.PassedActions.GetCommChildren<ActionGuiCommand>(false))
				{
					ButtonViewSpec button = new ButtonViewSpec();
					button.Name = task.Name + " " + geom.Name;
					button.Label = (task.FriendlyLabel ?? task.Name).Replace("$(ObjectName)", geom.Name);
					button.BuddyId = this.GUID;
					button.Dock = AlignmentTypes.DockTop;
					Add(button);
					m_tasks[button.GUID] = new KeyValuePair<ActionGuiCommand, string>(task, geom.GUID);
					if (ControlProxy != null)
						button.RedoAll(context, false);
				}
			}
		}

		public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
		{
			ButtonViewSpec button = sender as ButtonViewSpec;
			if (args.CommandName == "Pressed" && button != null && button.BuddyId == this.GUID && m_tasks.ContainsKey(button.GUID))
			{
				// The task runs on its object, as OpenEditor points the editor action at it.
				KeyValuePair<ActionGuiCommand, string> task = m_tasks[button.GUID];
				task.Key.DataPath = task.Value;
				task.Key.Run(this, args);
				return;
			}
			base.HandleCommandEvent(sender, args);
		}
	}
}

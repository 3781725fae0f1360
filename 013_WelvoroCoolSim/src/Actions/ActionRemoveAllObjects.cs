/*
 * Asks the user, in a screen-centered Yes/No dialog, whether to remove every object of the
 * target's type in the model. The target and the view spec are resolved from the ids handed to
 * doAction. RemovedTypes and RecurseChildren are exposed as text and boolean state properties. The
 * action matches only the command name "ActionRemoveAllObjects", even though its command key is
 * "RemoveCoolSimObjects".
 */
using System;
using Welvoro.Comm;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Singletons;
using Welvoro.Comm.Gui.ViewSpecs;
using System.ComponentModel;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Specs;

namespace Welvoro.CoolSim.Actions
{
	public class ActionRemoveAllObjects : ActionEditorBase
	{
		string m_removeTypes;
		bool m_recurseChildren;

		[StateProperty(FieldTypes.Text)]
		[Category("ActionRemoveAllObjects"), Description(".")]
		public virtual string RemovedTypes
		{
			get { return m_removeTypes; }
			set { m_removeTypes = value; }
		}

		[StateProperty(FieldTypes.Boolean)]
		[Category("ActionRemoveAllObjects"), Description(".")]
		public virtual bool RecurseChildren
		{
			get { return m_recurseChildren; }
			set { m_recurseChildren = value; }
		}

		public ActionRemoveAllObjects()
		{
			// ActionRemoveObjects registers the same key, so IsMatch is what tells the two apart.
			m_commandKey = "RemoveCoolSimObjects";
		}

		public override bool IsMatch(CommandEventArgs args)
		{
			// This is an exact, case-sensitive string comparison on the command name.
			if (args.CommandName == "ActionRemoveAllObjects")
				return true;

			return false;
		}

		protected override void doAction(string objectId, string viewSpecId, ICommBase caller, CommandEventArgs args)
		{
			var targetObject = FindObject<ICommBase>(objectId, args.Context);
			var showingObject = FindObject<IViewSpec>(viewSpecId, args.Context);
			// The target's Type is put into the question, giving for example "Remove every RackRow
			// in the model?". targetObject must resolve, or reading Type throws.
			IStandardFormView dialog = GuiSpecManager.Instance.GetNewMessageDialog("Remove every " + targetObject.Type + " in the model?", "Confirm Remove All Objects", StandardFormType.Question, StandardFormSizeType.Medium, StandardFormPositionType.ScreenCentered, "");
			dialog.FormButtonType = StandardFormButtonType.YesNo;
			// The casts require the main application's AppSpec to be an ApplicationViewSpec and
			// the closing result to be an AtomComm<string>. ok is true only for the exact string
			// "Yes".
			bool ok = ((AtomComm<string>)((ApplicationViewSpec)args.Context.CurrentMainApplication.AppSpec).OpenDialog(dialog, args.Context)["DialogClosingResults"]).Value == "Yes";
		}
	}
}

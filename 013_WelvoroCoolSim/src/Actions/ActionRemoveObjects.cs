/*
 * Removes the target object after a screen-centered Yes/No confirmation, then raises
 * "ObjectRemoved" with the application spec as the event target. The object is taken out of its
 * parent first. A GUID-bearing object then gets recycle library snapshots, an add snapshot with
 * its geometry parent for geometry objects and a remove snapshot for all of them, and is detached
 * and closed out. Such objects must also be IDocumentComm, or the casts throw. The event data
 * always holds the parent path, type, name and GUID entries, using empty strings when a value is
 * absent.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Singletons;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Specs;

namespace Welvoro.CoolSim.Actions
{
	public class ActionRemoveObjects : ActionGuiCommand
	{
		public ActionRemoveObjects()
		{
			// This key and the IsMatch name are both "RemoveCoolSimObjects", which
			// ActionRemoveAllObjects also uses as its key.
			m_commandKey = "RemoveCoolSimObjects";
		}

		public override bool IsMatch(CommandEventArgs args)
		{
			if (args.CommandName == "RemoveCoolSimObjects")
				return true;

			return false;
		}

		protected override void doAction(string objectId, string viewSpecId, ICommBase caller, CommandEventArgs args)
		{
			var targetObject = FindObject<ICommBase>(objectId, args.Context);
			var showingObject = FindObject<IViewSpec>(viewSpecId, args.Context);
			IStandardFormView dialog = GuiSpecManager.Instance.GetNewMessageDialog("Remove \"" + targetObject.Name + "\"?", "Confirm Remove Object", StandardFormType.Question, StandardFormSizeType.Medium, StandardFormPositionType.ScreenCentered, "");
			dialog.FormButtonType = StandardFormButtonType.YesNo;
			ApplicationViewSpec appSpec = ((ApplicationViewSpec)args.Context.CurrentMainApplication.AppSpec);
			bool ok = ((AtomComm<string>)appSpec.OpenDialog(dialog, args.Context)["DialogClosingResults"]).Value == "Yes";
			if (!ok)
				return;

			IContainerComm parent = null;
			// Removal from the parent happens before any snapshot, so the snapshots see the object
			// already out of its parent.
			if (targetObject.Parent != null && targetObject.Parent != null)
				targetObject.RemoveFromParent();

			var data = new Dictionary<string, Object>();
			// parent is null at this point, so the parent entry becomes an empty string.
			if (parent != null)
				data["RemovedObjectParent"] = new GuidPath(parent).GetPathFromLastGuid();
			else
				data["RemovedObjectParent"] = (object)"";
			data["RemovedObjectType"] = targetObject.Type;
			data["RemovedObjectName"] = targetObject.Name;
			if (targetObject is IGuidComm)
			{
				data["RemovedObjectGuid"] = ((IGuidComm)targetObject).GUID;

				if (targetObject as IGeometryComm != null)
					args.Context.CurrentApplication.GetRecycleLibrary().TakeSnapShotAdd(args.Context.CurrentRootDocument, (IDocumentComm)targetObject, ((IGeometryComm)targetObject).GetGeometryParent(args.Context), true, new Dictionary<string, object>(), args.Context);

				// The remove snapshot comes before DetachObject and CloseOut, so it sees the
				// object before it is closed.
				args.Context.CurrentApplication.GetRecycleLibrary().TakeSnapShotRemove(args.Context.CurrentRootDocument, (IDocumentComm)targetObject, null, true, new Dictionary<string, object>(), args.Context);
				((IDocumentComm)targetObject).DetachObject(true, args.Context);
				((IGuidComm)targetObject).CloseOut(args.Context);

			}
			else
				data["RemovedObjectGuid"] = (object)"";
			// This event is built without buildTarget or a command mode and is aimed at the
			// application spec.
			CommandEventArgs returnResults = new CommandEventArgs("ObjectRemoved", appSpec, args.Context, data);
			RaiseEvent(this, returnResults);
		}

	}
}

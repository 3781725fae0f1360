/*
 * Removes one object after the user confirms in a Yes/No dialog placed beneath the cursor. A
 * RackRow first has its power tile updated. A document object then gets snapshots recorded in the
 * application's recycle library, and is detached and closed out. Every confirmed removal, document
 * or not, ends by raising a targeted "ObjectRemoved" event. Its data holds the object's parent
 * path, type, name and GUID, with empty strings where a value is absent.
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
using Welvoro.Comm.Gui.Singletons;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Specs;

namespace Welvoro.CoolSim.Actions
{
	public class ActionRemoveObject : ActionGuiCommand
	{
		public ActionRemoveObject()
		{
			m_commandKey = "RemoveCoolSimObject";
		}

		public override bool IsMatch(CommandEventArgs args)
		{
			if (args.CommandName == "RemoveCoolSimObject")
				return true;

			return false;
		}

		protected override void doAction(string objectId, string viewSpecId, ICommBase caller, CommandEventArgs args)
		{
			var targetObject = FindObject<ICommBase>(objectId, args.Context);
			var showingObject = FindObject<IViewSpec>(viewSpecId, args.Context);
			// The name is quoted in the prompt, for example: Remove "Row 3"?
			IStandardFormView dialog = GuiSpecManager.Instance.GetNewMessageDialog("Remove \"" + targetObject.Name + "\"?", "Confirm Remove Object", StandardFormType.Question, StandardFormSizeType.Medium, StandardFormPositionType.BeneathCursor, "");
			dialog.FormButtonType = StandardFormButtonType.YesNo;
			bool ok = ((AtomComm<string>)((ApplicationViewSpec)args.Context.CurrentMainApplication.AppSpec).OpenDialog(dialog, args.Context)["DialogClosingResults"]).Value == "Yes";
			// Any answer other than "Yes" leaves the model untouched and raises no event.
			if (!ok)
				return;


			if (targetObject.Type == "RackRow")
			{
				// The cast assumes any object reporting Type "RackRow" is a RackRow. The power
				// tile is updated before DetachObject runs below.
				RackRow rackRow = (RackRow)targetObject;
				rackRow.UpdatePowerTile(rackRow.GUID, args.Context);
			}

			IContainerComm originalParent = null;
			var removeData = new Dictionary<string, Object>();
			// originalParent is null here, so the else branch runs and the parent entry is stored
			// as an empty string.
			if (originalParent != null)
				removeData["RemovedObjectParent"] = new GuidPath(originalParent).GetPathFromLastGuid();
			else
				removeData["RemovedObjectParent"] = (object)"";
			removeData["RemovedObjectType"] = targetObject.Type;
			removeData["RemovedObjectName"] = targetObject.Name;
			if (targetObject as IDocumentComm != null)
			{
				// The GUID is read before detaching, so listeners can still identify the removed
				// object.
				removeData["RemovedObjectGuid"] = ((IDocumentComm)targetObject).GUID;
				if (targetObject as IGeometryComm != null)
				{
					IGeometryComm parent = ((IGeometryComm)targetObject).GetGeometryParent(args.Context);
					// A geometry object gets an extra snapshot that carries its geometry parent,
					// taken before the general snapshot with a null parent.
					args.Context.CurrentApplication.GetRecycleLibrary().TakeSnapShotRemove(args.Context.CurrentRootDocument, (IDocumentComm)targetObject, parent, true, new Dictionary<string, object>(), args.Context);
				}
				// Both snapshots come before DetachObject and CloseOut, so they see the object
				// still in place.
				args.Context.CurrentApplication.GetRecycleLibrary().TakeSnapShotRemove(args.Context.CurrentRootDocument, (IDocumentComm)targetObject, null, true, new Dictionary<string, object>(), args.Context);
				((IDocumentComm)targetObject).DetachObject(true, args.Context);
				targetObject.CloseOut(args.Context);

			}
			else
				removeData["RemovedObjectGuid"] = (object)"";
			// The event goes out in Targeted mode to a target built for "ObjectRemoved".
			// ActionRemoveObjects instead passes the application spec.
			CommandEventArgs removedObjectEventArgs = new CommandEventArgs("ObjectRemoved", buildTarget("ObjectRemoved", args.Context), args.Context, removeData, "", CommandMode.Targeted);
			RaiseEvent(this, removedObjectEventArgs);
		}
	}
}

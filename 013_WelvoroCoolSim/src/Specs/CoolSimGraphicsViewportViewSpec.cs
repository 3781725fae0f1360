/*
 * Drives the cooling-simulation 3D viewport: on refresh it points DataPath at the first Room it
 * can find, and it turns picks and pointer positions into targeted commands. Floor-plane hits (y =
 * 0) go to this view, its buddy and the status strip, but only when the room's axis labels change
 * from the last ones kept in two fields. Picks on racks and on tiles that can't be selected alone
 * are redirected to their geometry parent before a RequestShowTasks command is fired with a
 * duplicated context. Dynamic selection pads a picked object's bounds, with extra height for some
 * cracs and racks.
 */
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.ViewSpecs;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Gui.Interfaces;
using System;
using Welvoro.CoolSim.Comms;
using System.Collections.Generic;
using Welvoro.Comm.Base;

namespace Welvoro.CoolSim.Specs
{
	public class CoolSimGraphicsViewportViewSpec : GraphicsViewportViewSpec
	{
		/// <summary>
		/// Axis labels from the last floor hit that found a room; both stay null until that first
		/// hit.
		/// </summary>
		protected string mPreviousLabelX, mPreviousLabelZ;

		protected override void initializeSpec(ICommContext context)
		{
			base.initializeSpec(context);
		}

		/// <summary>
		/// Adds one rule to the base test: a Room is never a candidate, whatever the base decides.
		/// </summary>
		protected override bool isLikelyCandidate(IGeometryComm geom)
		{
			return base.isLikelyCandidate(geom) && !(geom is Welvoro.CoolSim.Comms.Room);
		}

		protected override void refreshValues(ICommContext context)
		{
			// The session's current root document wins and the passed context is the fallback;
			// with neither, the refresh is skipped, base refresh included.
			IRootDocumentComm rootDocument = context.CurrentApplication.Session.CurrentContext.CurrentRootDocument;
			if (rootDocument == null)
				rootDocument = context.CurrentRootDocument;

			if (rootDocument == null)
				return;

			IGuidComm target = null;

			// The first Room found becomes the target; with none here, the first root document of
			// the package is tried instead.
			List<Welvoro.CoolSim.Comms.Room> rooms = rootDocument.GetCommChildren<Comms.Room>(false);
			if (rooms.Count == 0)
			{
				// Read as the document is: from the passed context when the session has none.
				IPackageComm package = context.CurrentApplication.Session.CurrentContext.CurrentPackage ?? context.CurrentPackage;

				// An empty package leaves target null, so DataPath keeps its earlier value.
				if (package.Count > 0)
				{
					List<IRootDocumentComm> rootDocuments = package.GetCommChildren<IRootDocumentComm>(false);
					if (rootDocuments != null && rootDocuments.Count > 0)
					{
						rootDocument = rootDocuments[0];
						if (rootDocument != null)
						{
							rooms = rootDocument.GetCommChildren<Comms.Room>(false);
							if (rooms.Count > 0)
							{
								target = rooms[0];
							}
						}
					}
				}
			}
			else
			{
				target = rooms[0];
			}

			// When no Room was found anywhere, DataPath is left unchanged and the base refresh
			// still runs.
			if (target != null)
				DataPath = target.GUID;

			base.refreshValues(context);
		}

		public override void FireYZeroIntersectedEvent(double x, double z, bool fireEvent)
		{
			// Y is always stored as 0; only x and z come from the hit.
			Dictionary<string, object> data = new Dictionary<string, object>();
			data["PositionX"] = x;
			data["PositionY"] = 0;
			data["PositionZ"] = z;

			// Recipients form a comma-separated GUID list: this view, the buddy view when set,
			// then the status strip, e.g. "v1,b2,s3".
			string toGuid = GUID;
			if (!string.IsNullOrEmpty(BuddyId))
				toGuid += "," + BuddyId;
			toGuid += "," + ((IGuidComm)CurrentContext.CurrentApplication.AppSpec["Status Strip"]).GUID;

			Welvoro.Comm.Commands.CommandEventArgs args = new Welvoro.Comm.Commands.CommandEventArgs(
			  eCommandNames.YZeroIntersected.ToString(),
			  toGuid,
			  CurrentContext,
			  data,
			  "",
			  Welvoro.Comm.Commands.CommandMode.Targeted);

			// The args are built before this check, but nothing is fired when the session has no
			// root document.
			CoolSimDoc doc = (CoolSimDoc)args.Context.CurrentApplication.Session.CurrentContext.CurrentRootDocument;
			if (doc == null)
				return;

			Room room = doc.GetRoom();
			if (room != null)
			{
				string labelX = room.GetXAxisLabel((double)args.Data["PositionX"]);
				string labelZ = room.GetZAxisLabel((double)args.Data["PositionZ"]);
				// Fires only when a label changes; e.g. if x 1.2 and then x 1.4 give the same X
				// label and z gives the same Z label, the second call fires nothing.
				if (labelX != mPreviousLabelX || labelZ != mPreviousLabelZ)
					FireEvent(args, fireEvent);

				// Stored even when no event fired; without a room the previous labels stay as they
				// were.
				mPreviousLabelX = labelX;
				mPreviousLabelZ = labelZ;
			}
		}

		public override void FireShowObjectTasks(Welvoro.Comm.Gui.Interfaces.IViewSpec from,
			string guid, Welvoro.Comm.Base.CBPair<double, double> coordinates, bool fireEvent)
		{
			// An unresolved guid ends in the final warning, while a SurfacePlot is ignored with no
			// warning.
			IDocumentComm target = (IDocumentComm)Welvoro.Comm.Singletons.SearchManager.Instance.GetGuidById(guid, CurrentContext);

			if (target is Welvoro.CoolSim.Comms.SurfacePlot)
				return;

			if (target != null)
			{
				// A rack's tasks come from its geometry parent (the warning names RackRow); if
				// that can't be resolved, a warning is logged and no command is fired.
				if (target is Welvoro.CoolSim.Comms.Rack)
				{
					target = Welvoro.Comm.Singletons.SearchManager.Instance.GetGuidById<IGeometryComm>
							 (((Welvoro.Comm.Graphics.Geometry.GeometryComm)(Welvoro.CoolSim.Comms.Rack)target).GeometryParent, CurrentContext);
					if (target == null)
					{
						CurrentContext.CurrentMainApplication.GetMessageLibrary().AddWarning("Cannot Get Tasks For Rack",
							"This object \"" + guid + "\", has unknown GeometryParent, and Rack depends on RackRow.", CurrentContext);
					}
				}
				else if (target is Welvoro.CoolSim.Comms.Tile && !((Welvoro.Comm.Containers.DocumentComm)(Comms.Tile)target).CanBeSelectedIndividually) //not a Tile this can be selected individually))
				{
					// Tiles that can be selected on their own keep their own tasks; the rest defer
					// to their geometry parent, as racks do.
					string tileGeometryParent = ((Welvoro.Comm.Graphics.Geometry.GeometryComm)(Welvoro.CoolSim.Comms.Tile)target).GeometryParent;
					target = Welvoro.Comm.Singletons.SearchManager.Instance.GetGuidById<IGeometryComm>
							 (tileGeometryParent, CurrentContext);
					if (target == null)
					{
						CurrentContext.CurrentMainApplication.GetMessageLibrary().AddWarning("Cannot Get Tasks For Tile",
							"This object \"" + Name + "<" + guid + ">\", has unknown GeometryParent (" +
							tileGeometryParent +
							"), and Tile depends on TileRow.", CurrentContext);
					}
				}

				if (target != null)
				{
					// The OriginatingTarget entries describe the possibly redirected target, not
					// necessarily the object behind the picked guid.
					Dictionary<string, object> data = new Dictionary<string, object>();
					data["ViewSpecFrom"] = from.GUID;
					data["ObjectId"] = target.GUID;
					data["OriginatingPositionX"] = coordinates.First;
					data["OriginatingPositionY"] = coordinates.Second;
					data["CacheProps"] = "ObjectId,ViewSpecFrom,PositionX,PositionY"; // if command caching is enabled, these are properties of the command to cache

					data["OriginatingTargetName"] = target.Name;
					data["OriginatingTargetId"] = target.GUID;
					data["OriginatingTargetType"] = target.FullType;

					// Originating items are added to the duplicate instead of to CurrentContext,
					// and the live target and view spec travel as object items.
					ICommContext context = CurrentContext.Duplicate();
					context.AddObjectItem("OriginatingTarget", target);
					context.AddDataItem("OriginatingTargetType", target.FullType);
					context.AddDataItem("OriginatingTargetName", target.Name);
					context.AddDataItem("OriginatingPositionX", coordinates.First);
					context.AddDataItem("OriginatingPositionY", coordinates.Second);
					context.AddObjectItem("OriginatingViewSpec", from);

					// The recipient is resolved by buildTarget from the
					// Application.RequestShowTasks key and the duplicated context.
					string to = buildTarget("Application.RequestShowTasks", context);
					Welvoro.Comm.Commands.CommandEventArgs args = new Welvoro.Comm.Commands.CommandEventArgs(
					   Welvoro.Comm.Gui.Interfaces.eCommandNames.RequestShowTasks.ToString(),
					   to,
					   context,
					   data,
					   "",
					   Welvoro.Comm.Commands.CommandMode.Targeted);

					FireEvent(args, fireEvent);
				}
			}
			else
			{
				CurrentContext.CurrentMainApplication.GetMessageLibrary().AddWarning("Cannot Get Tasks For Object",
							"This path: \"" + guid + "\", cannot not found.", CurrentContext);
			}
		}

		public override void FireObjectSelectedByBoxSelection(Welvoro.Comm.Context.ICommContext context)
		{
			// The viewport is put in the context under "GraphicsViewPort" before the form is built
			// from that same context.
			context.AddDataItem("GraphicsViewPort", this);
			Welvoro.CoolSim.Forms.BoxSelection boxSelectionForm = new Forms.BoxSelection(context);
			boxSelectionForm.Load();
		}

		public override void FireObjectSelectDynamically(Welvoro.Comm.Base.CBPair<Welvoro.Comm.Graphics.Interfaces.IGeometryComm, Welvoro.Graphics.Base.Vec3<double>> geometryWithIPoint, ICommContext context)
		{
			//Bounds MinMax seran modificados para dar un poco mas de proximidad al punto indicado en el eje Z-X

			Welvoro.Comm.Base.CBTuple<Welvoro.Comm.Utils.DoubleTriple> bounds = geometryWithIPoint.First.GetBounds(context);
			// boundsEX is a padded copy of the picked geometry's bounds: 0.0762 m on each side in
			// X and Z, with 0.3048 m added on top.
			Welvoro.Comm.Base.CBTuple<Welvoro.Comm.Utils.DoubleTriple> boundsEX;
			boundsEX = new Welvoro.Comm.Base.CBTuple<Welvoro.Comm.Utils.DoubleTriple>();

			boundsEX.First.X = bounds.First.X - 0.0762; //- 3 pulgadas
			boundsEX.First.Y = bounds.Second.Y - 0.0762; //- 3 pulgadas
			boundsEX.First.Z = bounds.First.Z - 0.0762; //- 3 pulgadas

			boundsEX.Second.X = bounds.Second.X + 0.0762; //+ 3 pulgadas
			boundsEX.Second.Y = bounds.Second.Y + 0.3048; //+ 12 pulgadas
			boundsEX.Second.Z = bounds.Second.Z + 0.0762; //+ 3 pulgadas

			///Baffles < 
			if (geometryWithIPoint.First is Comms.Baffle)
			{
				// Zero X size is checked first, so a baffle with zero size in both X and Z takes
				// only the X branch.
				if (((Comms.Baffle)geometryWithIPoint.First).Size.X.Value == 0)
				{
					boundsEX.First.X = bounds.First.X - 0.0762;

					boundsEX.Second.X = bounds.Second.X + 0.0762;
				}
				else if (((Comms.Baffle)geometryWithIPoint.First).Size.Z.Value == 0)
				{
					boundsEX.First.Z = bounds.First.Z - 0.0762; //- 3 pulgadas

					boundsEX.Second.Z = bounds.Second.Z + 0.0762;
				}
			}
			///Baffles >

			///Crac <
			//si el crac tiene abierta la opcion de crac extend y lo que se esta seleccionando es en el eje Y y el limite es
			//el room entonces el limite sera el techo y no el tope del crac.
			else if (geometryWithIPoint.First is Comms.Crac)
			{
				Comms.Crac crac = (Comms.Crac)geometryWithIPoint.First;
				// The room comes from the enclosing CoolSimDoc when there is one; otherwise the
				// crac's GeometryParent is looked up and used only if it is a Room.
				IContainerComm parentDoc = GetNextCommParentByType("CoolSimDoc");
				Comms.Room roomParent = null;
				if (parentDoc is CoolSimDoc)
				{
					roomParent = ((CoolSimDoc)parentDoc).GetRoom();
				}
				else if (!string.IsNullOrEmpty(crac.GeometryParent))
				{//is pulled from a low level
					Welvoro.Comm.Graphics.Interfaces.IGeometryComm geom = Welvoro.Comm.Singletons.SearchManager.Instance
					   .GetGuidById<Welvoro.Comm.Graphics.Interfaces.IGeometryComm>(crac.GeometryParent, context);
					if (geom != null && geom is Welvoro.CoolSim.Comms.Room)
						roomParent = (Welvoro.CoolSim.Comms.Room)geom;//should be room
				}

				// Both the room's ceiling return and the crac's ceiling extension must be on to
				// stretch the top bound.
				if (roomParent != null && roomParent.CeilingReturn && crac.CeilingExtension.Value)
				{
					var roomHeight = roomParent.Size.Y.Value;
					var cracCentreY = crac.Transform.Translation.Y.Value;
					var cracHeight = crac.Size.Y.Value;
					// Adds the gap from the crac's top to the ceiling; e.g. room height 3.0, crac
					// centre 1.0 and crac height 2.0 give a crac top at 2.0, so 1.0 is added.
					boundsEX.Second.Y = boundsEX.Second.Y + roomHeight - (cracCentreY + 0.5 * cracHeight);
				}
			}
			///Crac  >

			///Rack >
			//si es un rack y el exhaust duct esta activado, el limite del shape seleccionado en el eje Y sera hasta ese punto dado
			else if (geometryWithIPoint.First is Comms.Rack)
			{
				// Only a rack whose geometry parent is a RackRow with the vertical exhaust duct on
				// gets extra height, equal to the duct height, added to its top bound.
				var geomParentRack = geometryWithIPoint.First.GetGeometryParent(context);
				if (geomParentRack is Comms.RackRow)
				{
					Comms.RackRow rackRow = (Comms.RackRow)geomParentRack;
					if (rackRow.VerticalExhaustDuct.Value)
					{
						boundsEX.Second.Y += rackRow.VerticalExhaustDuctHeight.Value;
					}
				}
			}
			///Rack <
		}
	}
}

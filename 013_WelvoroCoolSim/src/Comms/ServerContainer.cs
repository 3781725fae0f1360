/*
 * Groups ServerBase children, so servers, blanks and gaps share one container. When merging, a
 * child at the same index in the other container is handled in one of two ways. If it has a
 * different type while creating, it is replaced outright by a duplicate of this container's child.
 * Otherwise the base merge runs.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Comms
{
	public class ServerContainer : GeometryContainer
	{
		public ServerContainer()
		{
			IgnoreNamesDuringMerge = true;
		}

		public override Type GetGroupType()
		{
			return typeof(ServerBase);
		}

		protected override void mergeWithChild(string childName, bool create, bool update, ICommBase root, ICommBase comm, MergeTypes mergeType,
			List<string> excluded, List<string> required, IContainerComm recInfo, ICommContext context)
		{
			var thisChild = this[childName];
			var commContainer = comm.AsContainer;
			// Children are matched by position in the parent, and -1 stands for no local child.
			int thisChildIndex = (thisChild == null) ? -1 : thisChild.GetIndexInParent();

			var commChild = commContainer[thisChildIndex];
#region isDuplicate?
			// Replacement happens only when creating and the runtime types differ. For example, a
			// ServerBlank in the other container where this one has a Server at slot 2: the blank
			// is detached, removed and closed, and a duplicate of the Server is inserted at slot
			// 2.
			if (create && (commChild != null) && commChild.GetType() != thisChild.GetType())
			{
				
				var imposter = commChild as IGeometryComm;
				//now remove the duplicated object
				var commChildGeom = (commChild as IGeometryComm);
				// Only geometry children are detached from their geometry parent before removal.
				if (!(commChild is IGeometryComm))
				{
					//this is not a geom so no need to remove from geom parent
				}
				else
				{
					commChildGeom.RemoveFromGeometryParent(context);
				}

				commContainer.Remove(commChild);
				if (imposter != null)
				{
					imposter.CloseOut(context);
				}				

				var newChild = thisChild.Duplicate(context);
				commContainer.Add(newChild, thisChildIndex);
				// PostMergeChild finishes the replacement, and the early return skips the base
				// merge for this child.
				commContainer.PostMergeChild(this, newChild.Name, true, context);
				return;
			}
#endregion
			base.mergeWithChild(childName, create, update, root, comm, mergeType, excluded, required, recInfo, context);
		}
	}
}

/*
 * Moves the first target object into the second target. This requires at least two targets, with
 * the second being a container; otherwise nothing happens. The first target is detached from a
 * container parent before it is added to the second target.
 */
using System.Collections.Generic;

using Welvoro.Comm.Base;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Expressions;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Guids;

namespace Welvoro.Comm.Commands
{
    public class MoveObjectCommand : ModelCommand
    {
        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            List<ICommBase> targets = this.GetTargets(args.Context);
            if (targets.Count >= 2 && targets[1] is IContainerComm)
            {
                if (targets[0].Parent != null && targets[0].Parent is IContainerComm)
                {
                    targets[0].RemoveFromParent();
                }
                int index = -1;
                ((IContainerComm)targets[1]).Add(targets[0], index);
            }
        }
    }
}

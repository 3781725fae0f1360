/*
 * Removes the target from its parent only when GetTargets returns exactly one object and it is a
 * container. No targets, several targets or a non-container leave the model unchanged.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Utils;
using System.Collections.Generic;

namespace Welvoro.Comm.Commands
{
	public class RemoveObjectCommand : ModelCommand
	{

		#region Constructor

		public RemoveObjectCommand()
		{
			CommandKey = "RemoveObject";
		}

		#endregion

		#region Methods

		#region Run

		protected override void run(ICommBase sender, CommandEventArgs args)
		{
			List<ICommBase> targets = GetTargets(args.Context);

			if (targets.Count == 1 && targets[0] is IContainerComm)
			{
				targets[0].RemoveFromParent();
			}

		}
		#endregion
		#endregion

	}
}

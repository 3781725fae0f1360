/*
 * Declares a model command with a private constructor and an empty run, so it sets no command key
 * and does no work.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Commands
{
	public class RemovePropertyChanged : ModelCommand
	{
		#region Constructor
		private RemovePropertyChanged()
		{
		}
		

		#endregion

		#region Methods

		#region Run
		protected override void run(ICommBase sender, CommandEventArgs args)
		{
		}
		#endregion

		#endregion
	
	}
}

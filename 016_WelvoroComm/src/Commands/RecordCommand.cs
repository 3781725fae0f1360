/*
 * Declares the model command registered under "RecordCommand" with TargetPaths as its data
 * argument. Its run override has no statements, so invoking it changes nothing.
 */
using System.Windows.Forms;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;

using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Commands
{
	public class RecordCommand : ModelCommand
	{
		#region Constructor

		public RecordCommand()
		{
			CommandKey = "RecordCommand";
            m_dataArgPropertyNames = "TargetPaths";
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

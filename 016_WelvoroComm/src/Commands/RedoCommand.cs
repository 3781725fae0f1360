/*
 * Redoes by asking the application's recycle library to reapply a snapshot through RedoSnapShot.
 * HasPerformedUndo reports whether that call returned normally.
 */
using System.Windows.Forms;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;

using Welvoro.Comm.Utils;
using System.ComponentModel;

namespace Welvoro.Comm.Commands
{
	public class RedoCommand : ModelCommand
	{
		/// <summary>
		/// Cleared before RedoSnapShot and set only after it returns, so an exception leaves it
		/// false.
		/// </summary>
		bool m_hasPerformedUndo = false;
		bool m_isBeingHandled = false;

		[StateProperty(FieldTypes.Text), Category("RedoCommand"),Description("The type to base data on.")]
		public bool HasPerformedUndo
		{
			get
			{
				return m_hasPerformedUndo;
			}
			set
			{
				m_hasPerformedUndo = value;
			}
		}
		
		#region Constructor

		public RedoCommand()
		{
			CommandKey = "RedoCommand";
            m_dataArgPropertyNames = "TargetPaths";
		}
		
		#endregion

		#region Methods

		#region Run

		protected override void run(ICommBase sender, CommandEventArgs args)
		{
			
			// Guards against re-entry when the redo itself raises this command again; the flag is
			// reset even if RedoSnapShot throws, so later redos still run.
			if (!m_isBeingHandled)
			{
				m_isBeingHandled = true;
				try
				{
					// Listeners reading the flag while RedoSnapShot runs see false.
					HasPerformedUndo = false;
					args.Context.CurrentApplication.GetRecycleLibrary().RedoSnapShot(args.Context);
					HasPerformedUndo = true;
				}
				finally
				{
					m_isBeingHandled = false;
				}
			}
		}
		

		#endregion



		#endregion
	}
}

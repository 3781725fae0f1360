/*
 * Gives GuiSpec a Play that records the call and makes this spec the context's current node and
 * its "ViewSpec" item. It then runs the play hook and, when recurse is true, plays its direct
 * GuiSpec children depth first.
 */
using System;
using System.Collections;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Specs
{
	public class SimpleGuiSpec : GuiSpec
	{

		#region Other specs and presentation methods

		public override void Play(ICommContext context, bool recurse)
		{
			m_methodsRun.Add("Play");
			try
			{
				context.CurrentNode = this;
				context.AddObjectItem("ViewSpec", this);
				play(context);
				
				if (!recurse)
					return;
				
				// Children are copied to an array first, so the loop walks a fixed snapshot.
				IGuiSpec[] spec = this.GetCommChildren<IGuiSpec>(false).ToArray();
				foreach (IGuiSpec comm in spec)
				{					
					comm.Play(context, recurse);
				}
			}
			catch (Exception ex)
			{
				// An exception from this spec or any child it plays is reported to the
				// application's message library instead of propagating. The exception also stops
				// the children not yet played.
				context.CurrentApplication.GetMessageLibrary().AddException(ex, "Play", context);
			}
		}
		
		protected virtual void play(ICommContext context)
		{

		}
		#endregion

		#region IEnumerable

		public new IEnumerator GetEnumerator()
		{
			return base.GetEnumerator();
		}

		#endregion

		public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
		{
			base.HandleCommandEvent(sender, args);
		}
	}
}

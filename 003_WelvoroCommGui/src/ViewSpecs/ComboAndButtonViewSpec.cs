/*
 * Choice view shown as a combo box with a button and created 30 units high. A "Checked" command
 * sent by itself activates it without recursion, and the base handler takes every other command.
 */
using Welvoro.Comm.Specs;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;

namespace Welvoro.Comm.Gui.ViewSpecs
{
	public class ComboAndButtonViewSpec : ChoiceViewSpec
	{
		public ComboAndButtonViewSpec()
			: base()
		{
			m_type = ControlTypes.ComboAndButton;
			this.Height = 30;
		}

		public override void HandleCommandEvent(Base.ICommBase sender, CommandEventArgs args)
		{
			if (args.CommandName == "Checked" && sender == this)
			{
                // Activation happens only when the control proxy implements IValue; otherwise the
                // Checked command is dropped.
                if (this.ControlProxy is IValue)
                {
                    // activate next
                    Activate(args.Context, false);
                }

			}
			else
			{
				base.HandleCommandEvent(sender, args);
			}
		}

		/// <summary>
		/// Returns true and does no other work.
		/// </summary>
		protected override bool activate(ICommContext context)
		{
			return true;
		}
	}

}

using System.Drawing;
using System.Windows.Forms;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.CoolSim.Forms.Controllers;

namespace Welvoro.CoolSim.Forms.Views
{
    /// <summary>
    /// The ceiling leakage dialog of the room editor. Its model hands over no values and takes
    /// none, so the dialog only opens and closes.
    /// </summary>
    public class CeilingLeakageView : ViewBase
    {
        public CeilingLeakageView(ICommContext context)
            : base(context)
        {
            Button closeButton = new Button() { Text = "Close", DialogResult = DialogResult.OK, Location = new Point(197, 60), Size = new Size(75, 23) };
            Controls.Add(closeButton);
            AcceptButton = closeButton;
            CancelButton = closeButton;
            ClientSize = new Size(284, 95);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ShowInTaskbar = false;
            Name = "CeilingLeakageView";
            Text = "Ceiling Leakage";
        }

        public override void HandleCommandEvent(IModel sender, CommandEventArgs args)
        {
            if (args.CommandName == "UpdateAndShowDialog")
            {
                ShowDialog();
            }
        }
    }
}

/*
 * An empty 284 by 261 form titled ViewCanvas. It derives from Form directly rather than ViewBase,
 * so it has no context, command handling or change events.
 */
namespace Welvoro.CoolSim.Forms.Views
{
    using System.ComponentModel;
    using System.Windows.Forms;

	using Welvoro.Comm.Commands;
	using Welvoro.Comm.Context;
	using Welvoro.CoolSim.Forms.Controllers;

    public class ViewCanvas : Form
    {
        private System.ComponentModel.IContainer components = null;
        public ViewCanvas()
        {
            InitializeComponent();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        private void InitializeComponent()
        {
            this.SuspendLayout();
            // 
            // ViewCanvas
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(284, 261);
            this.Name = "ViewCanvas";
            this.Text = "ViewCanvas";
            this.ResumeLayout(false);

        }
    }
}

using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using WeifenLuo.WinFormsUI.Docking;

namespace Welvoro.Comm.Gui.Forms
{
	/// <summary>
	/// Main window for the docking layout. InitializeComponent makes it an MDI container, so child
	/// forms can be hosted in its client area.
	/// </summary>
	public class DockableMainForm : System.Windows.Forms.Form
	{
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components;

		public DockableMainForm()
		{
			InitializeComponent();
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if(disposing)
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		/// 

		private void InitializeComponent()
		{
			this.SuspendLayout();
			// 
			// DockableMainForm
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(724, 401);
			this.IsMdiContainer = true;
			this.Name = "DockableMainForm";
			this.Text = "DockableMainForm";
			this.ResumeLayout(false);

		}
		#endregion
	}
}

using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using Welvoro.Comm.Gui.Interfaces;
using WeifenLuo.WinFormsUI.Docking;

namespace Welvoro.Comm.Gui.Forms
{
	/// <summary>
	/// Starts minimized and fully transparent, and refuses to become visible until InitForm is
	/// called. The docking layout can therefore be built before anything is drawn.
	/// </summary>
	public class DockableForm : DockContent, IWindowUpdate
	{
		static int m_visibleChangedCount = 0;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components;

		[DllImport("user32", CharSet=System.Runtime.InteropServices.CharSet.Auto)]
		private static extern IntPtr SendMessage(IntPtr hWnd, int msg, int wParam, IntPtr lParam);
		private const int WM_SETREDRAW = 0x000B; 
		private const int WM_USER = 0x0400; 
		private const int EM_GETEVENTMASK = (WM_USER + 59); 
		private const int EM_SETEVENTMASK = (WM_USER + 69); 
		private IntPtr eventMask = new IntPtr(0); 

		private bool m_isStoppedUpdating;
		
		public DockableForm()
		{
			// make invisible but do not hide - the file will be opened visible.
			// this causes autohide icon to exist (it does not if you call hide).
			this.WindowState = FormWindowState.Minimized;
			this.Opacity = 0; 

			mShowAllowed = false;
			InitializeComponent();
			
			this.Load += new System.EventHandler(this.DockingDialog_Load);
			this.DockStateChanged +=new EventHandler(DockableForm_DockStateChanged);
			// With HideOnClose, closing the content hides it instead of disposing it, so the same
			// instance can be shown again.
			this.HideOnClose = true;
		}

		void Pane_IsActiveDocumentPaneChanged(object sender, EventArgs e)
		{
			
		}

		void Pane_IsActivatedChanged(object sender, EventArgs e)
		{
			
		}
		private void DockableForm_VisibleChanged(object sender, EventArgs e)
		{
			m_visibleChangedCount++;
		}


		private void DockableForm_DockStateChanged(object sender, EventArgs e)
		{
		}
		private bool mShowAllowed;
		private bool mSetOpacityFirstView;

		/// <summary>
		/// Every visibility change passes through here. Until InitForm sets mShowAllowed, a request
		/// to show is turned into a hide.
		/// </summary>
		protected override void SetVisibleCore(bool value)
		{
			if(mSetOpacityFirstView)
				mSetOpacityFirstView = false; // now it is unnecessary
			if(!mShowAllowed)
				value = false;
				
			base.SetVisibleCore(value);
		}
		
		
		// called from app *after* window is built
		public void InitForm()
		{
			// This lets later Show calls through but leaves Opacity at the 0 set in the
			// constructor.
			m_isStoppedUpdating=false;
			mShowAllowed = true;
			mSetOpacityFirstView = true;
		}
		
		private void DockingDialog_Load(object sender, System.EventArgs e)
		{

			// Pane is read in Load rather than in the constructor because it is null until the
			// content has been placed in a dock pane.
			this.Pane.IsActivatedChanged +=new EventHandler(Pane_IsActivatedChanged);
			this.Pane.IsActiveDocumentPaneChanged += new EventHandler(Pane_IsActiveDocumentPaneChanged);
		}

		
		
		
		private const int GWL_EXSTYLE = -20;
		private const int WS_EX_TOOLWINDOW = 0x00000080;
		private const int WS_EX_APPWINDOW = 0x00040000;
			 

		protected override void OnDockStateChanged(EventArgs e)
		{
			base.OnDockStateChanged (e);
		}

		public void PrepareToClose()
		{
			// plugwindow does not implement window update but this
			// is interface.
			this.Opacity = 0;
			// Opacity is zeroed before hiding so the window does not visibly flash as it goes.
			this.Hide();
			StopUpdates();
		} 

        /// <summary>
        /// Returns true if updates were already stopped, and false if this call stopped them.
        /// Calling it repeatedly is harmless.
        /// </summary>
        public bool StopUpdates()
        {
            if (m_isStoppedUpdating)
            {
                return true;
            }
            m_isStoppedUpdating = true;
            return false;
        }

		public void BeginUpdates()
		{
			m_isStoppedUpdating=false;

			// If the form was docked in the floating window and then docked back 
			// into the main view with and12 docking set up, the floating window 
			// remains as an empty window/task. Apparently it is not removed 
			// automatically or by hiding the form - it leaves a blank window. 
			this.Dock = DockStyle.None;
			// Lays out now so that clearing Dock takes effect immediately.
			this.PerformLayout();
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
			// DockableForm
			// 
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
			this.ClientSize = new System.Drawing.Size(534, 598);
			this.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.Name = "DockableForm";
			this.Text = "DockableForm";
			this.ResumeLayout();

		}
		#endregion
	}
}

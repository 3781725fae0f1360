using System;
using System.Drawing;
using System.Windows.Forms;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.UtilityControls;

namespace Welvoro.Comm.Gui.Forms
{
	/// <summary>
	/// Base form that stays transparent, and turns requests to show into hides, until
	/// LayoutCompleted runs. The exception is a form constructed with startVisible true.
	/// </summary>
	public class ExtendedForm : System.Windows.Forms.Form
	{
        private bool mShowAllowed;
        private const int GWL_EXSTYLE = -20;
        private const int WS_EX_TOOLWINDOW = 0x00000080;
        private const int WS_EX_APPWINDOW = 0x00040000;

        [System.Runtime.InteropServices.DllImport("user32.dll")]
        public static extern Int32 SetWindowLong(IntPtr window, int index, Int32 value);
        [System.Runtime.InteropServices.DllImport("user32.dll")]
        public static extern Int32 GetWindowLong(IntPtr window, int index);

		[System.Runtime.InteropServices.DllImport("user32", CharSet=System.Runtime.InteropServices.CharSet.Auto)]
        private static extern IntPtr SendMessage(IntPtr hWnd, int msg, int wParam, IntPtr lParam);
        private const int WM_SETREDRAW = 0x000B;
        private const int WM_USER = 0x0400;
        private const int EM_GETEVENTMASK = (WM_USER + 59);
        private const int EM_SETEVENTMASK = (WM_USER + 69);
        private double origOpacity = 1;
        private IntPtr eventMask = new IntPtr(0);


        private bool m_isStoppedUpdating;
		private Size m_defaultSize = new Size(700, 500);
		protected override Size DefaultSize
		{
			get 
			{
				return m_defaultSize;
			}
		}

        public ExtendedForm()
            : this(false, false)
		{ }

        public ExtendedForm(bool startVisible, bool startMinimize)
		{
            // suppress this because it causes the sim to loose to app
            // when using focus stealing prevention.
            // manage - on open put form to top
            this.ShowInTaskbar = false;

            this.SetStyle(ControlStyles.DoubleBuffer, true);
            if (startMinimize)
            {
                this.WindowState = FormWindowState.Minimized;
            }
            if (!startVisible)
            {
                // Opacity 0 keeps the pixels hidden even while the window counts as shown.
                this.Opacity = 0; 
            }

            InitializeComponent();

            // This is set after InitializeComponent. While it is false, SetVisibleCore forces
            // every show to a hide.
            mShowAllowed = startVisible;
		}

		protected override void OnVisibleChanged(EventArgs e)
		{
			// Mono's ShowDialog disables every open form, this one too once a layout pass before
			// it has shown it (StandardForm.ShowModal, the modal editor dialog); a modal dialog is
			// enabled again as it shows.
			if (Visible && Modal && !Enabled) Enabled = true;
			base.OnVisibleChanged(e);
		}

		//  Per form application of theme.  Child components (TabControl etc.)
		//  inherit the form's font, so resizing here handles everything.
		protected override void OnLoad(EventArgs e)
		{
			// The theme is applied before base.OnLoad raises Load, so Load handlers already see
			// the themed font.
			DaylightTheme.Apply(this);
			base.OnLoad(e);
		}

		public void SetDefault(Size defaultSize)
		{
			m_defaultSize=defaultSize;
		}
		
		protected override void SetVisibleCore(bool value)
		{
            try
            {
                // Visibility changes made while the form is being disposed are ignored.
                if (!this.Disposing)
                {
                    if (!mShowAllowed)
                        value = false;

                    // The base call is skipped when the requested visibility already matches the
                    // current one.
                    if (value != this.Visible)
                        base.SetVisibleCore(value);
                }
            }
            catch (System.ObjectDisposedException e)
            {
                // The form can already be torn down here; the exception is logged to the console
                // and not rethrown.
                System.Console.WriteLine("Caught: ExtendedForm.cs::SetVisibleCore {0}",
                    e.Message);
			}

		}

        // called from app *after* window is built
		public virtual void InitForm()
        {
            InitForm(true);
        }
        public virtual void InitForm(bool isVis)
		{
			m_isStoppedUpdating=false;
            // Opacity is captured, unless it is already 0, before it may be zeroed below.
            // LayoutCompleted(true) restores the captured value.
            if (this.Opacity > 0)
                origOpacity = this.Opacity;
            if (!isVis)
            {
                this.Opacity = 0;
            }
            mShowAllowed = isVis;
            // Stopping updates also hides the taskbar button until BeginUpdates runs.
            StopUpdates();
        }

		// called when layout is complete to allow drawing to show at the end only.
		public virtual void LayoutCompleted()
		{
            LayoutCompleted(true);
        }

        public virtual void LayoutCompleted(bool restoreOpacity)
        {
            mShowAllowed = true;
            BeginUpdates();
            if (restoreOpacity)
            {
                // With restoreOpacity false the form keeps its current opacity, which may be 0.
                this.Opacity = origOpacity;
            }
		}

		public void PrepareToClose()
		{
			// plugwindow does not implement window update but this
			// is interface.
			Opacity = 0;
			Hide();
			StopUpdates();
		} 
		/// <summary>
		/// Only the first call saves ShowInTaskbar. A repeated call therefore cannot overwrite the
		/// saved value with the false it set.
		/// </summary>
		public bool StopUpdates()
		{
			if(m_isStoppedUpdating)
				return true;

            m_origShowInTaskbar = ShowInTaskbar;
            ShowInTaskbar = false;
			m_isStoppedUpdating=true;
			return false;
		}


        bool m_origShowInTaskbar;


		public void BeginUpdates()
		{
			m_isStoppedUpdating=false;
			// If the form was docked in the floating window and then done back into the main view with and12 docking set up,
			// the floating window remains as an empty window/task. Apparently it is not removed automatically or 
			// by hiding the form - it leaves a blank window.
			this.Dock = DockStyle.None;
            // This restores the value saved by the first StopUpdates. If StopUpdates never ran,
            // m_origShowInTaskbar is still false.
            ShowInTaskbar = m_origShowInTaskbar;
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

		private System.ComponentModel.IContainer components;

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			// 
			// ExtendedForm
			// 
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Text = "ExtendedForm";
		}
		#endregion
	}
}

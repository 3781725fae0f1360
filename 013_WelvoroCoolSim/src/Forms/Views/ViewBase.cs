namespace Welvoro.CoolSim.Forms.Views
{
    using System;
    using System.Windows.Forms;
    using Welvoro.Comm.Context;
	using Welvoro.CoolSim.Forms.Controllers;
    using Welvoro.Comm.Commands;
    using System.Collections.Generic;

    #region ViewBase

    /// <summary>
    /// The base class for all view components
    /// </summary>
    public class ViewBase : Form, IView 
    {
        #region Properties

        /// <summary>
        /// Gets and sets the Context
        /// </summary>
        protected internal ICommContext Context { get; set; }

        #endregion

        #region Events

        /// <summary>
        /// The delegate for the OnViewPropertyChangeHandler event
        /// </summary>
		public event ViewPropertyChangeHandler OnViewPropertyChange;

        /// <summary>
        /// The delegate for the OnViewClosedHandler event
        /// </summary>
        public event ViewClosedHandler OnViewClosed;

        #endregion

        #region C'tor

        /// <summary>
        /// Private parameterless c'tor
        /// </summary>
        private ViewBase()
        {
        }

        /// <summary>
        /// The c'tor
        /// </summary>
        /// <param name="context">Provides the context containing this View</param>
        public ViewBase(ICommContext context)
        {
            // Stored even when null. CreateCommandEventArgs passes it on as is.
            this.Context = context;

            if (context != null)
            {
                // CurrentMainApplication is dereferenced without a null check, so a context
                // lacking it throws here.
                if (context.CurrentMainApplication.AppSpec is Welvoro.Comm.Gui.Interfaces.IViewSpec appSpec)
                {
                    if (appSpec.ControlProxy != null)
                    {
                        // Owning the application's main form keeps this view above it and ties its
                        // minimising and closing to that form. The cast throws if RawControl is
                        // not a Form.
                        Owner = (Form)appSpec.ControlProxy.RawControl;   // this is a form passed from the App
                    }
                }
            }


            // Every close, whatever its cause, is reported through OnViewClosed.
            this.FormClosed += new FormClosedEventHandler(ViewBase_Closed);

        }

        #endregion C'tor

        /// <summary>
        /// Passed to the dialog placement when this view is loaded; false by default.
        /// </summary>
        protected virtual bool OpensBeside { get { return false; } }

        /// <summary>
        /// The designer sets the client size before ControlBox = false and Text; Mono keeps the
        /// client size from before the caption came and scales the window on those borders, which
        /// left the views' bottom rows (their OK, Apply, Close) outside it. The client size is set
        /// again on the borders the view now has before it is scaled.
        /// </summary>
        protected override void ScaleControl(System.Drawing.SizeF factor, BoundsSpecified specified)
        {
            ClientSize = ClientSize;
            base.ScaleControl(factor, specified);
        }

        /// <summary>
        /// Applies the daylight theme and places the form on screen: a form with a
        /// manual start position is kept on screen, any other is placed by the
        /// dialog placement.
        /// </summary>
        protected override void OnLoad(EventArgs e)
        {
            Welvoro.Comm.Gui.UtilityControls.DaylightTheme.Apply(this);
            base.OnLoad(e);

            // Placement applies only to top-level windows in normal state. Minimised, maximised or
            // embedded forms keep their position.
            if (TopLevel && WindowState == FormWindowState.Normal)
            {
                if (StartPosition == FormStartPosition.Manual)
                {
                    Welvoro.Comm.Gui.UtilityControls.DialogPlacement.KeepOnScreen(this);
                }
                else
                {
                    Welvoro.Comm.Gui.UtilityControls.DialogPlacement.Place(this, OpensBeside);
                }
            }
        }

        /// <summary>
        /// Handles the Closed event for the ViewBase-derived class
        /// </summary>
        /// <param name="sender">The object that sent this event (i.e. the derived object being closed)</param>
        /// <param name="e">The arguments associated with the event</param>
        private void ViewBase_Closed(object sender, FormClosedEventArgs e)
        {
            // Throws NullReferenceException if no handler is subscribed to OnViewClosed.
            this.OnViewClosed();        // Call the client handler to tell the client that the view was closed.
        }

        /// <summary>
        /// Handles the clients Command from the controller
        /// 
        /// A derived class must override this function to handle commands and it must override
        /// IModel's HandleCommandEvent function to fire the event to its views
        /// 
        /// A derived class can also define specific event handlers for the CommandEvents it fires
        /// without using this function or IModel's.
        /// </summary>
        /// <param name="sender">The sender of this event or null see remarks</param>
        /// <param name="args">The controller assembled args for this command</param>
        public virtual void HandleCommandEvent(IModel sender, CommandEventArgs args)
        {
            // Override
        }

        /// <summary>
        /// Creates and initializes a CommandEventArgs to the values passed
        /// </summary>
        /// <param name="command">The name of the command to issue</param>
        /// <param name="data">The data parameters for the command</param>
        /// <returns>The initialized CommandEventArgs ready to FireCommandEvent</returns>
        protected CommandEventArgs CreateCommandEventArgs(string command, Dictionary<string, object> data)
        {
            // The second argument is always an empty string here.
            CommandEventArgs cea = new CommandEventArgs(command, "", this.Context, data);

            return cea;
        }

        /// <summary>
        /// Issues the OnViewPropertyChange with the passed data from the derived class
        /// </summary>
        /// <param name="sender">The derived class that is "sending" this event</param>
        /// <param name="args">The arguments to pass to the OnViewPropertyChange</param>
        protected void FireViewPropertyChanged(IView sender, CommandEventArgs args)
        {
            // A change raised with no controller attached (a focused box's LostFocus while the
            // closed window has already detached it) goes nowhere.
            this.OnViewPropertyChange?.Invoke(sender, args);
        }

        /// <summary>
        /// Replace special characters including spaces by "_"
        /// </summary>
        public static string paraAllignedName(string name)
        {
            // Example: "Fan #1 (A)" becomes "Fan__1__A_". Each character is replaced with its own
            // underscore, and runs are not collapsed.
            string[] aSpecialCharsarray = { " ", "`", ",", ".", "{", "}", "/", "!", "\\", "<", ">", "@", "#", "$", "%", "^", "&", "*", "'", "\"", ";", "(", ")", ":", "|", "[", "]", "?", "+", "=", "-" };

            for (int i = 0; i < aSpecialCharsarray.Length; i++)
            {
                if (name.Contains(aSpecialCharsarray[i]))
                {
                    name = name.Replace(aSpecialCharsarray[i], "_");
                }
            }

            return name;
        }
        // <summary>
        // This method is required by the Windows Form Designer.
        // Do not modify the contents of this method with the code editor.
        // </summary>
        private void InitializeComponent()
        {
            this.SuspendLayout();
            // 
            // ViewBase
            // 
            this.ClientSize = new System.Drawing.Size(284, 261);
            this.Name = "ViewBase";
            this.ResumeLayout(false);
        }
    }
    #endregion ViewBase
}

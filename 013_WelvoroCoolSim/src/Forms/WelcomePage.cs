using Welvoro.Comm;
using Welvoro.CoolSim.Forms.Models;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.CoolSim.Forms.Views;
using Welvoro.Comm.Context;

namespace Welvoro.CoolSim.Forms
{
    /// <summary>
    /// The Facade class for Welcome box. It comprises of the Model and View managers...
    /// </summary>
    public class WelcomePage
    {
        #region public properties
        /// <summary>
        /// Model for the WelcomeBox..
        /// </summary>
        public WelcomeBoxModel Model { get; set; }
        /// <summary>
        /// View for the WelcomeBox..
        /// </summary>
        public WelcomeBox View { get; set; } 
        #endregion

        /// <summary>
        /// The Only Constructor. Creates the Model and View. Sets the dependencies and then attaches the Controller with Model and Views...
        /// </summary>
        /// <param name="context">The Context this Dialog Box is being launched in..</param>
        public WelcomePage(ICommContext context)
        {
            this.Model = new WelcomeBoxModel(context);
            // The view is the WelcomeBox itself and needs the same context as the model.
            this.View = new WelcomeBox(context);

            // Must come before Load, since the model's first events need the view attached.
            new Controller(this.Model, this.View).AttachEvents();
        }

        /// <summary>
        /// Loads the model, which then drives the view.
        /// </summary>
        public void Load()
        {
            // Nothing is shown until this runs.
            this.Model.Load(); 
        }
    }
}

namespace Welvoro.CoolSim.Forms
{
    /// <summary>
    /// The Facade class for the pump form. It comprises of the Model and View managers...
    /// </summary>
    public class PumpForm
    {
        #region public properties
        /// <summary>
        /// Model for the pump form..
        /// </summary>
        public PumpFormModel Model { get; set; }
        /// <summary>
        /// View for the pump form..
        /// </summary>
        public Views.PumpFormView View { get; set; } 
        #endregion

        /// <summary>
        /// The Only Constructor. Creates the Model and View. Sets the dependencies and then attaches the Controller with Model and Views...
        /// </summary>
        /// <param name="context">The Context this Dialog Box is being launched in..</param>
        public PumpForm(Comm.Context.ICommContext context)
        {
            this.Model = new PumpFormModel(context);
            this.View = new Views.PumpFormView(context);

            // The controller must be attached before Load, because loading fires the model event
            // that fills and shows the view.
            new Forms.Controllers.Controller(this.Model, this.View).AttachEvents();
        }

        /// <summary>
        /// Loads the model, which then drives the view.
        /// </summary>
        public void Load()
        {
            // Throws if the context holds no selected energy results.
            this.Model.Load(); 
        }
    }
}

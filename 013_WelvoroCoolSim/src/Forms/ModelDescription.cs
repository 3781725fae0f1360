/*
 * Pairs the model description model and view through a Controller that attaches their events on
 * construction. Load is a separate step that forwards to the model. The wrapper adds no dialog
 * registration and no close handling.
 */
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.CoolSim.Forms.Models;
using Welvoro.CoolSim.Forms.Views;

namespace Welvoro.CoolSim.Forms
{
    public class ModelDescription
    {
        #region Properties        
        public ModelDescriptionModel Model { get; set; }

        public ModelDescriptionView View { get; set; }
        #endregion Properties

        #region Constructors
        public ModelDescription(ICommContext context)
        {
            this.Model = new ModelDescriptionModel(context);
            this.View = new ModelDescriptionView(context);
            var controller = new Controller(this.Model, this.View);
            controller.AttachEvents();
        }
        #endregion Constructors

        #region Methods
        public void Load()
        {
            this.Model.Load();
        }
        #endregion Methods
    }

}

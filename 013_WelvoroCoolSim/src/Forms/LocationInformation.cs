/*
 * Builds the location information model and view and wires them through a Controller. Unlike
 * JobUpload, this is a plain class and does not register with the dialog system. Construction only
 * attaches events. Load must be called separately, and it simply forwards to the model's Load.
 */
using System.Windows.Forms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.CoolSim;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.CoolSim.Forms.Models;
using Welvoro.CoolSim.Forms.Views;

namespace Welvoro.CoolSim.Forms
{
    public class LocationInformation
    {
        #region Properties        
        public LocationInformationModel Model { get; set; }

        public LocationInformationView View { get; set; }
        #endregion Properties

        #region Constructors
        public LocationInformation(ICommContext context) {
            this.Model = new LocationInformationModel(context);
            this.View = new LocationInformationView(context);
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

/*
 * Pairs a registration page model and view for a context and wires them through a Controller. Load
 * calls the model's Manager method, not a Load method. IsValidUser reads the model's flag on each
 * access.
 */
namespace Welvoro.CoolSim.Forms
{
    using Welvoro.Comm.Context;
    using Welvoro.CoolSim.Forms.Models;
    using Welvoro.CoolSim.Forms.Views;
    using Welvoro.CoolSim.Forms;

    public class RegistrationPage
    {
        public RegistrationPageModel Model { set; get; }
        public RegistrationPageView View { set; get; }
        
        public RegistrationPage(ICommContext context)
        {
            this.Model = new RegistrationPageModel(context);
            this.View = new RegistrationPageView(context);

            new Controllers.Controller(this.Model, this.View).AttachEvents();
        }        
               
        public void Load()
        {
            this.Model.Manager();
        }

        public bool IsValidUser
        {
            get
            {
                return this.Model.IsValidUser;
            }
        }


    }
}

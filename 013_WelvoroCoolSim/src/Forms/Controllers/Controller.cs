/*
 * Connects one model and one view so each reacts to the other without holding a reference to it.
 * Model property changes are routed to the view's HandleCommandEvent, and view property changes
 * are routed to the model's HandleCommandEvent. Nothing flows until AttachEvents runs. Closing the
 * view calls DetachEvents, which removes those two handlers.
 */
using Welvoro.Comm.Context;
using Welvoro.Comm.Base;

using Welvoro.Comm.Commands;

namespace Welvoro.CoolSim.Forms.Controllers
{
    public class Controller
    {
        #region PROPERTIES

        private IModel Model
        { 
            get;
            set;
        }

        private IView View
        { 
            get;
            set;
        }

        #endregion

        #region CONSTRUCTOR

        public Controller(IModel model, IView view)
        {
            Model = model;
            View = view; 
        }

        #endregion

        #region EVENT HANDLERS

        /// <summary>
        /// AttachEvents to allow for MVC communication.
        /// </summary>
        public void AttachEvents()
        {
            Model.OnModelPropertyChange += new ModelPropertyChangeHandler(View.HandleCommandEvent);
            View.OnViewPropertyChange += new ViewPropertyChangeHandler(Model.HandleCommandEvent);
            View.OnViewClosed += new ViewClosedHandler(View_Closed);
        }

        private void View_Closed()
        {
            DetachEvents();
        }

        /// <summary>
        /// DetachEvents to allow for MVC communication.
        /// </summary>
        public void DetachEvents()
        {
            // Removing a freshly built delegate works because C# delegates compare equal when
            // their target and method match. If the handlers were never attached, the removal does
            // nothing.
            Model.OnModelPropertyChange -= new ModelPropertyChangeHandler(View.HandleCommandEvent);
            View.OnViewPropertyChange -= new ViewPropertyChangeHandler(Model.HandleCommandEvent);
        }

        #endregion
    }
}

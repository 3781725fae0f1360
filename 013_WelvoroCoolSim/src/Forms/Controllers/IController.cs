/*
 * Pairs a view and a model that exchange CommandEventArgs. ViewPropertyChangeHandler has the same
 * signature as IModel.HandleCommandEvent, and ModelPropertyChangeHandler has the same signature as
 * IView.HandleCommandEvent. As a result, each side's event can be subscribed directly to the other
 * side's handler, and the view also reports closing through an argument-free event.
 */
using Welvoro.Comm.Commands;

namespace Welvoro.CoolSim.Forms.Controllers
{
    public delegate void ViewPropertyChangeHandler(IView sender, CommandEventArgs args);
    public delegate void ViewClosedHandler();

    public interface IView
    {
        event ViewPropertyChangeHandler OnViewPropertyChange;
        event ViewClosedHandler OnViewClosed;
        void HandleCommandEvent(IModel sender, CommandEventArgs args);
    }

    public delegate void ModelPropertyChangeHandler(IModel sender, CommandEventArgs args);

    public interface IModel
    {
        event ModelPropertyChangeHandler OnModelPropertyChange;
        void HandleCommandEvent(IView sender, CommandEventArgs args);
    }
}

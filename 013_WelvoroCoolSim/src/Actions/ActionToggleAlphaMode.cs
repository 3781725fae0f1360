/*
 * Inverts the current application's alpha-mode setting on each run and then raises the command's
 * event, in that order.
 */
using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;

using Welvoro.CoolSim.Actions;


namespace Welvoro.CoolSim.Actions
{
    // ----------------------------------------------------------------------------------------
    //   ActionToggleAlphaMode
    // ----------------------------------------------------------------------------------------
    public class ActionToggleAlphaMode : ModelCommand
    {

        // --------------------------------------------------
        //   Constructor
        // --------------------------------------------------
        #region Constructor
        public ActionToggleAlphaMode() : base()
        {
            // Registers the key "ToggleAlphaMode". Like the other mode toggles, this class has no
            // IsMatch override of its own.
            m_commandKey = "ToggleAlphaMode";
        }
        #endregion


        // ----------------------------------------
        //   run
        // ----------------------------------------
        #region run
        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            // Example: if IsRunningInAlphaMode reports false, SetIsRunningInAlphaMode receives
            // true. Running the command twice returns the application to its starting state.
            args.Context.CurrentApplication.SetIsRunningInAlphaMode(!args.Context.CurrentApplication.IsRunningInAlphaMode(args.Context), args.Context);

            // Raise changed event
            this.RaiseEvent(sender, args.Context);
        }
        #endregion

    }
}

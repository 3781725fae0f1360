/*
 * Switches beta mode on or off for the current application. It reads the present state, stores the
 * opposite, and then raises the command's event.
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
    //   ActionToggleBetaMode
    // ----------------------------------------------------------------------------------------
    public class ActionToggleBetaMode : ModelCommand
    {

        // --------------------------------------------------
        //   Fields
        // --------------------------------------------------
        #region Fields
        private string m_latestURL;
        #endregion

        // --------------------------------------------------
        //   Constructor
        // --------------------------------------------------
        #region Constructor
        public ActionToggleBetaMode() : base()
        {
            // Setting the key "ToggleBetaMode" is all this constructor does; any other setup comes
            // from ModelCommand.
            m_commandKey = "ToggleBetaMode";
        }
        #endregion


        // ----------------------------------------
        //   run
        // ----------------------------------------
        #region run
        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            // The event is raised only after this call, so a handler that reads
            // IsRunningInBetaMode sees the new value. If args.Context or CurrentApplication is
            // null, this line throws NullReferenceException before anything changes.
            args.Context.CurrentApplication.SetIsRunningInBetaMode(!args.Context.CurrentApplication.IsRunningInBetaMode(args.Context), args.Context);

            // Raise changed event
            this.RaiseEvent(sender, args.Context);
        }
        #endregion

    }
}

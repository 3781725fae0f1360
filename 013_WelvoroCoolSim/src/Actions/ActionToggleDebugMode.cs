/*
 * Toggles the current application's debug mode each time the command executes. Once the new value
 * is stored, it notifies listeners through RaiseEvent.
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
    //   ActionToggleDebugMode
    // ----------------------------------------------------------------------------------------
    public class ActionToggleDebugMode : ModelCommand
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
        public ActionToggleDebugMode() : base()
        {
            // Sets the command key to "ToggleDebugMode"; nothing else is configured here beyond
            // what ModelCommand provides.
            m_commandKey = "ToggleDebugMode";
        }
        #endregion


        // ----------------------------------------
        //   run
        // ----------------------------------------
        #region run
        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            // There is no guard here: args, its Context and CurrentApplication must all be
            // non-null. The toggle is relative, so repeated runs alternate on, off, on from
            // whatever state the application started in.
            args.Context.CurrentApplication.SetIsRunningInDebugMode(!args.Context.CurrentApplication.IsRunningInDebugMode(args.Context), args.Context);

            // Raise changed event
            this.RaiseEvent(sender, args.Context);
        }
        #endregion

    }
}

/*
 * Flips the current application's admin-mode flag each time the "ToggleAdminMode" command runs. It
 * then raises this command's changed event so listeners can react to the new mode.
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
    //   ActionToggleAdminMode
    // ----------------------------------------------------------------------------------------
    public class ActionToggleAdminMode : ModelCommand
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
        public ActionToggleAdminMode() : base()
        {
            // Sets only the command key. This class does not override IsMatch, so matching is left
            // to ModelCommand.
            m_commandKey = "ToggleAdminMode";
        }
        #endregion


        // ----------------------------------------
        //   run
        // ----------------------------------------
        #region run
        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            // Reads the current flag and writes its negation in one statement, so true becomes
            // false and false becomes true. Both calls use the same context taken from args.
            args.Context.CurrentApplication.SetIsRunningInAdminMode(!args.Context.CurrentApplication.IsRunningInAdminMode(args.Context), args.Context);

            // Raise changed event
            this.RaiseEvent(sender, args.Context);
        }
        #endregion

    }
}

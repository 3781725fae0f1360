/*
 * Switches the main window between a single view and a vertical two-window split by pressing the
 * matching toolbar button rather than changing the layout directly. IsSplit reports the checked
 * state of the "TwoWindowsVertical" button. doAction uses that answer to decide which button to
 * press.
 */
using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;

using Welvoro.CoolSim.Actions;


namespace Welvoro.CoolSim.Actions
{
    // ----------------------------------------------------------------------------------------
    //   ActionToggleSplitView
    // ----------------------------------------------------------------------------------------
    public class ActionToggleSplitView : ActionGuiCommand
    {
        // --------------------------------------------------
        //   Constructor
        // --------------------------------------------------
        #region Constructor
        public ActionToggleSplitView() : base()
        {
            m_commandKey = "ToggleSplitView";
        }
        #endregion


        // ----------------------------------------
        //   run
        // ----------------------------------------
        #region run
        protected override void run(ICommBase caller, CommandEventArgs args)
        {
            // Passes empty object and view ids because doAction works from the current application
            // and does not look up an object.
            doAction(string.Empty, string.Empty, caller, args);
        }
        #endregion


        // ----------------------------------------
        //   doAction
        // ----------------------------------------
        #region doAction
        protected override void doAction(string objectId, string viewSpecId, ICommBase caller, CommandEventArgs args)
        {

            // Find the button responsible for setting the view to vertical split
            IApplicationComm application = args.Context.CurrentApplication;
            // If the split button is checked, the "OneWindow" button is chosen to undo the split.
            // Otherwise "TwoWindowsVertical" is chosen to create it. For example, a window that is
            // currently split ends up as one window.
            ButtonViewSpec tool = ActionPressToolbarButton.FindButton(
                application,
                (IsSplit(application))
                ? "OneWindow"
                : "TwoWindowsVertical"
            );
            // The button is pressed only when CanPress allows it. If the found button cannot be
            // pressed, the layout stays as it is and no error is reported.
            if (ActionPressToolbarButton.CanPress(tool))
            {
                ActionPressToolbarButton.Press(tool);
            }
        }
        #endregion

        #region IsSplit
        /// <summary>
        /// Public and static, so other code can ask whether the split is active without creating
        /// this action. The answer depends entirely on the toolbar button's checked state.
        /// </summary>
        public static bool IsSplit(IApplicationComm application)
        {
            return ActionPressToolbarButton.IsChecked(
                ActionPressToolbarButton.FindButton(
                    application,
                    "TwoWindowsVertical"));
        }
        #endregion
    }
}

using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;

using Welvoro.CoolSim.Actions;
using Welvoro.CoolSim.Forms;
using Welvoro.CoolSim.Forms.Views;

namespace Welvoro.CoolSim.Actions
{
    // ----------------------------------------------------------------------------------------
    //   ActionShowKeyboardShortcuts
    // ----------------------------------------------------------------------------------------
    public class ActionShowKeyboardShortcuts : ActionGuiCommand
    {
        // --------------------
        //   ActionShowKeyboardShortcuts:Constructor
        // --------------------
        #region ActionShowKeyboardShortcuts:Constructor
        public ActionShowKeyboardShortcuts() : base()
        {
            m_commandKey = "ShowKeyboardShortcuts";
        }
        #endregion


        // ----------------------------------------
        //   run
        // ----------------------------------------
        #region run
        protected override void run(ICommBase caller, CommandEventArgs args)
        {
            // Passes empty ids because doAction never uses the object id or view spec id.
            doAction(string.Empty, string.Empty, caller, args);
        }
        #endregion
        // --------------------
        //   ActionShowKeyboardShortcuts:doAction
        //
        //!!! Since we are not using the object identifier to find the 
        //    model here there is no need to find the actual object that
        //    this action is registered for, therefore we will save some 
        //    search resources and not even do the find.
        // --------------------
        #region ActionShowKeyboardShortcuts:doAction
        // ----------------------------------------
        //   doAction
        // ----------------------------------------
        protected override void doAction(string objectId, string viewSpecId, ICommBase caller, CommandEventArgs args)
        {
            // If the view is already visible, close it, otherwise open the view
            System.Windows.Forms.Form parentForm = (args?.Context?.CurrentMainApplication?.AppSpec as IViewSpec)?.
                    ControlProxy?.RawControl as System.Windows.Forms.Form ??
                System.Windows.Forms.Form.ActiveForm;
            // Uses the main application form as parent when it can be resolved, and falls back to
            // the active form otherwise; parentForm can still be null if neither exists.
            KeyboardShortcutsView.Toggle(parentForm);
            
        }
        #endregion
    }
}

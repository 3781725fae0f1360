using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Graphics.ViewSpecs;

using Welvoro.CoolSim.Actions;


namespace Welvoro.CoolSim.Actions
{
    // ----------------------------------------------------------------------------------------
    //   ActionUpdateSelections
    // ----------------------------------------------------------------------------------------
    //
    public class ActionUpdateSelections : UpdateSelectionCommand
    {
        // ----------------------------------------
        //   run
        // ----------------------------------------
        #region run
        protected override void run(ICommBase sender, CommandEventArgs args)
        {

        }
        #endregion

        // --------------------------------------------------
        //   Constructor
        // --------------------------------------------------
        #region Constructor
        public ActionUpdateSelections() : base()
        {

        }
        #endregion
    }
}

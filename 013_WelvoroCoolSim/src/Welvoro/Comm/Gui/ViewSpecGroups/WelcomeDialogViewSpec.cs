/*
 * Defines the welcome dialog's view spec as a form. The constructor sets its control type to Form,
 * and activation builds a WelcomePage for the given context and loads it.
 */
using Welvoro.Comm;
using Welvoro.Comm.Base;

using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;


using Welvoro.CoolSim;
using Welvoro.CoolSim.Actions;
using Welvoro.CoolSim.Commands;
using Welvoro.CoolSim.Forms;


namespace Welvoro.Comm.Gui.ViewSpecGroups
{
    public class WelcomeDialogViewSpec : FormViewSpec
    {
        // ------------------------------------------------
        //   AssemblyName
        // ------------------------------------------------
        #region AssemblyName
        private string m_assemblyName = string.Empty;
        #endregion
        // ------------------------------------------------
        //   WhatsNewDesc
        // ------------------------------------------------
        #region WhatsNewDesc
        private string m_whatsNewDesc = string.Empty;
        #endregion

        // ----------------------------------------
        //   Constructor
        // ----------------------------------------
        #region Constructor
        public WelcomeDialogViewSpec() : base()
        {
            // This runs after the base constructor, so the value set here replaces whatever the
            // base assigned.
            m_type = ControlTypes.Form;
        }
        #endregion

        // ----------------------------------------
        //   activate
        // ----------------------------------------
        #region activate
        // ---------------------------------------------
        //   activate
        // ---------------------------------------------
        protected override bool activate(ICommContext context)
        {
            // A new WelcomePage is created on every activation, and this method keeps no reference
            // to it.
            new WelcomePage(context).Load();
            // Returns true whenever Load returns. An exception thrown by the WelcomePage
            // constructor or by Load propagates to the caller instead.
            return true;
        }

        #endregion
    }
}

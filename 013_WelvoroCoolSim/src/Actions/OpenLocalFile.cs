/*
 * Defines the "OpenLocalFile" command. The constructor registers that key, IsMatch accepts
 * commands with exactly that name (compared ordinally and case-sensitively), and the object
 * carries a FilenameScripted text state property.
 */
using System.Windows;
using System.Windows.Controls;

using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Containers;

using Welvoro.CoolSim.Actions;
using Welvoro.CoolSim.Forms;


namespace Welvoro.CoolSim.Actions
{
    // ----------------------------------------------------------------------------------------
    //   OpenLocalFile
    // ----------------------------------------------------------------------------------------
    //
    public class OpenLocalFile : ActionGuiCommand
    {

        // --------------------------------------------------
        //   Fields
        // --------------------------------------------------
        #region Fields
        private string m_filenameScripted;
        #endregion


        // ------------------------------------------------
        //   FilenameScripted
        // ------------------------------------------------
        #region FilenameScripted
        [StateProperty(FieldTypes.Text)]
        public virtual string FilenameScripted
        {
            // Returns the stored text as it is; the value is null until something assigns it.
            get
            {
                return m_filenameScripted;
            }
            // Stores any string, including null or empty, with no checks and no change
            // notification.
            set
            {
                m_filenameScripted = value;
            }
        }
        #endregion
        // --------------------------------------------------
        //   Constructor
        // --------------------------------------------------
        #region Constructor
        public OpenLocalFile() : base()
        {
            // Sets only the command key; all other setup comes from ActionGuiCommand.
            m_commandKey = "OpenLocalFile";
        }
        #endregion

        // ------------------------------------------------
        //   IsMatch
        // ------------------------------------------------
        #region IsMatch
        public override bool IsMatch(CommandEventArgs args)
        {
            // Match the command name
            if (args.CommandName == "OpenLocalFile") return true;
            // No Match
            return false;
        }
        #endregion


        // ----------------------------------------
        //   run
        // ----------------------------------------
        #region run
        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            
        }
        #endregion
    }
}

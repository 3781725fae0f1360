using Welvoro.Comm.Commands;
using Welvoro.Comm.Base;
using System.Linq;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Utility;
using Welvoro.Comm.Context;
using Welvoro.CoolSim.Comms.Results;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Atoms;
using System.Windows.Media.TextFormatting;

namespace Welvoro.CoolSim.Commands
{
    /// <summary>
    /// Command for deleting a catalog from a library.
    /// </summary>
    public class DeleteLibraryCatalogCommand : Comm.Commands.ModelCommand
    {
        #region Fields
        /// <summary>
        /// These are bound from the command arguments but have no use in this command's shown code.
        /// </summary>
        string m_libraryName;
        string m_catalogName;
        #endregion
        #region Constructor
        public DeleteLibraryCatalogCommand()
        {
            this.m_commandKey = "DeleteLibraryCatalog";
            this.m_dataArgPropertyNames = "LibraryName,CatalogName";
        }
        //*********************************************************************
        #endregion

        /// <summary>
        /// The command executer.
        /// </summary>
        /// <param name="sender">A reference to the invoking object.</param>
        /// <param name="args">The argument property supplying data to the method.</param>
        protected override void run(ICommBase sender, Comm.Commands.CommandEventArgs args)
        {

        }



        #region Properties
        /// <summary>
        /// The LibraryName defines the property name of the library on the light Comms tree.
        /// </summary>
        [Comm.Base.StatePropertyAttribute(Comm.Base.FieldTypes.Text)]
        [System.ComponentModel.Category("ExportLibraryCommand")]
        [System.ComponentModel.Description("")]
        public virtual string LibraryName { get { return this.m_libraryName; } set { this.m_libraryName = value; } }
        /// <summary>
        /// The CatalogName defines the property name of the library catalog on the light Comms tree.
        /// </summary>
        [Comm.Base.StatePropertyAttribute(Comm.Base.FieldTypes.Text)]
        [System.ComponentModel.Category("ExportLibraryCommand")]
        [System.ComponentModel.Description("")]
        public virtual string CatalogName { get { return this.m_catalogName; } set { this.m_catalogName = value; } }
        #endregion
    }
}

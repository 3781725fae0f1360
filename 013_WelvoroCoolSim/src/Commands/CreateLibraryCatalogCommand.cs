using Welvoro.Comm.Commands;
using Welvoro.Comm.Base;
using System.Collections.Generic;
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
    /// Command for creating a catalog in a library.
    /// </summary>
    public class CreateLibraryCatalogCommand : Comm.Commands.ModelCommand
    {
        #region Fields
        /// <summary>
        /// These fields have no use in this command's shown code.
        /// </summary>
        string m_libraryName;
        string m_catalogName;
        string m_filename;
        bool m_exportRaw;
        #endregion
        #region Constructor
        public CreateLibraryCatalogCommand()
        {
            // The key is "CreateLibraryCatalog", distinct from DeleteLibraryCatalogCommand's, so
            // dispatch on this key reaches this command.
            this.m_commandKey = "CreateLibraryCatalog";
            this.m_dataArgPropertyNames = "LibraryName,CatalogName";
        }
        //*********************************************************************
        #endregion

        #region Operations

        //*********************************************************************
        /// <summary>
        /// The command executer.
        /// </summary>
        /// <param name="sender">A reference to the invoking object.</param>
        /// <param name="args">The argument property supplying data to the method.</param>
        protected override void run(ICommBase sender, Comm.Commands.CommandEventArgs args)
        {
        }
        /// <summary>
        /// Get the list of items.
        /// </summary>
        /// <param name="context"></param>
        /// <returns></returns>
        protected virtual List<Comm.Containers.IDocumentComm> getItems(Welvoro.Comm.Context.ICommContext context)
        {
            // Always returns an empty list, which subclasses may replace.
            return new List<Comm.Containers.IDocumentComm>();
        }
        #endregion

        #region Properties
        /// <summary>
        /// The LibraryName defines the property name of the library on the light Comms tree.
        /// </summary>
        [Comm.Base.StatePropertyAttribute(Comm.Base.FieldTypes.Text)]
        [System.ComponentModel.Category("CreateLibraryCatalogCommand")]
        [System.ComponentModel.Description("")]
        public virtual string LibraryName { get { return this.m_libraryName; } set { this.m_libraryName = value; } }
        /// <summary>
        /// The CatalogName defines the property name of the library catalog on the light Comms tree.
        /// </summary>
        [Comm.Base.StatePropertyAttribute(Comm.Base.FieldTypes.Text)]
        [System.ComponentModel.Category("CreateLibraryCatalogCommand")]
        [System.ComponentModel.Description("")]
        public virtual string CatalogName { get { return this.m_catalogName; } set { this.m_catalogName = value; } }
        #endregion

        /// <summary>
        /// Not referenced in the shown code.
        /// </summary>
        private int m_recordStart = 1;
        private int m_maxRecords = 10000;
    }
}

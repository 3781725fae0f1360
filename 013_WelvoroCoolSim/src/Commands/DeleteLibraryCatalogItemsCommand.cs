using Welvoro.Comm.Commands;
using Welvoro.Comm.Base;
using System.Collections.Generic;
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
    /// Command for deleting items from a library catalog.
    /// </summary>
    public class DeleteLibraryCatalogItemsCommand : Comm.Commands.ModelCommand
    {
        #region Fields
        /// <summary>
        /// m_filename and m_exportRaw are neither set nor read in the shown code.
        /// </summary>
        string m_libraryName;
        string m_catalogName;
        string m_filename;
        bool m_exportRaw;
        string m_whereFields;
        string m_whereFieldValuess;
        #endregion
        #region Constructor
        public DeleteLibraryCatalogItemsCommand()
        {
            // Only LibraryName and CatalogName are bound from arguments; WhereFields and
            // WhereFieldValues have to be set directly.
            this.m_commandKey = "DeleteLibraryItems";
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
            // Always returns an empty list.
            return new List<Comm.Containers.IDocumentComm>();
        }
        #endregion

        #region Properties
        /// <summary>
        /// The LibraryName defines the property name of the library on the light Comms tree.
        /// </summary>
        [Comm.Base.StatePropertyAttribute(Comm.Base.FieldTypes.Text)]
        [System.ComponentModel.Category("ExportLibraryCatalogCommand")]
        [System.ComponentModel.Description("")]
        public virtual string LibraryName { get { return this.m_libraryName; } set { this.m_libraryName = value; } }
        /// <summary>
        /// The CatalogName defines the property name of the library catalog on the light Comms tree.
        /// </summary>
        [Comm.Base.StatePropertyAttribute(Comm.Base.FieldTypes.Text)]
        [System.ComponentModel.Category("ExportLibraryCommand")]
        [System.ComponentModel.Description("")]
        public virtual string CatalogName { get { return this.m_catalogName; } set { this.m_catalogName = value; } }
        /// <summary>
        /// The WhereFields names the fields used to select the items.
        /// </summary>
        [Comm.Base.StatePropertyAttribute(Comm.Base.FieldTypes.Text)]
        [System.ComponentModel.Category("ExportLibraryCommand")]
        [System.ComponentModel.Description("")]
        public virtual string WhereFields { get { return this.m_whereFields; } set { this.m_whereFields = value; } }
        /// <summary>
        /// The WhereFieldValues holds the values of the fields used to select the items.
        /// </summary>
        [Comm.Base.StatePropertyAttribute(Comm.Base.FieldTypes.Text)]
        [System.ComponentModel.Category("ExportLibraryCommand")]
        [System.ComponentModel.Description("")]
        public virtual string WhereFieldValues { get { return this.m_whereFieldValuess; } set { this.m_whereFieldValuess = value; } }
        #endregion

        /// <summary>
        /// Not referenced in the shown code.
        /// </summary>
        private int m_recordStart = 1;
        private int m_maxRecords = 10000;
    }
}

/*
 * Exports the records of one library catalog. getItems reads a page of rows from the table named
 * CatalogName in the library named LibraryName. It collects each row's GUID and turns those GUIDs
 * back into document objects.
 */
using System.Collections.Generic;
using System.ComponentModel;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;

namespace Welvoro.CoolSim.Commands
{
    public class ExportCatalogCommand : ExportLibraryCommand
    {
        private string m_catalogName;

        [StateProperty(FieldTypes.Text)]
        [Category("ExportLibraryCommand"), Description("")]
        public virtual string CatalogName { get { return m_catalogName; } set { m_catalogName = value; } }

        public ExportCatalogCommand()
        {
            CommandKey = "ExportCatalog";
            m_dataArgPropertyNames = "CatalogName,LibraryName,Filename,RecordStart,MaxRecords,ExportRawData";
            // Default output file and library; CatalogName stays null until it is set.
            Filename = "ExportCatalog.csv";
            LibraryName = "CoolSim_Library";
        }


        /// <summary>
        /// Returns an empty list when either the library or the table cannot be found.
        /// </summary>
        protected override List<IDocumentComm> getItems(ICommContext context)
        {
            var lib = context.CurrentMainApplication.GetLibrary(LibraryName);

            if (lib != null)
            {
                var table = lib.GetTable(CatalogName, context);

                if (table != null)
                {
                    // The rows are read only for their GUID column, so "Name" is the one caption
                    // requested.
                    List<string> propertyCaptionsToExport = new List<string>
                        { "Name"};


                    // RecordStart and MaxRecords select which page of rows comes back.
                    var items = lib.GetPagedCommList(RecordStart, MaxRecords, "Name", true, table.Name, propertyCaptionsToExport, context);

                    List<string> guids = new List<string>();

                    foreach (System.Data.DataRow dr in items.Rows)
                    {
                        guids.Add((string)(dr["GUID"]));
                    }

                    return lib.GetCommsFromGuids(CatalogName, guids, context);
                }
            }

            return new List<IDocumentComm>();
        }


    }
}

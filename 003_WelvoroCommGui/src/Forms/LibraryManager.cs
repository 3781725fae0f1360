/*
 * Drives the library manager window: choosing a library and one of its tables, editing their
 * properties, and browsing a table's rows one page at a time. RefreshLibraries must run first,
 * because it stores the application object that nearly every other handler uses, and it cascades
 * through SelectLibrary into SelectLibraryTable. On the Browse tab, RefreshBrowser, the page
 * buttons and column-header clicks all share the same paging and sort fields. Each of them fetches
 * rows through getPage and passes them to updatePagination, which rebuilds the visible columns
 * from each row's ListableFields before handing the result to the pagination control. The
 * remaining buttons load, create or remove libraries, add tables and insert objects into the
 * current table.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Gui.UserControls;

namespace Welvoro.Comm.Gui.Forms
{
    public partial class LibraryManager : Form
    {
        /// <summary>
        /// Library whose tables and properties are shown; set by SelectLibrary.
        /// </summary>
        private ILibraryComm m_current;
        /// <summary>
        /// Table being browsed and edited; RefreshBrowser only queries when this table is still a
        /// child of m_current.
        /// </summary>
        private ILibraryTableComm m_currentTable;
        /// <summary>
        /// Application object supplying libraries, contexts and the session; it stays null until
        /// RefreshLibraries runs.
        /// </summary>
        private IMainApplicationComm m_app;
        /// <summary>
        /// Zero-based page index, so the row offset in getPage is m_currentPage * m_maxRows.
        /// </summary>
        private int m_currentPage;
        /// <summary>
        /// Rows per page; the paging handlers reuse whatever value the last RefreshBrowser stored
        /// here.
        /// </summary>
        private int m_maxRows;
        private string m_sortField;
        private bool m_isAscending;

        public LibraryManager()
        {
            InitializeComponent();

            m_current = null;
            m_app = null;

            m_currentPage = 0;
            // RefreshBrowser replaces this with the spinner value (10 by default) or 1000000, so
            // 20 only applies to paging done before the first refresh.
            m_maxRows = 20;
            m_sortField = "Name";
            m_isAscending = true;

            // Wiring
            m_browserPagination.OnNextButtonClick += new NextButtonClick(m_browserPagination_OnNextButtonClick);
            // The handlers wired below all read and write the shared paging and sort fields, so
            // they act on the same query.
            m_browserPagination.OnPreviousButtonClick += new PreviousButtonClick(m_browserPagination_OnPreviousButtonClick);
            m_browserPagination.OnSelectedIndexChanged += new SelectedIndexChanged(m_browserPagination_OnSelectedIndexChanged);
            m_browserPagination.OnColumnClick += new ColumnClick(m_browserPagination_OnColumnClick);
        }

        private void m_browserPagination_OnColumnClick(object sender, ColumnClickEventArgs e)
        {
            // Column header text is mapped back to a data column name so it can be compared with
            // m_sortField and passed to the query.
            string key = m_browserPagination.GetColumnName(((ListView)sender).Columns[e.Column].Text);
            // Example: sorted by Name ascending, clicking Name again gives descending; clicking
            // any other column sorts by it ascending.
            if (key == m_sortField)
            {
                m_isAscending = !m_isAscending; // Toggle for same column: but everything else remains the same.
            }
            else
            {
                m_isAscending = true; // Reset to defaults.
                m_sortField = key;
            }

            // RefreshBrowser also resets the page to 0, so a new sort always starts from the first
            // page.
            RefreshBrowser();
        }

        private void m_browserPagination_OnSelectedIndexChanged(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Moves back one page and requeries the current table. The query text, the sort field and
        /// direction are kept.
        /// </summary>
        private void m_browserPagination_OnPreviousButtonClick(object sender, EventArgs e)
        {
            // Clamps at zero: pressing previous on page 0 requeries page 0.
            m_currentPage = Math.Max(m_currentPage - 1, 0);

            // ListableFields is always requested because updatePagination reads it from every row
            // to decide which columns to show.
            List<string> fields = m_currentTable.DisplayFields.Split(',').ToList();
            if (!fields.Contains("ListableFields"))
                fields.Add("ListableFields");

            DataTable data = getPage(fields);
            int count = m_current.GetCommCount(m_currentTable.Name, m_app.CurrentContext);
            int pages = count / m_maxRows;
            int overflow = count % m_maxRows;

            updatePagination(m_currentPage, m_maxRows, count, data);
        }

        /// <summary>
        /// Moves forward one page. It fetches with the same field list as the previous-page handler
        /// and uses the current sort direction and query text.
        /// </summary>
        private void m_browserPagination_OnNextButtonClick(object sender, EventArgs e)
        {
            // There is no upper clamp here, so the page index keeps rising with each click.
            m_currentPage++;

            List<string> fields = m_currentTable.DisplayFields.Split(',').ToList();
            if (!fields.Contains("ListableFields"))
                fields.Add("ListableFields");

            DataTable data = getPage(fields);
            int count = m_current.GetCommCount(m_currentTable.Name, m_app.CurrentContext);
            int pages = count / m_maxRows + ((count % m_maxRows) != 0 ? 1 : 0);
            Math.Min(m_currentPage, pages);

            updatePagination(m_currentPage, m_maxRows, count, data);
        }

        /// <summary>
        /// Repopulates the library combobox from the application and stores app for later handlers;
        /// libraries[0] throws if the application has no libraries.
        /// </summary>
        public void RefreshLibraries(IMainApplicationComm app)
        {
            this.m_app = app;
            m_librariesCmb.Items.Clear();

            List<ILibraryComm> libraries = app.GetLibraries();
            foreach (ILibraryComm library in libraries)
            {
               // Each entry carries the library object itself, so selection code compares by
               // reference rather than by display text.
               m_librariesCmb.Items.Add(new CustomListItem($"{library.Name} - {library.LibraryPath}", library));
            }

            // Always starts on the first library; callers that want another one call SelectLibrary
            // afterwards.
            SelectLibrary(libraries[0]);
        }

        /// <summary>
        /// Makes library current: syncs the combobox, shows it in the property grid, refills the
        /// table list and selects its first table.
        /// </summary>
        public void SelectLibrary(ILibraryComm library)
        {
            // Update the combobox.
            if (m_librariesCmb.SelectedItem == null || ((CustomListItem)m_librariesCmb.SelectedItem).Object != library)
            { 
                // Setting SelectedItem raises SelectedIndexChanged, which calls back into this
                // method. On that nested call the selected item already matches, so this loop is
                // skipped and the recursion stops after one level.
                foreach(Object item in m_librariesCmb.Items)
                {
                    if(((CustomListItem)item).Object == library)
                    {
                        m_librariesCmb.SelectedItem = item;
                        break;
                    }
                }
            }

            // Update the current library.
            m_current = library;
            m_libraryPropGrid.PropertyView.SelectedObject = m_current;

            // Update the list of tables.
            m_tableSelectCmb.Items.Clear();
            // Only the first table found is selected; a library without tables leaves
            // m_currentTable unchanged.
            ILibraryTableComm firstTable = null;
            foreach (ILibraryTableComm table in m_current.GetCommChildren<ILibraryTableComm>(false))
            {
                if (firstTable == null)
                    firstTable = table;
                m_tableSelectCmb.Items.Add(new CustomListItem(table.Name, table));
            }

            if (firstTable != null)
                SelectLibraryTable(firstTable);
        }

        /// <summary>
        /// Makes libraryTable current: syncs the table combobox, shows it in the table property
        /// grid and lists its columns.
        /// </summary>
        public void SelectLibraryTable(ILibraryTableComm libraryTable)
        {
            // Update the combobox.
            if (m_tableSelectCmb.SelectedItem == null || ((CustomListItem)m_tableSelectCmb.SelectedItem).Object != libraryTable)
            { 
                foreach(Object item in m_tableSelectCmb.Items)
                {
                    if(((CustomListItem)item).Object == libraryTable)
                    {
                        m_tableSelectCmb.SelectedItem = item;
                        break;
                    }
                }
            }

            // Update the current table.
            m_currentTable = libraryTable;
            m_tablePropGrid.PropertyView.SelectedObject = m_currentTable;

            // Update the list of columns.
            m_columnList.Items.Clear();
            // Columns are the table's StringComm children, where the name is the field and the
            // value its type, shown as for example "Title (String50)".
            foreach (StringComm columnInfo in m_currentTable.GetCommChildren<StringComm>(false))
            {
                m_columnList.Items.Add(new CustomListItem($"{columnInfo.Name} ({columnInfo.Value})", columnInfo));
            }
        }
        
        private void m_librariesCmb_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Reads by SelectedIndex, so this expects a selected item; SelectLibrary then does the
            // rest.
            CustomListItem item = (CustomListItem)m_librariesCmb.Items[m_librariesCmb.SelectedIndex];
            SelectLibrary((ILibraryComm)item.Object);
        }

        private void m_browseBtn_Click(object sender, EventArgs e)
        {
            // Presets the dialog with a default file name before it is shown.
            m_browseForLibrary.FileName = "library.xml";
            if (m_browseForLibrary.ShowDialog() == DialogResult.OK)
            {
                // The user has selected a library and asked to load, let's load it.
                ILibraryComm library = (ILibraryComm)CommFactory.LoadCommFromDisk(m_browseForLibrary.FileName, m_app.Session.CurrentContext);
                // The path is stored on the loaded library so it appears in the combobox text as
                // "Name - Path".
                library.LibraryPath = m_browseForLibrary.FileName;
                m_app.AddLibrary(library);

                // Update our display.
                RefreshLibraries(m_app);
                // RefreshLibraries selects the first library, so the loaded one is selected
                // explicitly afterwards.
                SelectLibrary(library);
            }
        }

        private void m_newBtn_Click(object sender, EventArgs e)
        {
            // Construct the dialog form.
            SimpleInputDialog dialog = new SimpleInputDialog();
            // The dialog builds its inputs in order; GetControls below relies on that order, with
            // index 0 as the name and index 1 as the folder browser.
            dialog.SetTitleAndQuestion("Add Library", "Please give the name of a new table for which you wish to add, and corresponding file path.");

            // Add controls.
            dialog.AddString("Library Name:", "");
            // Uses the current library's path as the default, so a current library must already be
            // selected.
            dialog.AddFolderBrowser("Library Path:", m_current.LibraryPath);

            if (dialog.ShowDialog() == DialogResult.OK)
            {
                List<Control> controls = dialog.GetControls();
                string tableName = controls[0].Text;
                // The folder browser is a FlowLayoutPanel whose Tag holds the TextBox with the
                // chosen path.
                string tablePath = ((TextBox)((FlowLayoutPanel)controls[1]).Tag).Text;
                
                // An empty name cancels creation without any message.
                if (!String.IsNullOrEmpty(tableName))
                {
                    // Create the new library.
                    ILibraryComm library = m_app.CreateLibrary(tableName, tablePath, true, m_app.Session.CurrentContext);

                    // Update our display.
                    RefreshLibraries(m_app);
                    // As with loading, the new library is reselected after RefreshLibraries has
                    // picked the first one.
                    SelectLibrary(library);
                }
            }
        }

        /// <summary>
        /// Removes the current library from the application's "Libraries" container by reference.
        /// </summary>
        private void m_removeBtn_Click(object sender, EventArgs e)
        {
            ((LibraryContainerComm)m_app["Libraries"]).Remove(m_current);
            // The combobox is only rebuilt while libraries remain, since RefreshLibraries indexes
            // the first one; removing the last library leaves the old entry and m_current in
            // place.
            if (m_app.GetLibraries().Count > 0)
                RefreshLibraries(m_app);
        }

        private void m_doneBtn_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void m_refreshBrowserBtn_Click(object sender, EventArgs e)
        {
            RefreshBrowser();   
        }

        public void RefreshBrowser()
        {
            // Skips the query when there is no application or library yet, or when the current
            // table does not belong to the current library, for example right after switching
            // libraries.
            if ((m_app != null) && (m_current != null) && m_current.GetCommChildren<ILibraryTableComm>(false).Contains(m_currentTable))
            {
                m_currentPage = 0;
                // The "All" checkbox replaces the page size with 1000000 so a single page holds
                // every row up to that count.
                m_maxRows = (m_pageSizeAllChk.Checked) ? 1000000 : (int)m_pageSizeSpn.Value;

                List<string> fields = m_currentTable.DisplayFields.Split(',').ToList();
                if (!fields.Contains("ListableFields"))
                    fields.Add("ListableFields");

                DataTable data = getPage(fields);

                int count = m_current.GetCommCount(m_currentTable.Name, m_app.CurrentContext);
                int pages = count / m_maxRows;

                updatePagination(m_currentPage, m_maxRows, count, data);
            }
        }

        /// <summary>
        /// Fetches the current page of the current table, sorted by the sort field and direction.
        /// When the query box has text, it is used as a where clause on the table. The offset is
        /// page times page size. For example, page 2 with 20 rows per page starts at row 40.
        /// </summary>
        private DataTable getPage(List<string> fields)
        {
            // Any non-empty text, including whitespace, is sent as a where expression on the
            // current table.
            if(!String.IsNullOrEmpty(m_browserQueryTxt.Text))
            {
                SQLExpressionComm expr = new SQLExpressionComm()
                {
                    TableName = m_currentTable.Name,
                    ExpressionText = m_browserQueryTxt.Text
                };
                return m_current.GetPagedCommListWhere(m_currentPage * m_maxRows, m_maxRows, m_sortField, m_isAscending, expr, fields, m_app.CurrentContext);
            }
            return m_current.GetPagedCommList(m_currentPage * m_maxRows, m_maxRows, m_sortField, m_isAscending, m_currentTable.Name, fields, m_app.CurrentContext);
        }

        /// <summary>
        /// Collects the second column (index 1) of every row as a string, in row order.
        /// </summary>
        private List<string> getGuidsFromTable(DataTable data)
        {
            List<string> guids = new List<string>();
            foreach (DataRow row in data.Rows)
            {
                guids.Add(row[1].ToString());
            }
            return guids;
        }

        /// <summary>
        /// Rebuilds the fetched rows into a table whose columns are the union of every row's
        /// listable fields, then gives it to the pagination control.
        /// </summary>
        private void updatePagination(int curPage, int maxRows, int count, DataTable data)
        {
            m_browserPagination.SetPageInfo(curPage, maxRows, count);

            // Hide the DB ID and the primary key as columns that need to be shown.
            m_browserPagination.ColumnKey = "GUID";

            // Go through each column in our data and see if it's a child column.
            List<string> columns = new List<string>();
            columns.Add("GUID"); // Hide GUID as we always need it in the first column.

            // We know that "DBID" and "GUID" are going to be there, but the rest might not, we have to sort it out.

            // Step 1: go through and sort column names into dictionaries to join with later.
            List<string> columnHeaders = new List<string>();                                            // Determines the title of our columns.
            // Maps a column prefix to all data columns that share it; for example, Address_City
            // and Address_Zip both go under Address.
            Dictionary<string, List<string>> keyToColumns = new Dictionary<string, List<string>>();     // For adding the values to the columns.
            foreach (DataColumn col in data.Columns)
            {
                string key = col.ColumnName;

                if (key.Contains("_"))
                {
                    // Both "_" and "." act as separators here, but only names containing "_" enter
                    // this branch.
                    string[] parts = key.Replace("_", ".").Split('.');

                    string partial = parts[0];
                    if (!columnHeaders.Contains(partial))
                    {
                        columnHeaders.Add(partial);

                        keyToColumns[parts[0]] = new List<string>();
                    }

                    keyToColumns[parts[0]].Add(key);

                    for (int i = 1; i < parts.Length; i++)
                    {
                        partial = partial + "_" + parts[i];
                        if (!columnHeaders.Contains(partial))
                        {
                            columnHeaders.Add(partial);
                        }
                    }
                }
                else
                {
                    keyToColumns[key] = new List<string>();
                    keyToColumns[key].Add(key);
                }

                columnHeaders.Add(key);
            }

            DataTable outData = new DataTable();
            List<string> columnsAdded = new List<string>();
            foreach (DataRow row in data.Rows)
            {
                // Each row lists its own fields as comma-separated text, so rows can show
                // different column sets.
                string[] primaryKeys = ((string)row["ListableFields"]).Split(',');
                foreach (string primaryKey in primaryKeys)
                {
                    // A listed field only adds columns when its converted name matches a prefix or
                    // plain column from the data.
                    string properName = StringUtilities.GetProperName(primaryKey);
                    if(keyToColumns.ContainsKey(properName))
                    {
                        List<string> secKeys = keyToColumns[properName];
                        foreach (string secKey in secKeys)
                        {
                            if(!columnsAdded.Contains(secKey))
                            {
                                // Order of first appearance across all rows decides column order,
                                // and duplicates are skipped.
                                columnsAdded.Add(secKey);
                            }
                        }
                    }
                }
            }


            foreach(string key in columnsAdded)
            {
                DataColumn outColumn = new DataColumn(key);
                // Captions come from the current table's entry for each column key, so every added
                // key must resolve there.
                outColumn.Caption = m_currentTable[key].Description;
                outData.Columns.Add(outColumn);
            }

            // For each row, for each data column add value into outColumns and some data.
            foreach (DataRow row in data.Rows)
            {
                // Cells for columns outside this row's listable fields are never assigned and stay
                // DBNull.
                DataRow outRow = outData.NewRow();
                string[] primaryKeys = ((string)row["ListableFields"]).Split(',');
                foreach (string primaryKey in primaryKeys)
                {
                    string properName = StringUtilities.GetProperName(primaryKey);
                    if (keyToColumns.ContainsKey(properName))
                    {
                        List<string> secKeys = keyToColumns[properName];
                        foreach (string secKey in secKeys)
                        {
                            outRow[secKey] = row[secKey];
                        }
                    }
                }

                outData.Rows.Add(outRow);
            }


            // The "GUID" list and ColumnKey set above tell the pagination control how to treat the
            // GUID column.
            m_browserPagination.SetFromTable(outData, columns);
        }

        private void m_addNewTableBtn_Click(object sender, EventArgs e)
        {
            // Construct the dialog form.
            SimpleInputDialog dialog = new SimpleInputDialog();
            dialog.SetTitleAndQuestion("Add Table", "Please give the name of a new table for which you wish to add.");

            // Add controls.
            dialog.AddString("Table Name:", "");

            if (dialog.ShowDialog() == DialogResult.OK)            
            {
                string tableName = ((TextBox)(dialog.GetControls()[0])).Text;

                // The table is added to the current library, the table list is rebuilt through
                // SelectLibrary, the new table is selected, and then the library is published with
                // the table's context.
                LibraryTableComm newTabelComm = new LibraryTableComm();
                newTabelComm.Name = tableName;
                m_current.Add(newTabelComm);
                // SelectLibrary selects the first table, so SelectLibraryTable on the next line
                // switches to the new one.
                SelectLibrary(m_current);
                SelectLibraryTable(newTabelComm);
                m_current.Publish(newTabelComm.CurrentContext);
            }
        }

        private void m_removeTableBtn_Click(object sender, EventArgs e)
        {
        }

        private void m_insertBtn_Click(object sender, EventArgs e)
        {
            // Stays null when the dialog is cancelled, which skips the insert below.
            IDocumentComm selectedComm = null;

            // Use a dialog box with an object selector.
            SimpleInputDialog dialog = new SimpleInputDialog();
            dialog.SetTitleAndQuestion("Add Object To Library Table", "Please navigate to the object for which you wish to add.");

            // Set up inputs to object browser.
            dialog.AddObjectBrowser("Object:", typeof(IDocumentComm), m_app);

            if (dialog.ShowDialog() == DialogResult.OK)
            {
                // The object picker is the only control added, so it is at index 0.
                selectedComm = (IDocumentComm)((ObjectPickerCtrl)dialog.GetControls()[0]).SelectedItem;
            }

            if (selectedComm != null)
            {
                // Update library to reference this object in its listing.
                m_current.InsertInLibrary(m_currentTable.Name, selectedComm, m_app.CurrentContext);
            }
        }

        /// <summary>
        /// Writes every column of every row to the console, numbering rows from 0.
        /// </summary>
        protected void displayTableData(DataTable table)
        {
            int pos = 0;
            foreach (DataRow row in table.Rows)
            {
                Console.WriteLine("Row {0} =====================", pos++);
                foreach (DataColumn col in table.Columns)
                {
       
                    Console.WriteLine("{0} = {1}", col.ColumnName, row[col]);
                }
                Console.WriteLine("============================");
            }
        }

        private void m_pageSizeAllChk_CheckedChanged(object sender, EventArgs e)
        {
            // This only toggles the spinner; the page size itself changes on the next
            // RefreshBrowser.
            m_pageSizeSpn.Enabled = !m_pageSizeAllChk.Checked;
        }

        private void m_deleteBtn_Click(object sender, EventArgs e)
        {

        }

        private void m_inheritBtn_Click(object sender, EventArgs e)
        {

        }

        private void m_referenceBtn_Click(object sender, EventArgs e)
        {

        }

        private void m_columnList_SelectedIndexChanged(object sender, EventArgs e)
        {
            // SelectedIndex is -1 when nothing is selected, which takes the else branch.
            int index = m_columnList.SelectedIndex;
            if(index >= 0)
            {
                StringComm colComm = (StringComm)((CustomListItem)m_columnList.Items[index]).Object;
                m_columnFieldName.Text = colComm.Name;

                // Picks the type entry whose text equals the column's value; when none matches,
                // the previous type selection stays.
                foreach (object item in m_columnFieldType.Items)
                {
                    if (item.ToString() == colComm.Value)
                    {
                        m_columnFieldType.SelectedItem = item;
                        break;
                    }
                }
            }
            else
            {
                m_columnFieldName.Text = "";
                // Resets to the first type entry, which is Boolean in the designer's list.
                m_columnFieldType.SelectedIndex = 0;
            }

            // Edit is available only while a column is selected.
            m_editFieldBtn.Enabled = (index >= 0);
        }
    }
}

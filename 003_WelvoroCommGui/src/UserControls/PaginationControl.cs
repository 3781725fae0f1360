/*
 * Shows rows in a details list view one page at a time, with a page-size combo box, a page label
 * and Previous/Next buttons. The control never moves between pages itself: callers load a page
 * with SetFromTable or InitializePaginationData, update the label and buttons with SetPageInfo,
 * and respond to the raised events by loading another page. Call SetPageInfo before loading rows,
 * because row numbers are computed from the stored page and page size. Column captions link the
 * table to the list: header text, row dictionary keys and ColumnKey are all matched by caption.
 * Pressing the mouse on a row starts a drag whose text carries that row's key-column value.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using System.Linq;
using Welvoro.Comm.Gui.UtilityControls;

namespace Welvoro.Comm.Gui.UserControls
{
    class OutputEvent
    {
        public string Output { get; set; }
    }

    public partial class PaginatedListCtrl : UserControl
    {
        #region variables

        /// <summary>
        /// Caption of the column whose cell text identifies a row; used by GetSelectedIds and drag.
        /// </summary>
        private string m_colKey;
        /// <summary>
        /// Pixels per row, used only by GetMaximumVisible.
        /// </summary>
        private int m_height;
        /// <summary>
        /// Zero-based page index and page size as last given to SetPageInfo; a page size of 0 or
        /// less means all items.
        /// </summary>
        private int m_currentPage;
        private int m_maxRows;
        private bool m_allowMultiSelect;
        /// <summary>
        /// Caption to DataTable column name, for GetColumnName.
        /// </summary>
        private Dictionary<string, string> m_displayNameMap;
        /// <summary>
        /// DataTable column name to caption, used when building row dictionaries.
        /// </summary>
        private Dictionary<string, string> m_columnNameMap;
        #endregion

        #region properties

        /// <summary>
        /// Enum values are read as combo indices, in the designer's item order 10, 25, 50, 100,
        /// All.
        /// </summary>
        public PaginationCountControlValues PaginationCountMax
        {
            get { return (PaginationCountControlValues)m_numItemsCmb.SelectedIndex; }
            set { m_numItemsCmb.SelectedIndex = (int)value; }
        }

        public int ItemHeight
        {
            get { return m_height; }
            set { m_height = value; }
        }

        public string ColumnKey
        {
            get { return m_colKey; }
            set { m_colKey = value; }
        }

        public bool AllowMultiSelect
        {
            get { return m_allowMultiSelect; }
            set { m_allowMultiSelect = value; }
        }
        
        private bool m_allowDragging = true;
        public bool AllowDragging { get { return m_allowDragging; } set { m_allowDragging = value; } }

        /// <summary>
        /// Indices refer to rows of the page currently shown, not to the full data set; a new list
        /// is built on each get.
        /// </summary>
        public List<int> SelectedRows 
        {
            get
            {
                List<int> selectedRows = new List<int>();
                foreach (int row in m_itemsLst.SelectedIndices)
                {
                    selectedRows.Add(row);
                }
                return selectedRows;
            }
            set
            {
            }
        }

        #endregion

        #region delegates

        public event NextButtonClick OnNextButtonClick;
        public event PreviousButtonClick OnPreviousButtonClick;
        public event ColumnClick OnColumnClick;
        public event SelectedIndexChanged OnSelectedIndexChanged;
        public event PaginationCountChanged OnPaginationCountChanged;
        public event PaginationDragStarted OnPaginationDragStarted;
        public event PaginationDragEnded OnPaginationDragEnded;

        #endregion

        /// <summary>
        /// Index 2 selects "50", matching the initial m_maxRows of 50; no handlers are subscribed
        /// yet, so nothing is raised.
        /// </summary>
        public PaginatedListCtrl()
        {
            m_height = 13;
            InitializeComponent();
            m_itemsLst.FullRowSelect = true;
            m_itemsLst.Sorting = SortOrder.None;
            m_currentPage = 0;
            m_maxRows = 50;
            m_displayNameMap = new Dictionary<string, string>();
            m_columnNameMap = new Dictionary<string, string>();
            Anchor = (AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right) | AnchorStyles.Top;
            m_numItemsCmb.SelectedIndex = 2;
            m_itemsLst.HideSelection = false; // don't hide my selection when I click on another control
        }
        

        /// <summary>
        /// Integer division, e.g. a list 70 pixels high with ItemHeight 13 gives 5; ItemHeight must
        /// not be 0.
        /// </summary>
        public int GetMaximumVisible()
        {
            if (m_itemsLst.Height > 0)
            {
                return m_itemsLst.Height/ItemHeight;
            }
            return 0;
        }

        /// <summary>
        /// Throws KeyNotFoundException for a caption not loaded by SetFromTable.
        /// </summary>
        public string GetColumnName(string displayName)
        {
            return m_displayNameMap[displayName];
        }

        /// <summary>
        /// Visibility is stored as a bool in each column's Tag; RefreshColumnVisibility casts every
        /// Tag, so colVisibility should cover every column and must not be longer than colNames.
        /// </summary>
        public void SetColumnInfo(List<string> colNames, List<bool> colVisibility)
        {
            m_itemsLst.Columns.Clear();
            foreach (string col in colNames)
            {
                m_itemsLst.Columns.Add(col);
            }

            for (int i = 0; i < colVisibility.Count; i++)
            {
                if (!colVisibility[i])
                {
                    m_itemsLst.Columns[i].Tag = false;
                }
                else
                {
                    m_itemsLst.Columns[i].Tag = true;
                }
            }
        }

        /// <summary>
        /// Hidden columns get width 0 rather than being removed, so subitem indices stay aligned
        /// with column indices.
        /// </summary>
        public void RefreshColumnVisibility()
        {
            for (int i = 0; i < m_itemsLst.Columns.Count; i++)
            {
                if ((bool)m_itemsLst.Columns[i].Tag)
                {
                    m_itemsLst.Columns[i].AutoResize(ColumnHeaderAutoResizeStyle.HeaderSize);
                }
                else
                {
                    m_itemsLst.Columns[i].AutoResize(ColumnHeaderAutoResizeStyle.None);
                    m_itemsLst.Columns[i].Width = 0;
                }
            }
        }

        /// <summary>
        /// BeginUpdate and the layout suspensions prevent a redraw per added column and row; they
        /// are undone in reverse order at the end.
        /// </summary>
        public void SetFromTable(DataTable table, List<string> hiddenColumns)
        {
            this.SuspendLayout();
            m_itemsLst.SuspendLayout();
            m_itemsLst.BeginUpdate();

            List<string> columnsDisplayList = new List<string>();
            List<bool> visibilityList = new List<bool>();
            m_displayNameMap.Clear();

            // Column 0 has a blank header and holds the row number, so table columns start at list
            // column 1.
            columnsDisplayList.Add("");
            visibilityList.Add(true);
            foreach (DataColumn col in table.Columns)
            {
                m_displayNameMap[col.Caption] = col.ColumnName;
                m_columnNameMap[col.ColumnName] = col.Caption;
                columnsDisplayList.Add(col.Caption);
                // Hidden columns are matched by caption, not column name.
                visibilityList.Add(!hiddenColumns.Contains(col.Caption));
            }
            SetColumnInfo(columnsDisplayList, visibilityList);


            //load rows
            List<Dictionary<string, string>> rows = new List<Dictionary<string, string>>();
            foreach (DataRow row in table.Rows)
            {
                Dictionary<string, string> rowData = new Dictionary<string, string>();
                for (int i = 0; i < row.ItemArray.Length; i++ )
                {
                    // Keyed by caption so InitializePaginationData can match header text; DBNull
                    // becomes an empty string through ToString.
                    rowData[m_columnNameMap[table.Columns[i].ColumnName]] = row.ItemArray[i].ToString().Trim();
                }
                rows.Add(rowData);
            }

            InitializePaginationData(rows);

           

            m_itemsLst.EndUpdate();
            m_itemsLst.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        public void SetColumnState(int sortedCol, bool isAscending)
        {
            
        }

        /// <summary>
        /// The search starts at column 1 to skip the row-number column; the result is empty when no
        /// key is set or no header equals ColumnKey.
        /// </summary>
        public List<string> GetSelectedIds()
        {
            List<string> ids = new List<string>();
            if (string.IsNullOrEmpty(ColumnKey) || m_itemsLst.Columns.Count == 0)
            {
                return ids;
            }

            int columnIndex = 1;
            while (columnIndex < m_itemsLst.Columns.Count &&
                m_itemsLst.Columns[columnIndex].Text != ColumnKey) columnIndex++;
            if (columnIndex >= m_itemsLst.Columns.Count)
            {
                return ids;
            }

            foreach (ListViewItem item in m_itemsLst.SelectedItems)
            {
                ids.Add(item.SubItems[columnIndex].Text);
            }

            return ids;
        }
       
        /// <summary>
        /// Updates only the label and buttons; no rows are loaded here.
        /// </summary>
        public void SetPageInfo(int curPage, int maxRows, int totalItems)
        {
            m_currentPage = curPage;
            m_maxRows = maxRows;
            if (m_maxRows > 0)
            {
                // Ceiling division, e.g. 51 items at 25 per page gives 2 + 1 = 3 pages; with 0
                // items this gives 0 pages and both buttons disabled.
                int pages = totalItems/m_maxRows + (totalItems%m_maxRows != 0 ? 1 : 0);
                // curPage is zero-based, so it is shown plus one.
                m_countLbl.Text = string.Format("Page {0} of {1} ({2} total items)", curPage + 1, pages, totalItems);
                m_nextBtn.Enabled = curPage < pages - 1;
                m_previousBtn.Enabled = curPage > 0;
            }
            else if (totalItems > 0)
            {
                m_countLbl.Text = string.Format("Show all {0} items", totalItems);
                m_nextBtn.Enabled = false;
                m_previousBtn.Enabled = false;
            }
            else 
            {
                m_countLbl.Text = "Empty Catalog";
                m_nextBtn.Enabled = false;
                m_previousBtn.Enabled = false;
            }
        }

        /// <summary>
        /// ListView.Clear removes columns as well as items, so SetFromTable or SetColumnInfo must
        /// run again before rows are loaded.
        /// </summary>
        public void ClearTable()
        {
            this.SuspendLayout();
            m_itemsLst.SuspendLayout();
            m_itemsLst.BeginUpdate();

            m_displayNameMap.Clear();
            m_itemsLst.Clear();

            m_itemsLst.EndUpdate();
            m_itemsLst.ResumeLayout(true);
            this.ResumeLayout(true);
        }

        /// <summary>
        /// Expects columns already set; each row dictionary is keyed by header text.
        /// </summary>
        public void InitializePaginationData(List<Dictionary<string, string>> data)
        {
            m_itemsLst.Items.Clear();

            // Numbering continues across pages, e.g. page index 2 with 25 rows starts at 51; with
            // page size 0 it starts at 1.
            int count = m_currentPage * m_maxRows;
            foreach (Dictionary<string, string> row in data)
            {
                ListViewItem item = new ListViewItem(string.Format("{0}", ++count), 0);

                for (int i = 1; i < m_itemsLst.Columns.Count; i++)
                {
                    if (row.ContainsKey(m_itemsLst.Columns[i].Text))
                    {
                        item.SubItems.Add(row[m_itemsLst.Columns[i].Text]);
                    }
                    else
                    {
                        // A missing key still adds an empty cell so later cells stay under the
                        // right headers.
                        item.SubItems.Add(string.Empty);
                    }
                }

                m_itemsLst.Items.Add(item);
            }
            RefreshColumnVisibility();
        }

        /// <summary>
        /// These handlers only forward the control's event, with the inner control as sender.
        /// </summary>
        private void m_nextBtn_Click(object sender, EventArgs e)
        {
            if (OnNextButtonClick != null)
            {
                OnNextButtonClick(sender, e);
            }
        }

        private void m_previousBtn_Click(object sender, EventArgs e)
        {
            if (OnPreviousButtonClick != null)
            {
                OnPreviousButtonClick(sender, e);
            }
        }

        private void m_itemsLst_ColumnClick(object sender, ColumnClickEventArgs e)
        {
            if (OnColumnClick != null)
            {
                OnColumnClick(sender, e);
            }
        }

        private void m_itemsLst_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (OnSelectedIndexChanged != null)
            {
                OnSelectedIndexChanged(sender, e);
            }
        }

        /// <summary>
        /// Any mouse button press on a row starts a drag.
        /// </summary>
        private void m_itemsLst_MouseDown(object sender, MouseEventArgs e)
        {
            if (!AllowDragging || string.IsNullOrEmpty(ColumnKey)
                || m_itemsLst.Columns.Count == 0)
            {
                return;
            }

            List<string> ids = new List<string>();

            // Starts at 1 to skip the row-number column; if no header matches, columnIndex ends
            // equal to the column count and no id is added.
            int columnIndex = 1;
            while (columnIndex < m_itemsLst.Columns.Count && 
                m_itemsLst.Columns[columnIndex].Text != ColumnKey) columnIndex++;

            ListViewItem item = m_itemsLst.GetItemAt(e.X, e.Y);
            if (item != null)
            {
                m_itemsLst.BeginUpdate();
                // Only the pressed row stays selected, so the drag carries exactly one id.
                m_itemsLst.SelectedItems.Clear();
                item.Selected = true;
                if (item != null && item.SubItems.Count > columnIndex)
                {
                    ids.Add(item.SubItems[columnIndex].Text);
                }
                m_itemsLst.EndUpdate();
                // E.g. ColumnKey "Id" with cell "42" gives "ListBoxDrop_Key=Id:42"; with no id
                // found the text ends after the colon.
                string data = string.Format("ListBoxDrop_Key={0}:{1}", ColumnKey, string.Join(",", ids.ToArray()));

                if (OnPaginationDragStarted != null)
                {
                    OnPaginationDragStarted(sender, e);
                }

                // Repaints the new selection before DoDragDrop, which blocks until the drop
                // finishes.
                m_itemsLst.Refresh();

                m_itemsLst.DoDragDrop(data, DragDropEffects.Move);

                // Raised only after DoDragDrop returns, whether or not anything was dropped.
                if (OnPaginationDragEnded != null)
                {
                    OnPaginationDragEnded(sender, e);
                }
            }
        }

        /// <summary>
        /// Also raised when PaginationCountMax is set to a different value, since that changes the
        /// selected index.
        /// </summary>
        private void m_numItemsCmb_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (OnPaginationCountChanged != null)
            {
                OnPaginationCountChanged(sender, e);
            }
        }
    }
}

/*
 * Shows one page of rows from a library table in a PaginationView control, with sorting and
 * optional equality filters. The refresh does nothing beyond the base refresh until
 * SetIsReadyToPaginate(true) is called. After that, refreshValues counts the matching items,
 * clamps CurrentPage into the page range, builds the field lists, fetches one page and hands it to
 * the IPaginationView proxy. The Fire* methods raise the named command events that
 * HandleCommandEvent reacts to. HandleCommandEvent changes the page or sort state, then refreshes
 * and lays out again.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Diagnostics.CodeAnalysis;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    /// <summary>
    /// Singleton Panel to select Pagination period
    /// </summary>
    public class PaginationPanelViewSpec : PanelViewSpec
    {
        #region Fields

        /// <summary>
        /// LibraryName selects the library through CurrentMainApplication.GetLibrary. Its default
        /// is an empty string.
        /// </summary>
        private string m_libraryName;
        private string m_libraryTable;
        private bool m_isAscending;
        private bool m_allowMultiSelect;
        private string m_sortField;
        private int m_currentPage;
        private int m_numberItemsPerPage;
        private string m_displayFields;
        private string m_hiddenColumns;
        /// <summary>
        /// WhereValues and WhereFields are comma-separated lists matched by position. Value i is
        /// compared for equality with field i, and up to three pairs are used.
        /// </summary>
        private string m_whereValues;
        private string m_whereFields;
        private string m_searchResultFields;
        private string m_catalogName;
        /// <summary>
        /// This gate is false by default, and only SetIsReadyToPaginate changes it.
        /// </summary>
        private bool m_isReadyToPaginate;

        private bool m_allowDragOut = true;

        #endregion
        
        #region Properties 

        /// <summary>
        /// CatalogName selects the table whose column info, display fields and created state are
        /// used. The item count and the page query use TableName instead.
        /// </summary>
        public string CatalogName
        {
            get { return m_catalogName; }
            set { m_catalogName = value; }
        }

        [StateProperty(FieldTypes.Boolean)]
        [Category("PaginationPanelViewSpec")]
        [Description("If true, then the data is ascending.")]
        public virtual bool IsAscending
        {
            get { return m_isAscending; }
            set { m_isAscending = value; }
        }

        [StateProperty(FieldTypes.Boolean)]
        [Category("PaginationPanelViewSpec")]
        [Description("If true, then dragging out it allowed.")]
        public virtual bool AllowDragOut
        {
            get { return m_allowDragOut; }
            set { m_allowDragOut = value; }
        }

        [StateProperty(FieldTypes.Boolean)]
        [Category("PaginationPanelViewSpec")]
        [Description("If true, then dragging out it allowed.")]
        public virtual bool AllowMultiSelect
        {
            get { return m_allowMultiSelect; }
            set { m_allowMultiSelect = value; }
        }

        [StateProperty(FieldTypes.Text)]
        [Category("PaginationPanelViewSpec")]
        [Description("The field name to sort by.")]
        public virtual string SortField
        {
            get { return m_sortField; }
            set { m_sortField = value; }
        }

        [StateProperty(FieldTypes.Text)]
        [Category("PaginationPanelViewSpec")]
        [Description(".")]
        public virtual string LibraryName
        {
            get { return m_libraryName; }
            set { m_libraryName = value; }
        }

        [StateProperty(FieldTypes.Text)]
        [Category("PaginationPanelViewSpec")]
        [Description(".")]
        public virtual string DisplayFields
        {
            get { return m_displayFields; }
            set { m_displayFields = value; }
        }

        [StateProperty(FieldTypes.Text)]
        [Category("PaginationPanelViewSpec")]
        [Description(".")]
        public virtual string SearchResultFields
        {
            get { return m_searchResultFields; }
            set { m_searchResultFields = value; }
        }

        [StateProperty(FieldTypes.Text)]
        [Category("PaginationPanelViewSpec")]
        [Description(".")]
        public virtual string HiddenColumns
        {
            get { return m_hiddenColumns; }
            set { m_hiddenColumns = value; }
        }

        [StateProperty(FieldTypes.Text)]
        [Category("PaginationPanelViewSpec")]
        [Description(".")]
        public virtual string WhereValues
        {
            get { return m_whereValues; }
            set { m_whereValues = value; }
        }

        [StateProperty(FieldTypes.Text)]
        [Category("PaginationPanelViewSpec")]
        [Description(".")]
        public virtual string WhereFields
        {
            get { return m_whereFields; }
            set { m_whereFields = value; }
        }

        [StateProperty(FieldTypes.Text)]
        [Category("PaginationPanelViewSpec")]
        [Description(".")]
        public virtual string LibraryTableName
        {
            get { return m_libraryTable; }
            set { m_libraryTable = value; }
        }

        /// <summary>
        /// CurrentPage is zero-based. HandleCommandEvent can push it out of range, and
        /// refreshValues clamps it back once pagination is ready.
        /// </summary>
        [StateProperty(FieldTypes.Integer)]
        [Category("PaginationPanelViewSpec")]
        [Description("Current page.")]
        public virtual int CurrentPage
        {
            get { return m_currentPage; }
            set { m_currentPage = value; }
        }

        /// <summary>
        /// A value of zero or less means no paging: refreshValues then asks for every item,
        /// starting at row 0.
        /// </summary>
        [StateProperty(FieldTypes.Integer)]
        [Category("PaginationPanelViewSpec")]
        [Description(".")]
        public virtual int NumberItemsPerPage
        {
            get { return m_numberItemsPerPage; }
            set { m_numberItemsPerPage = value; }
        }

        #endregion Properties

        #region constructor

        /// <summary>
        /// The defaults give ascending order by "Name", 50 rows per page, the first page and no
        /// filter. DisplayFields is non-empty by default, so the fallback to the table's display
        /// fields is used only after it is cleared.
        /// </summary>
        public PaginationPanelViewSpec()
        {
            m_type                  = ControlTypes.PaginationView;
            m_isAscending           = true;
            m_sortField             = "Name";
            m_libraryName           = "";
            m_libraryTable          = "Default Catalog";
            m_displayFields         = "GUID,Name,Type";
            m_searchResultFields    = "GUID,Name,Type,FullType";
            m_hiddenColumns         = "GUID,Name,Type,FullType,CreationDate,Last Updated";
            m_numberItemsPerPage    = 50;
            m_currentPage           = 0;
            m_whereValues           = "";
            m_whereFields           = "";

            DragEnabled             = true;
            Dock                    = AlignmentTypes.DockFill;
        }

        #endregion

        #region Public Members

        /// <summary>
        /// Until this is called with true, refreshValues only runs the base refresh and never
        /// queries the library.
        /// </summary>
        public void SetIsReadyToPaginate(bool isReady)
        {
            m_isReadyToPaginate = isReady;
        }

        public override void RefreshValues(ICommContext context, bool recurse)
        {
            base.RefreshValues(context, recurse);
        }

        /// <summary>
        /// Each branch changes the page or sort state first, then calls RefreshValues and
        /// PerformLayout with recurse true, so the new page is loaded and shown. Command names that
        /// match no branch are ignored here and are not passed to the base.
        /// </summary>
        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            if ( args.CommandName == "PaginationNext" )
            {
                // Next and Previous change the backing field with no bounds check. For example,
                // Previous on page 0 gives -1, which the next ready refresh clamps back to 0.
                this.m_currentPage++;

                this.RefreshValues(args.Context, true);
                PerformLayout(args.Context, true);
            }
            else if ( args.CommandName == "PaginationPrevious")
            {
                m_currentPage--;

                this.RefreshValues(args.Context, true);
                PerformLayout(args.Context, true);
            }
            else if ( args.CommandName == "PaginationCountChanged")
            {
                // A change in page size resets to the first page, because the old page index may
                // no longer exist.
                this.CurrentPage = 0;

                this.RefreshValues(args.Context, true);
                PerformLayout(args.Context, true);
            }
            else if ( args.CommandName == "SortColumnPressed" )
            {
                // This cast expects the event data to hold a string under "SortField", as
                // FireSortColumnPressed supplies.
                string sortField = (string)args.Data["SortField"];

                // Pressing the current sort column flips the direction. Pressing a different
                // column switches to it in ascending order. Either way the view goes back to page
                // 0.
                if (sortField == this.SortField)
                    this.IsAscending = !this.IsAscending;
                else
                {
                    this.IsAscending = true;
                    this.SortField   = sortField;
                }

                this.CurrentPage = 0;

                this.RefreshValues(args.Context, true);
                PerformLayout(args.Context, true);
            }
        }

        #endregion

        #region virtuals

        protected override void rebuild(ICommContext context)
        {
            base.rebuild(context);
        }

        /// <summary>
        /// The result of base.activate is discarded: after refreshing with recurse true, this
        /// method always returns true.
        /// </summary>
        protected override bool activate(ICommContext context)
        {
            base.activate(context);

            this.RefreshValues(context, true);

            return true;
        }

        protected override void refreshValues(ICommContext context)
        {
            if (!m_isReadyToPaginate)
            {
                base.refreshValues(context);
                return;
            }

            // If no library matches LibraryName, the method returns before touching the proxy, so
            // the control keeps its last page info.
            ILibraryComm library = context.CurrentMainApplication.GetLibrary(LibraryName);

            if ( library == null )
                return;

            List<string> tableNames = library.GetTableNamesList(context);

            // If TableName is empty, or names no table in the library after GetProperName, the
            // first table in the library is used. If the library has no tables, TableName is left
            // as it is.
            if (tableNames.Count > 0)
            {
                if (string.IsNullOrEmpty(this.TableName) ||
                    !tableNames.Contains(StringUtilities.GetProperName(this.TableName)))
                   this.TableName = tableNames[0];
            }

            int totalItems = 0;

            // An empty WhereValues or the literal "Any" means no filter, so the plain count for
            // the table is used.
            if ( string.IsNullOrEmpty(this.WhereValues) || this.WhereValues == "Any" )
            {
                totalItems = library.GetCommCount(StringUtilities.GetProperName(this.TableName), context);
            }
            else
            {
                // The "WhereExpression" child is rebuilt on every filtered refresh, so no
                // operators or ids from an earlier filter carry over. The same child is read again
                // further down for the page query.
                if (this.Contains("WhereExpression"))
                    this.Remove("WhereExpression");

                this.Add("WhereExpression", new SQLExpressionComm());

                List<string> values = StringUtilities.SplitByComma(this.WhereValues);
                List<string> fields = StringUtilities.SplitByComma(this.WhereFields);

                ISQLExpressionComm top = (ISQLExpressionComm)this["WhereExpression"];

                top.TableName = StringUtilities.GetProperName(this.TableName);
                // The count query uses the library's ColumnPrefix. The page query further down
                // clears Prefix before it reuses this expression.
                top.Prefix    = library.ColumnPrefix;

                ISQLExpressionComm first  = null;
                ISQLExpressionComm second = null;

                // With one value, or when the second value is "Any", top itself becomes the single
                // equality. For example, WhereValues "Open,Any" with WhereFields "Status,Owner"
                // gives just Status = Open.
                if (values.Count == 1 || (values.Count > 1 && values[1] == "Any"))
                    first = top;
                else
                {
                    // With two or more real values, top becomes an And. Its left side holds the
                    // first equality and its right side holds the rest.
                    top.Operator = OperatorType.And;

                    first        = (ISQLExpressionComm)top["LeftExpression"];

                    // When there are exactly two values, or the third is "Any", the right side is
                    // the second equality. For example, "Open,Bob" gives And(Status = Open, Owner
                    // = Bob).
                    if (values.Count == 2 || (values.Count > 2 && values[2] == "Any"))
                    {
                        second = (ISQLExpressionComm)top["RightExpression"];
                    }
                    else
                    {
                        // With three real values, the right side is itself an And of the second
                        // and third equalities. Any values after the third are ignored.
                        ISQLExpressionComm secondWhere = (ISQLExpressionComm)top["RightExpression"];

                        secondWhere.Operator = OperatorType.And;

                        second = (ISQLExpressionComm)secondWhere["LeftExpression"];

                        ISQLExpressionComm secondSecondWhere = (ISQLExpressionComm)secondWhere["RightExpression"];

                        secondSecondWhere.Operator = OperatorType.Equals;
                        // fields[2] must exist whenever a third value is used. WhereFields needs
                        // at least as many entries as the values it applies to.
                        secondSecondWhere.LeftId   = StringUtilities.GetFinalProperShortName(fields[2]);
                        secondSecondWhere.RightId  = values[2];
                    }

                    second.Operator = OperatorType.Equals;
                    second.LeftId   = StringUtilities.GetFinalProperShortName(fields[1]);
                    second.RightId  = values[1];
                }

                first.Operator = OperatorType.Equals;
                // Field names go through GetFinalProperShortName before they are used as the
                // left-hand id, and values are used as given.
                first.LeftId   = StringUtilities.GetFinalProperShortName(fields[0]);
                first.RightId  = values[0];

                totalItems = library.GetCommCountWhere(top, context);
            }

            // This stays 1 when there are no items or the page size is zero or less, and
            // CurrentPage is then forced to 0.
            int totalPages = 1;

            if ( NumberItemsPerPage > 0 && totalItems > 0)
            {
                // This is ceiling division. For example, 101 items at 50 per page gives 2 + 1 = 3
                // pages, and a stored page of 5 is clamped to 2 while -1 becomes 0.
                totalPages   = totalItems/NumberItemsPerPage + ((totalItems%NumberItemsPerPage) != 0 ? 1 : 0);
                CurrentPage = Math.Min(Math.Max(this.m_currentPage, 0), totalPages - 1);
 
            }
            else
            {
                CurrentPage = 0;
            }
            
            DataTable newData = null;

            // The method leaves here if CatalogName names no table in the library. The clamped
            // page has already been set, but the proxy is not updated.
            if (library == null || !library.Contains(CatalogName))
                return;

            ILibraryTableComm table            = library.GetTable(CatalogName, context);

            List<Dictionary<string,object>> columns = table.GetColumnInfo(context);

            Dictionary<string, int> lookupDict   = new Dictionary<string, int>();
            Dictionary<string, int> lookupFields = new Dictionary<string, int>();

            // Columns with a non-empty Expression are skipped, so only plain stored columns can be
            // looked up by field name.
            for (int i = 0; i < columns.Count; i++)
            {
                string fieldName    = StringUtilities.ConvertObjectToString(columns[i]["Name"]);
                string properName   = StringUtilities.ConvertObjectToString(columns[i]["ProperName"]);
                string displayName  = StringUtilities.ConvertObjectToString(columns[i]["ProperShortName"]);

                IDataColumnComm col = table.GetColumn(fieldName, context);

                if ( col != null && string.IsNullOrEmpty(col.Expression) )
                {
                    lookupDict  [fieldName] = i;

                    // Each FieldName is stored twice, once as given and once with spaces removed.
                    // A name such as "Last Updated" is then found under both spellings, matching
                    // the space-stripped names looked up below.
                    lookupFields[StringUtilities.ConvertObjectToString(columns[i]["FieldName"])] = i;
                    
                    lookupFields[StringUtilities.ConvertObjectToString(columns[i]["FieldName"]).Replace(" ", "")] = i;
                }
            }

            List<string> displayFields      = StringUtilities.SplitByComma(this.DisplayFields);

            List<string> searchResultFields = StringUtilities.SplitByComma(this.SearchResultFields);

            // The table's own DisplayFields are used only when this spec's DisplayFields splits to
            // an empty list. Each name has its spaces removed and is mapped to the column's
            // ProperShortName.
            if (displayFields.Count == 0 && !string.IsNullOrEmpty(table.DisplayFields))
            {
                List<string> display = StringUtilities.SplitByComma(table.DisplayFields);

                foreach (string item in display)
                {
                    if (!string.IsNullOrEmpty(item) && item.Trim().Length > 0)
                    {
                        string cleanItem = item.Replace(" ", "");

                        // The loop stops at the first name with no matching column. Names after it
                        // are dropped, even ones that would match.
                        if (!lookupFields.ContainsKey(cleanItem))
                            break;

                        displayFields.Add(StringUtilities.ConvertObjectToString(columns[lookupFields[cleanItem]]["ProperShortName"]));
                    }
                }
            }

            // SearchResultFields falls back to the table's WhereByColumnFields in the same way,
            // and it also stops at the first unmatched name.
            if (searchResultFields.Count == 0 && !string.IsNullOrEmpty(table.WhereByColumnFields))
            {
                List<string> searchResults = StringUtilities.SplitByComma((table).WhereByColumnFields);

                foreach (string item in searchResults)
                {
                    if (!string.IsNullOrEmpty(item) && item.Trim().Length > 0)
                    {
                        string cleanItem = item.Replace(" ", "");

                        if (!lookupFields.ContainsKey(cleanItem))
                            break;

                        searchResultFields.Add(StringUtilities.ConvertObjectToString(columns[lookupFields[cleanItem]]["ProperShortName"]));
                    }
                }
            }
            

            // This is the zero-based row offset. For example, page 2 at 50 rows per page starts at
            // row 100.
            int start  = this.CurrentPage * this.NumberItemsPerPage;
            int number = this.NumberItemsPerPage;

            // With no page size, the whole count is requested. CurrentPage was forced to 0 above,
            // so start is 0.
            if (this.NumberItemsPerPage <= 0)
                number = totalItems;

            // The cast assumes ControlProxy implements IPaginationView. If there is no proxy yet,
            // no data is fetched.
            IPaginationView proxy = (IPaginationView) this.ControlProxy;

            if ( proxy == null )
                return;

            // If the catalog table has not been created, the proxy is told there are zero items on
            // page 0 at size 0, and no query runs.
            if ( table.HasCreatedTable )
            {
                if ( string.IsNullOrEmpty(this.WhereValues) || WhereValues == "Any" )
                {
                    // The search result fields are turned into proper strings and then into proper
                    // short strings before they are passed as the columns to fetch.
                    newData =
                        library.GetPagedCommList(start,
                                                  number,
                                                  this.SortField,
                                                  this.IsAscending,
                                                  this.TableName,
                                                  DataUtilities.MakeAllProperShortStrings(DataUtilities.MakeAllProperStrings(searchResultFields)),
                                                  context);
                }
                else
                {
                    // This reuses the expression built during the count. The earlier branch ran
                    // under the same WhereValues test, so it is present here.
                    ISQLExpressionComm sqlTop = (ISQLExpressionComm)this["WhereExpression"];

                    sqlTop.Prefix = string.Empty;

                    newData =
                        library.GetPagedCommListWhere(start,
                                                      number,
                                                      this.SortField,
                                                      this.IsAscending,
                                                      sqlTop,
                                                      DataUtilities.MakeAllProperShortStrings(DataUtilities.MakeAllProperStrings(searchResultFields)),
                                                      context);
                }

                // The page info is set before the rows are pushed, and it uses the page index
                // after clamping.
                proxy.SetPageInfo(this.CurrentPage, this.NumberItemsPerPage, totalItems);

                this.updatePaginationForPresentation(newData, searchResultFields, displayFields, context);

            }
            else
            {
                proxy.SetPageInfo(0, 0, 0);
            }
        }

        #endregion // virtuals

        /// <summary>
        /// This raises "PaginationCountChanged" and puts the current page size under "Pagination
        /// Count". fireEvent is passed unchanged to FireEvent.
        /// </summary>
        public virtual void FirePaginationCountChanged(bool fireEvent)
        {
            Dictionary<string, object> data = new Dictionary<string, object>();

            data["Pagination Count"] = this.NumberItemsPerPage;

            CommandEventArgs args = new CommandEventArgs("PaginationCountChanged", this, CurrentContext, data);

            FireEvent(args, fireEvent);
        }

        /// <summary>
        /// The event names raised by these methods are the same strings HandleCommandEvent compares
        /// against.
        /// </summary>
        public virtual void FirePaginationNext(bool fireEvent)
        {
            Dictionary<string, object> data = new Dictionary<string, object>();

            CommandEventArgs args = new CommandEventArgs("PaginationNext", this, CurrentContext, data);

            FireEvent(args, fireEvent);
        }

        public virtual void FirePaginationPrevious(bool fireEvent)
        {
            Dictionary<string, object> data = new Dictionary<string, object>();

            CommandEventArgs args = new CommandEventArgs("PaginationPrevious", this, CurrentContext, data);

            FireEvent(args, fireEvent);
        }

        /// <summary>
        /// The sort field travels in the event data under "SortField", where the sort branch of
        /// HandleCommandEvent reads it.
        /// </summary>
        public virtual void FireSortColumnPressed(string sortField, bool fireEvent)
        {
            Dictionary<string, object> data = new Dictionary<string, object>();

            data["SortField"] = sortField;

            CommandEventArgs args = new CommandEventArgs("SortColumnPressed", this, CurrentContext, data);

            FireEvent(args, fireEvent);
        }

        #region privates

        /// <summary>
        /// This looks up the library and catalog table again by name, so it expects both to exist.
        /// Its caller has already checked both.
        /// </summary>
        void updatePaginationForPresentation(DataTable data, List<string> fieldsToInclude, List<string> fieldsToDisplay, ICommContext context)
        {
            ILibraryTableComm table            = context.CurrentMainApplication.GetLibrary(LibraryName).GetTable(CatalogName, context);
            IPaginationView   proxy            = (IPaginationView)ControlProxy;

            if (table.HasCreatedTable)
            {
                // The processed table gets the hidden columns from the backing field and the
                // display field list. The proxy then gets the same hidden list again, read through
                // the HiddenColumns property.
                DataTable processed = table.GetProcessedTable(data, StringUtilities.SplitByComma(m_hiddenColumns),
                                                              fieldsToDisplay,
                                                              context);

                proxy.SetFromTable(processed, StringUtilities.SplitByComma(HiddenColumns));
            }
        }

        #endregion
    }
}

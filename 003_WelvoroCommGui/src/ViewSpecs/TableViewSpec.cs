using System;
using System.Collections.Generic;
using System.ComponentModel;
using Welvoro.Comm.Base;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Context;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui.Interfaces;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    /// <summary>
    /// Lists the items found at DataPath, optionally narrowed to children of WantType, as one row
    /// per item with one cell per ColumnViewSpec.
    /// </summary>
    public class TableViewSpec : NodeViewSpec
    {
        string m_wantType;

        [StateProperty(FieldTypes.Text)]
        [Category("TableViewSpec")]
        [Description("Only include items of this type.")]
        public virtual string WantType
        {
            get { return m_wantType; }
            set { m_wantType = value; }
        }

        string m_filter;

        [StateProperty(FieldTypes.Text)]
        [Category("TableViewSpec")]
        [Description("Only include items with this filter.")]
        public virtual string Filter
        {
            get { return m_filter; }
            set { m_filter = value; }
        }

        string m_sortBy;

        [StateProperty(FieldTypes.Text)]
        [Category("TableViewSpec")]
        [Description(".")]
        public virtual string SortBy
        {
            get { return m_sortBy; }
            set { m_sortBy = value; }
        }

        bool m_sortAsc;

        [StateProperty(FieldTypes.Boolean)]
        [Category("TableViewSpec")]
        [Description(".")]
        public virtual bool SortAsc
        {
            get { return m_sortAsc; }
            set { m_sortAsc = value; }
        }

        bool m_showLineNumbers;

        [StateProperty(FieldTypes.Boolean)]
        [Category("TableViewSpec")]
        [Description("")]
        public virtual bool ShowLineNumbers
        {
            get { return m_showLineNumbers; }
            set { m_showLineNumbers = value; }
        }

        bool m_canSort;

        [StateProperty(FieldTypes.Boolean)]
        [Category("TableViewSpec")]
        [Description("")]
        public virtual bool CanSort
        {
            get { return m_canSort; }
            set { m_canSort = value; }
        }

        public TableViewSpec()
        {
            m_type = ControlTypes.Table;
        }

        public List<ColumnViewSpec> GetColumns()
        {
            return this.GetCommChildren<ColumnViewSpec>(false);
        }

        public override List<ICommBase> GetData(ICommContext context)
        {
            List<ICommBase> data = new List<ICommBase>();
            if (!string.IsNullOrEmpty(this.DataPath))
            {
                data = SearchManager.Instance.PathSearch(this.DataPath, context);
            }

            if (!string.IsNullOrEmpty(WantType))
            {
                List<ICommBase> wantedChildren = new List<ICommBase>();
                foreach (ICommBase d in data)
                {
                    // Every item found on the path is cast to ContainerComm when WantType is set,
                    // so the path must resolve to containers.
                    wantedChildren.AddRange(((ContainerComm)d).GetCommChildrenByType(WantType, true));
                }
                return wantedChildren;
            }

            return data;
        }

        public override void Reset(ICommContext context, bool recurse)
        {
            base.Reset(context, recurse);

            // the super class selects the id in the table if there is one, but here we set the
            // selection to the SelectedId
            if (!string.IsNullOrEmpty(SelectedId) && ControlProxy.SelectedId != SelectedId)
            {
                ControlProxy.SelectedId = SelectedId;
            }
        }

        protected override void refreshValues(ICommContext context)
        {            
            if (this.ControlProxy == null)
                return;

            context.CurrentNode = this;
            List<ICommBase> data = GetData(context);
            List<ColumnViewSpec> columns = GetColumns();
            List<List<object>> rows = new List<List<object>>();

            if (columns.Count > 0)
            {
                foreach (ICommBase comm in data)
                {
                    List<object> row = new List<object>();
                    foreach (ColumnViewSpec col in columns)
                    {
                        object rawvalue = null;
                        if (!string.IsNullOrEmpty(col.Expression))
                        {
                            // evaluate the expression
                            rawvalue = col.GetCellValue(comm, context);
                        }
                        else
                        {
                            // this deals with a bug where if we have 'Name' as a property, we need to give GetPropertyOrAtomValue
                            // the label, not the name, of the BaseComm we are interested in. If we don't do this,
                            // we can have trouble when we try to recover the label, which is used commonly in spec forms to find
                            // the corresponding parameter for the view spec. This bug was causing it to apply the root display path of
                            // this viewspec for all potential children and bomb out.

                            rawvalue = (comm is IContainerComm) ? ((IContainerComm)comm).GetPropertyOrAtomValue(col.Name) :
                                    (col.Name == "Name")  ? new GuidPath(comm).GetPathAfterLastGuid().Replace('/', '.') : comm.GetProperty(col.Name);
                        }

                        if (col.DataType == FieldTypes.Date)
                        {
                            // A missing date is left blank.
                            if (rawvalue == null)
                                row.Add(DBNull.Value);
                            else
                                row.Add(rawvalue.ToString().ConvertStringToObject(typeof(DateTime)));
                        }
                        else
                        {
                            if (rawvalue == null)
                                row.Add("<<NULL>>");
                            else
                                row.Add(rawvalue.ToString().StripTags().ConsolidateWhitespace().Trim());
                        }
                    }
                    rows.Add(row);
                }
            }
            ((ITable)this.ControlProxy).SetRowData(rows);

            // refresh the selection in case when we loaded rows we lost it
            if (!string.IsNullOrEmpty(SelectedId))
            {
                // Setting new row data can drop the selection, so it is set again afterwards.
                ControlProxy.SelectedId = SelectedId;
            }

            base.refreshValues(context);
        }
    }
}

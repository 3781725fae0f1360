/*
 * Extends a data cell into a table column with size, position, sort, filter and heading settings,
 * all persisted as state properties. The column adds itself to the expression variables as column,
 * so cell and heading expressions both see it. GetHeadingLabel runs HeadingExpression when one is
 * set and otherwise falls back to the plain Label.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Extensions
{
    using Base;
    public class DataColumnComm : DataCellComm, IDataColumnComm
    {
        protected ColumnSizeType m_colType;
        protected float m_size;
        /// <summary>
        /// Starts at -1 until a position is assigned.
        /// </summary>
        protected int m_preferredPosition = -1;
        protected string m_headingExpression;
        protected string m_headingExpressionVariable;
        /// <summary>
        /// Columns are sortable unless this is set to false.
        /// </summary>
        protected bool m_canSort = true;
        protected string m_columnFilterExpression;
        protected CellExpressionParseType m_headingExpressionParseType;

        [StateProperty(FieldTypes.Float)]
        [System.ComponentModel.Category("ColumnViewSpec"),
        System.ComponentModel.Description(".")]
        public virtual float ColumnSize { get { return m_size; } set { m_size = value; } }
        [StateProperty(FieldTypes.Integer)]
        [System.ComponentModel.Category("ColumnViewSpec"),
        System.ComponentModel.Description(".")]
        public virtual int PreferredPosition { get { return m_preferredPosition; } set { m_preferredPosition = value; } }
        [StateProperty(FieldTypes.String10)]
        [System.ComponentModel.Category("ColumnViewSpec"),
        System.ComponentModel.Description(".")]
        public virtual ColumnSizeType ColumnType { get { return m_colType; } set { m_colType = value; } }
        [StateProperty(FieldTypes.Text)]
        [System.ComponentModel.Category("ColumnViewSpec"),
        System.ComponentModel.Description(".")]
        public virtual string HeadingExpression { get { return m_headingExpression; } set { m_headingExpression = value; } }
        [StateProperty(FieldTypes.Text)]
        [System.ComponentModel.Category("ColumnViewSpec"),
        System.ComponentModel.Description(".")]
        public virtual string HeadingExpressionVariable { get { return m_headingExpressionVariable; } set { m_headingExpressionVariable = value; } }
        [StateProperty(FieldTypes.String50)]
        [System.ComponentModel.Category("ColumnData"),
        System.ComponentModel.Description("Expression type.")]
        public virtual CellExpressionParseType HeadingExpressionParseType { get { return m_headingExpressionParseType; } set { m_headingExpressionParseType = value; } }
        [StateProperty(FieldTypes.Boolean)]
        [System.ComponentModel.Category("ColumnViewSpec"),
        System.ComponentModel.Description(".")]
        public virtual bool CanSort { get { return m_canSort; } set { m_canSort = value; } }
        [StateProperty(FieldTypes.Text)]
        [System.ComponentModel.Category("ColumnViewSpec"),
        System.ComponentModel.Description(".")]
        public string ColumnFilterExpression { get { return m_columnFilterExpression; } set { m_columnFilterExpression = value; } }

        public DataColumnComm() : base()
        {
            // Every column sets the inherited m_isContainerNotDB to true on construction, before
            // any state is loaded.
            m_isContainerNotDB = true;
        }

        public override Dictionary<string, object> GetVariables(Dictionary<string, object> extras, ICommContext context)
        {
            var retVal = base.GetVariables(extras, context);
            // Indexer assignment, so column replaces any same-named extra. The base keys context,
            // cell and app are already present.
            retVal["column"] = this;

            return retVal;
        }

        public virtual string GetHeadingLabel(ICommContext context)
        {
            // A null or empty heading expression falls back to Label, which may itself be null.
            if (!string.IsNullOrEmpty(HeadingExpression))
            {
                // Unlike GetCellValue, no input variable is added here, so a heading expression
                // has no input to refer to.
                return context.CurrentApplication.RunGenericExpression<string>(HeadingExpression, GetVariables(new Dictionary<string, object>(), context), context);
            }
            else
            {
                return Label;
            }
        }

        /// <summary>
        /// Hides the inherited GetEnumerator but still enumerates the same m_dataList.
        /// </summary>
        public new IEnumerator GetEnumerator()
        {
            return m_dataList.GetEnumerator();
        }
    }
}

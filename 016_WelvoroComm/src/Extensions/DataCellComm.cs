/*
 * Describes one data cell: its label, type, units, and an expression whose result is the cell's
 * value. GetVariables builds the named values an expression can see. GetCellValue adds the input
 * object and runs Expression through the current application's RunGenericExpression. Subclasses
 * extend the variable set by overriding GetVariables. The additional expression variables are
 * persisted as one comma-joined string and split back into a list when set.
 */
using System.Collections;
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Extensions
{
    public class DataCellComm : ContainerComm, IDataCellComm
    {
        /// <summary>
        /// Starts at -1 until a width is assigned.
        /// </summary>
        protected int m_maxWidth = -1;
        protected FieldTypes m_dataType;
        protected string m_expression;
        protected string m_expressionVariable;
        protected List<string> m_expressionVariables;
        protected string m_label;
        protected string m_quantity;
        protected string m_units;
        protected CellExpressionParseType m_expressionParseType;
        [StateProperty(FieldTypes.Integer)]
        public virtual int MaxWidth { get { return m_maxWidth; } set { m_maxWidth = value; } }
        [StateProperty(FieldTypes.String20)]
        public virtual FieldTypes DataType { get { return m_dataType; } set { m_dataType = value; } }
        [StateProperty(FieldTypes.Text)]
        public virtual string Label { get { return m_label; } set { m_label = value; } }
        [StateProperty(FieldTypes.Text)]
        public virtual string Expression { get { return m_expression; } set { m_expression = value; } }
        [StateProperty(FieldTypes.Text)]
        public virtual string ExpressionVariable { get { return m_expressionVariable; } set { m_expressionVariable = value; } }
        [StateProperty(FieldTypes.Text)]
        public virtual string AdditionalExpressionVariables { get { return StringUtilities.JoinByComma(m_expressionVariables); } set { m_expressionVariables = StringUtilities.SplitByComma(value); } }
        [StateProperty(FieldTypes.Text)]
        public string Quantity { get { return m_quantity; } set { m_quantity = value; } }
        [StateProperty(FieldTypes.Text)]
        public string Units { get { return m_units; } set { m_units = value; } }
        [StateProperty(FieldTypes.String50)]
        [System.ComponentModel.Category("DataCell"),
        System.ComponentModel.Description("Expression type.")]
        public virtual CellExpressionParseType ExpressionParseType { get { return m_expressionParseType; } set { m_expressionParseType = value; } }

        public DataCellComm() : base()
        {
            // Lets AdditionalExpressionVariables be read before it has ever been set.
            m_expressionVariables = new List<string>();
        }

        public virtual Dictionary<string, object> GetVariables(Dictionary<string, object> extras, ICommContext context)
        {
            // Copies extras first and then sets context, cell and app through the indexer, so
            // those three keys replace any same-named entries from extras.
            var variables = new Dictionary<string, object>(extras)
            {
                ["context"] = context,
                ["cell"] = this,
                ["app"] = context.CurrentMainApplication 
            };

            return variables;
        }

        public virtual string GetCellValue(ICommBase input, ICommContext context)
        {
            return GetCellValue<string>(input, context);
        }

        public virtual T GetCellValue<T>(ICommBase input, ICommContext context)
        {
            var variables = GetVariables(new Dictionary<string, object>(), context);
            // Uses Add rather than the indexer, so this throws if GetVariables or an override
            // already supplied an "input" key.
            variables.Add("input", input);

            // The expression runs on CurrentApplication, while the app variable holds
            // CurrentMainApplication.
            return context.CurrentApplication.RunGenericExpression<T>(Expression, variables, context);
        }

        /// <summary>
        /// Enumerates the children kept in the inherited m_dataList.
        /// </summary>
        public IEnumerator GetEnumerator()
        {
            return m_dataList.GetEnumerator();
        }
    }
}

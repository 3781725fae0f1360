/*
 * Describes one column of a data view: its sizing, sort and position settings, the expressions
 * that compute each cell and the heading, and its quantity and unit text. Each setting is a
 * StateProperty-marked property backed by a protected field. GetCellValue passes Expression to the
 * current application's RunGenericExpression, with locals naming the context, this column as
 * "table" and the row input. GetHeadingLabel runs HeadingExpression the same way, using the locals
 * built by GetVariables. It falls back to Label when the heading expression is null or empty.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;

using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Gui.ViewSpecs
{
	public class ColumnViewSpec : NullProxyViewSpec, IDataColumnComm
	{
		protected ColumnSizeType m_colType;
		protected float m_size;
		/// <summary>
		/// Starts at -1; this class only stores the value and applies no width limit itself.
		/// </summary>
		protected int m_maxWidth = -1;
		
		/// <summary>
		/// Columns are sortable until CanSort is set to false.
		/// </summary>
		protected bool m_canSort = true;
		protected FieldTypes m_dataType;
		/// <summary>
		/// Starts at -1 like MaxWidth; the value is only stored here.
		/// </summary>
		protected int m_preferredPosition = -1;
		
		protected string m_expression;
		protected string m_expressionVariable;
		protected CellExpressionParseType m_expressionParseType;
		protected string m_headingExpression;
		protected string m_headingExpressionVariable;
		protected CellExpressionParseType m_headingExpressionParseType;
		
		protected string m_quantity;
		protected string m_units;

		/// <summary>
		/// Holds the names parsed from AdditionalExpressionVariables; the constructor creates it
		/// empty so the getter has a list to join before any value is set.
		/// </summary>
		protected List<string> m_expressionVariables;
		
		public ColumnViewSpec()
			: base()
		{
			m_expressionVariables = new List<string>();
		}
		
		protected string m_columnFilterExpression;
		
		[StateProperty(FieldTypes.Float|FieldTypes.Float)]
		public virtual float ColumnSize
		{
			get { return m_size; }
			set { m_size = value; }
		}
		
		[StateProperty(FieldTypes.Integer|FieldTypes.Integer)]
		public virtual int MaxWidth
		{
			get { return m_maxWidth; }
			set { m_maxWidth = value; }
		}
		
		[StateProperty(FieldTypes.Integer|FieldTypes.Integer)]
		public virtual int PreferredPosition
		{
			get { return m_preferredPosition; }
			set { m_preferredPosition = value; }
		}

		[StateProperty(FieldTypes.StringList|FieldTypes.Text)]
		public virtual ColumnSizeType ColumnType
		{
			get { return m_colType; }
			set { m_colType = value; }
		}
		
		[StateProperty(FieldTypes.Text|FieldTypes.Text)]
		public virtual FieldTypes DataType
		{
			get { return m_dataType; }
			set { m_dataType = value; }
		}
		
		[StateProperty(FieldTypes.Text|FieldTypes.Text)]
		public virtual string Expression
		{
			get { return m_expression; }
			set { m_expression = value; }
		}
		
		[StateProperty(FieldTypes.Text|FieldTypes.Text)]
		public virtual string HeadingExpression
		{
			get { return m_headingExpression; }
			set { m_headingExpression = value; }
		}
		
		[StateProperty(FieldTypes.Text|FieldTypes.Text)]
		[Category("ColumnViewSpec")]
		[Description(".")]
		public virtual string HeadingExpressionVariable
		{
			get { return m_headingExpressionVariable; }
			set { m_headingExpressionVariable = value; }
		}

		[Category("ColumnData")]
		[Description("Expression type.")]
		[StateProperty(FieldTypes.StringList|FieldTypes.Text)]
		public virtual CellExpressionParseType HeadingExpressionParseType
		{
			get { return m_headingExpressionParseType; }
			set { m_headingExpressionParseType = value; }
		}
		
		[StateProperty(FieldTypes.Boolean|FieldTypes.Boolean)]
		[Category("ColumnViewSpec")]
		[Description(".")]
		public virtual bool CanSort
		{
			get { return m_canSort; }
			set { m_canSort = value; }
		}
		
		/// <summary>
		/// Exposes m_expressionVariables as one comma-joined string: setting "a,b" replaces the
		/// whole list through SplitByComma rather than appending, and the getter joins it back with
		/// JoinByComma.
		/// </summary>
		[StateProperty(FieldTypes.Text|FieldTypes.Text)]
		public virtual string AdditionalExpressionVariables
		{
			get { return StringUtilities.JoinByComma(m_expressionVariables); }
			set { m_expressionVariables = StringUtilities.SplitByComma(value); }
		}
		
		[StateProperty(FieldTypes.Text|FieldTypes.Text)]
		public virtual string ExpressionVariable
		{
			get { return m_expressionVariable; }
			set { m_expressionVariable = value; }
		}

		[StateProperty(FieldTypes.StringList|FieldTypes.Text)]
		public virtual CellExpressionParseType ExpressionParseType
		{
			get { return m_expressionParseType; }
			set { m_expressionParseType = value; }
		}
		
		[StateProperty(FieldTypes.Text|FieldTypes.Text)]
		public string Quantity
		{
			get { return m_quantity; }
			set { m_quantity = value; }
		}
		
		[StateProperty(FieldTypes.Text|FieldTypes.Text)]
		public string Units
		{
			get { return m_units; }
			set { m_units = value; }
		}
		
		[StateProperty(FieldTypes.Text|FieldTypes.Text)]
		public string ColumnFilterExpression
		{
			get { return m_columnFilterExpression; }
			set { m_columnFilterExpression = value; }
		}
		
		/// <summary>
		/// String shortcut that delegates to the generic GetCellValue with T set to string.
		/// </summary>
		public virtual string GetCellValue(ICommBase input, ICommContext context)
		{
			return GetCellValue<string>(input, context);
		}
		
		/// <summary>
		/// Evaluates Expression for one row. The locals dictionary is new on every call, so
		/// "context", "table" (this column) and "input" always refer to this call's arguments.
		/// These keys differ from GetVariables, which supplies "view" and "app" instead of "table"
		/// and "input".
		/// </summary>
		public virtual T GetCellValue<T>(ICommBase input, ICommContext context)
		{
			Dictionary<string, object> locals = new Dictionary<string, object>();
			locals.Add("context", context);
			locals.Add("table", this);
			locals.Add("input", input);
			
			return context.CurrentApplication.RunGenericExpression<T>(this.Expression, locals, context);
		}

		public virtual string GetHeadingLabel(ICommContext context)
		{
			// check
			if (!string.IsNullOrEmpty(this.HeadingExpression))
			{
				// locals, extras
				Dictionary<string, object> locals = GetVariables(new Dictionary<string, object>(), context);
				// Runs HeadingExpression as the expression.
				return context.CurrentApplication.RunGenericExpression<string>(this.HeadingExpression, locals, context);
			}
			else
			{
				// With no heading expression the column's Label is returned unchanged.
				return this.Label;
			}
		}

		/// <summary>
		/// Copies extras into a new dictionary, so the caller's dictionary is left unchanged, then
		/// sets "context", "view" and "app". Because the indexer is used, these three keys
		/// overwrite same-named entries instead of throwing. For example, extras {"view": x, "n":
		/// 1} gives {"view": this, "n": 1, "context": context, "app": main application}.
		/// </summary>
		public virtual Dictionary<string, object> GetVariables(Dictionary<string, object> extras, ICommContext context)
		{
			// globals
			Dictionary<string, object> globals = new Dictionary<string, object>(extras);
			globals["context"] = context;
			globals["view"] = this;
			globals["app"] = context.CurrentMainApplication;
			return globals;
		}
		
	}
}

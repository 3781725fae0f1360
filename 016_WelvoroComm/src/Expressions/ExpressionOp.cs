/*
 * Base for two-operand expressions: adds a Right child beside the inherited Left and builds an
 * infix text form. When a subclass does not recognise the operand types, it returns both results
 * as a pair.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Utils;
using System.Collections.Generic;
using Welvoro.Comm.Context;
using System.Collections;

namespace Welvoro.Comm.Expressions
{
    public abstract class ExpressionOp : ExpressionGroup, IExpressionOp
    {
        #region IExpressionRight Members
        /// <summary>
        /// Like Left, stored as the container child named "Right" and null when absent.
        /// </summary>
        public IExpressionBase Right { get { return Contains("Right") ? (IExpressionBase)this["Right"] : null; } set { this["Right"] = value; } }
        #endregion

        #region ExpressionBase Members
        [StateProperty(FieldTypes.Text)]
        public override string Text
        {
            get
            {
                // With value children "a" and "b", the equality operator reads "((a) == (b))".
                return "(" + Left.Text + " " + OperatorText + " " + Right.Text + ")";
            }
        }
        #endregion
        #region public methods

        public ExpressionOp() : base()
        { 
        }
        public override object Execute(ICommContext context)
        {
            object left = Left.Execute(context);
            object right = Right.Execute(context);
            // Subclasses call this as their fallback, so both operands run again and the caller
            // receives an object[] of length two instead of a bool.
            return new object[]{ left, right };
        }
        IEnumerator IEnumerable.GetEnumerator()
        {
            return m_dataList.GetEnumerator();
        }
        #endregion
    }
}

/*
 * Computes left >= right for two IComparable child results, otherwise returns the operand pair
 * from ExpressionOp.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Expressions
{
    public class ExpressionGreaterOrEqual : ExpressionOp
    {


        /// <summary> operatorText</summary>
        /// <Summary> 
        ///  Gets ">="
        /// </Summary>
        [StateProperty(FieldTypes.String50)]
        public override string OperatorText
        {
            get { return ">="; }
        }
        public override object Execute(ICommContext context)
        {
            object left = Left.Execute(context);
            object right = Right.Execute(context);
            if (left is System.IComparable && right is System.IComparable)
            {
                // Values from ExpressionValue arrive as strings, so "10" >= "9" is false; operands
                // CompareTo rejects, such as an int and a string, raise ArgumentException to the
                // caller.
                return ((System.IComparable)left).CompareTo((System.IComparable)right) >= 0;
            }
            else
            {
                return base.Execute(context);
            }           
        }

    }
}

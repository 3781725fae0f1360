/*
 * Reports inequality of two IComparable child results, counting operands CompareTo rejects as
 * unequal and otherwise returning the operand pair.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Expressions
{
    public class ExpressionNotEqual : ExpressionOp
    {


        /// <summary> operatorText</summary>
        /// <Summary> 
        ///  Gets not equal !=
        /// </Summary>
        [StateProperty(FieldTypes.String50)]
        public override string OperatorText
        {
            get { return "!="; }
        }
        public override object Execute(ICommContext context)
        {
            object left = Left.Execute(context);
            object right = Right.Execute(context);
            if (left is System.IComparable && right is System.IComparable)
            {
                // Mixed built-in operand types make CompareTo throw ArgumentException; such
                // operands are not equal.
                try
                {
                    // Any non-zero CompareTo means unequal, so for two strings "a" != "A" is true;
                    // a null operand never reaches here because null fails the IComparable test.
                    return ((System.IComparable)left).CompareTo(right) != 0;
                }
                catch (System.ArgumentException)
                {
                    return true;
                }
            }
            else
            {
                return base.Execute(context);
            }           
        }

    }
}

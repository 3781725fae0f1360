/*
 * Tests two child results for equality through IComparable, counting operands CompareTo rejects as
 * unequal.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Expressions
{
    public class ExpressionEqual : ExpressionOp
    {


        /// <summary> operatorText</summary>
        /// <Summary> 
        ///  Gets equal ==
        /// </Summary>
        [StateProperty(FieldTypes.String50)]
        public override string OperatorText
        {
            get { return "=="; }
        }
        public override object Execute(ICommContext context)
        {
            object left = Left.Execute(context);
            object right = Right.Execute(context);
            if (left is System.IComparable && right is System.IComparable)
            {
                try
                {
                    // Zero from CompareTo is equality; two strings use string.CompareTo, where "a"
                    // and "A" differ, and an int against a string throws ArgumentException, giving
                    // false.
                    return ((System.IComparable)left).CompareTo((System.IComparable)right) == 0;
                }
                catch (System.ArgumentException)
                {
                    return false;
                }
            }
            else
            {
                return base.Execute(context);
            }           
        }

    }
}

/*
 * Computes logical OR of two child results when both are booleans.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Expressions
{
    public class ExpressionOr : ExpressionOp
    {


        /// <summary> operatorText</summary>
        /// <Summary> 
        ///  Gets "or" || 
        /// </Summary>
        [StateProperty(FieldTypes.String50)]
        public override string OperatorText
        {
            get { return "||"; }
        }
        public override object Execute(ICommContext context)
        {
            // Both sides are always evaluated, with no short circuit; a non-bool on either side
            // falls back to ExpressionOp.Execute, which evaluates both again and returns the pair.
            object left = Left.Execute(context);
            object right = Right.Execute(context);
            if (left is bool && right is bool)
            {
                return (bool)left || (bool)right;
            }
            else
            {
                return base.Execute(context);
            }           
        }

    }
}

using Welvoro.Comm.Base;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Expressions
{
    /// <summary>
    /// Binary operator shown as "Has" between its two operands.
    /// </summary>
    public class ExpressionContains : ExpressionOp
    {


        /// <summary> operatorText</summary>
        /// <Summary> 
        ///  Gets "Has"
        /// </Summary>
        [StateProperty(FieldTypes.String50)]
        public override string OperatorText
        {
            get { return "Has"; }
        }
        public override object Execute(ICommContext context)
        {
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

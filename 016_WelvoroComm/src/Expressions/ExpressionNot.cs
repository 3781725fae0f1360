/*
 * Negates a boolean child result; any other result passes through unchanged.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Expressions
{
    public class ExpressionNot : ExpressionGroup
    {


        /// <summary> operatorText</summary>
        /// <Summary> 
        ///  Gets !
        /// </Summary>
        [StateProperty(FieldTypes.String50)]
        public override string OperatorText
        {
            get { return "!"; }
        }
        public override object Execute(ICommContext context)
        {
            object left = Left.Execute(context);
            // A non-bool goes to ExpressionGroup.Execute, which runs the child a second time and
            // returns that result.
            if (left is bool)
            {
                return !((bool)left);
            }
            else
            {
                return base.Execute(context);
            }
        }

    }
}

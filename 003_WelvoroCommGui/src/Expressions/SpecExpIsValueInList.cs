/*
 * Operator "IsValueInList" returns true when the left side is a value list and the right side is a
 * single value contained in it. Any other combination of operand kinds gives false.
 */
namespace Welvoro.Comm.Gui.Expressions
{
    using System.Linq;
    using Welvoro.Comm.Expressions;
    using Context;


    public class SpecExpIsValueInList : SpecExpOp
    {
        [Base.StateProperty(Base.FieldTypes.Text)]
        public override string OperatorText => "IsValueInList";

        public override object Execute(ICommContext context)
        {
            var left = Left.Execute(context);
            var right = Right.Execute(context);
            if ((left is ExpressionValueList) && (right is ExpressionValue))
            {
                // The check above ensures left is an ExpressionValueList, so this cast is safe.
                var csv = ((ExpressionValueList)left).Value;
                // Example: list "a,b,c" with value "b" gives true, but "a, b" splits into "a" and
                // " b", so "b" does not match.
                return csv.Split(',').Contains(((ExpressionValue)right).Value);
            }

            return false;
        }
    }
}

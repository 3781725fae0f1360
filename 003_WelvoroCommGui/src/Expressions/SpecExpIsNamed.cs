/*
 * Operator "IsNamed" evaluates both operands and returns true when the right-hand string is among
 * the left object's names, computing exactly what HasParameter does.
 */
namespace Welvoro.Comm.Gui.Expressions
{
    using Base;
    using Context;
    using Extensions;


    public class SpecExpIsNamed : SpecExpOp
    {
        [StateProperty(FieldTypes.Text)]
        public override string OperatorText => "IsNamed";

        public override object Execute(ICommContext context)
        {
            var leftObject = Left.Execute(context);
            var rightValue = Right.Execute(context);
            return ((ICommBase)leftObject).GetNames().Contains((string)rightValue);
        }
    }
}

/*
 * Operator "HasParameter" evaluates both operands and returns whether the left result, cast to
 * ICommBase, lists the right result, cast to string, among its names. A left result of another
 * type throws on the cast.
 */
namespace Welvoro.Comm.Gui.Expressions
{
    using Base;
    using Context;
    using Extensions;
    using Gui.Interfaces;


    public class SpecExpHasParameter : SpecExpOp
    {
        [StateProperty(FieldTypes.Text)]
        public override string OperatorText => "HasParameter";

        public override object Execute(ICommContext context)
        {
            var leftObject = Left.Execute(context);
            var rightValue = Right.Execute(context);
            return ((ICommBase)leftObject).GetNames().Contains((string)rightValue);
        }
    }
}

/*
 * Operator "IsObjectOfType" resolves the right operand as a type name and tests whether the left
 * result's runtime type derives from that type.
 */
namespace Welvoro.Comm.Gui.Expressions
{
    using System;
    using Base;
    using Context;
    using Extensions;


    public class SpecExpIsObjectOfType : SpecExpOp
    {
        [StateProperty(FieldTypes.Text)]
        public override string OperatorText => "IsObjectOfType";

        public override object Execute(ICommContext context)
        {
            var leftObject = Left.Execute(context);
            var rightValue = (string)Right.Execute(context);
            var type = System.Type.GetType(rightValue);
            // IsSubclassOf returns false for the type itself, so an object of exactly the named
            // type gives false.
            return leftObject.GetType().IsSubclassOf(type);
        }
    }
}

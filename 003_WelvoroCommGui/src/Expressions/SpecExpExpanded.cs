/*
 * Expression "IsExpanded" evaluates to the attached view spec's Expanded value. ViewSpec must be
 * assigned first, since it is read without a null check.
 */
namespace Welvoro.Comm.Gui.Expressions
{
    using Base;
    using Context;
    using Extensions;
    using Gui.Interfaces;


    public class SpecExpExpanded : SpecExpGroup
    {
        [StateProperty(FieldTypes.Text)]
        public override string OperatorText => "IsExpanded";

        public override object Execute(ICommContext context) => ViewSpec.Expanded;
    }
}

/*
 * Expression "IsSelected" evaluates to the attached view spec's Selected value and ignores the
 * context passed in.
 */
namespace Welvoro.Comm.Gui.Expressions
{
    using Base;
    using Context;
    using Extensions;
    using Gui.Interfaces;


    public class SpecExpSelected : SpecExpGroup
    {
        [StateProperty(FieldTypes.Text)]
        public override string OperatorText => "IsSelected";

        public override object Execute(ICommContext context) => ViewSpec.Selected;
    }
}

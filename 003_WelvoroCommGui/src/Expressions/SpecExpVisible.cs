/*
 * Expression "IsVisible" evaluates to the attached view spec's Visible value and ignores the
 * context passed in.
 */
namespace Welvoro.Comm.Gui.Expressions
{
    using Base;
    using Context;
    using Extensions;


    public class SpecExpVisible : SpecExpGroup
    {
        [StateProperty(FieldTypes.Text)]
        public override string OperatorText => "IsVisible";

        public override object Execute(ICommContext context) => ViewSpec.Visible;
    }
}

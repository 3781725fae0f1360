/*
 * Expression "IsChecked" evaluates to the attached view spec's Checked value and ignores the
 * context passed in.
 */
namespace Welvoro.Comm.Gui.Expressions
{
    using Base;
    using Context;
    using Extensions;


    public class SpecExpChecked : SpecExpGroup
    {
        [StateProperty(FieldTypes.Text)]
        public override string OperatorText => "IsChecked";

        public override object Execute(ICommContext context) => ViewSpec.Checked;
    }
}

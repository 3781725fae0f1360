/*
 * Expression "IsEnabled" evaluates to the attached view spec's Enabled value and ignores the
 * context passed in.
 */
namespace Welvoro.Comm.Gui.Expressions
{
    using Base;
    using Context;
    using Extensions;


    public class SpecExpEnabled : SpecExpGroup
    {
        [StateProperty(FieldTypes.Text)]
        public override string OperatorText => "IsEnabled";

        public override object Execute(ICommContext context) => ViewSpec.Enabled;
    }
}

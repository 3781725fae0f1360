/*
 * Object value that adds a ParameterName state property. Value only forwards to the base, so
 * reading and writing behave as in SpecExpObjectValue, including the reset of the stored value on
 * set.
 */
namespace Welvoro.Comm.Gui.Expressions
{
    using Base;
    using Extensions;
    using Gui.Interfaces;


    public class SpecExpViewControlValue : SpecExpObjectValue
    {
        protected string m_parameterName;

        public override string Value
        {
            get { return base.Value; }
            set { base.Value = value; }
        }

        [StateProperty(FieldTypes.Text)]
        public virtual string ParameterName
        {
            get { return m_parameterName; }
            set { m_parameterName = value; }
        }
    }
}

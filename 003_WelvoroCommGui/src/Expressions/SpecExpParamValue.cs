/*
 * Object value identified by ParameterName. The Value getter always reports an empty string, so
 * the inherited Execute yields one, while setting still stores a path through the base. GetValue
 * returns null.
 */
namespace Welvoro.Comm.Gui.Expressions
{
    using Base;
    using Gui.Interfaces;


    public class SpecExpParamValue : SpecExpObjectValue
    {
        protected string m_parameterName;

        public override string Value
        {
            get { return string.Empty; }
            set { base.Value = value; }
        }

        [StateProperty(FieldTypes.Text)]
        public virtual string ParameterName
        {
            get { return m_parameterName; }
            set { m_parameterName = value; }
        }

        public override object GetValue()
        {
            return null;
        }
    }
}

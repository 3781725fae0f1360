/*
 * Expression value whose Value holds a path, and Execute returns that path string itself. GetValue
 * returns null here, and ValueObject casts that result to ICommBase.
 */
namespace Welvoro.Comm.Gui.Expressions
{
    using Welvoro.Comm.Expressions;
    using Base;
    using Context;
    using Gui.Interfaces;


    public class SpecExpObjectValue : ExpressionValue, ISpecExpObjectValue
    {
        protected IViewSpec m_viewSpec;
        protected string m_valuePath;

        public virtual IViewSpec ViewSpec
        {
            get { return m_viewSpec; }
            set { m_viewSpec = value; }
        }

        [StateProperty(FieldTypes.Text)]
        public override string Value
        {
            get { return m_valuePath; }
            // Setting a path resets the inherited m_value to an empty string, discarding any
            // earlier value.
            set
            {
                m_value = string.Empty;
                m_valuePath = value;
            }
        }

        public virtual ICommBase ValueObject => (ICommBase)GetValue();

        /// <summary>
        /// Redeclared to put the text state-property attribute over the inherited m_identifier.
        /// </summary>
        [StateProperty(FieldTypes.Text)]
        public override string Identifier
        {
            get { return m_identifier; }
            set { m_identifier = value; }
        }

        public virtual object GetValue() => null;

        public override object Execute(ICommContext context) => Value;
    }
}

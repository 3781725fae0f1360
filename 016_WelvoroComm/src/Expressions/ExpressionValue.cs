/*
 * A leaf expression whose result is its Value text, run first as a script, a template or a
 * variable replacement when ValueType asks for it. The result is a string, so operators above it
 * compare strings.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Expressions
{
    public class ExpressionValue : ExpressionBase, IExpressionValue
    {
        protected bool m_isScripted;
        protected string m_value;
        protected ValueRenderType m_valueType;
        protected object m_tag;
        protected string m_identifier;
        #region Properties
        [StateProperty(FieldTypes.Text)]
        public virtual string Value { get { return m_value; } set { m_value = value; } }
        [StateProperty(FieldTypes.String50)]
        public virtual ValueRenderType ValueType { get { return m_valueType; } set { m_valueType = value; } }
        [StateProperty(FieldTypes.Text)]
        public virtual string Identifier { get { return m_identifier; } set { m_identifier = value; } }
        #endregion
        #region ExpressionBase Members
        /// <summary>
        /// An empty Identifier leaves just the value, as "(5)"; Identifier "x" gives "(x::5)".
        /// </summary>
        [StateProperty(FieldTypes.Text)]
        public override string Text { get {return "(" + Identifier + (string.IsNullOrEmpty(Identifier)?string.Empty:"::") + Value + ")";} }
        #endregion
        public virtual string GetParsedValue(ICommContext context)
        {
            string retValue = string.Empty;

            // ValueType chooses the processing; any type without a case here returns Value
            // unchanged.
            switch (ValueType)
            {
                case ValueRenderType.Scripted:
                    // Scripts and templates run against the caller's context, so the same
                    // expression can yield different text in different contexts.
                    retValue = ScriptComm.RunScript(Value, context);
                    break;
                case ValueRenderType.Templated:
                    retValue = TemplateComm.RunTemplate(Value, context);
                    break;
                case ValueRenderType.VariableReplacementOnly:
                    retValue = TemplateComm.ReplaceVariablesInString(Value, context);
                    break;
                default:
                    retValue = Value;
                    break;
            }
            return retValue;
        }

        public override object Execute(ICommContext context)
        {
            return GetParsedValue(context);
        }
    }
}

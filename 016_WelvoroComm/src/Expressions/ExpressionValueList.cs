/*
 * A value expression tagged with the identifier "List"; it evaluates exactly like ExpressionValue.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Expressions
{
    public class ExpressionValueList : ExpressionValue
    {
        #region ExpressionBase Members
        /// <summary>
        /// The "::" separator is always written, even if Identifier is later cleared.
        /// </summary>
        [StateProperty(FieldTypes.Text)]
        public override string Text { get { return "(" + Identifier + "::" + Value + ")"; } }
        #endregion
        public ExpressionValueList()
            : base()
        {
            Identifier = "List";
            
        }
        public override object Execute(ICommContext context)
        {

            // The result is the parsed string, so ExpressionContains does a substring test on it.
            return base.Execute(context);
        }

    }
}

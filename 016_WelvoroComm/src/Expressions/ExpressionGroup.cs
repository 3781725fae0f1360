/*
 * Wraps one child expression stored under the name "Left" and passes its result through;
 * subclasses supply the operator symbol shown in the text form.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Utils;
using System.Linq;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Expressions
{
    public class ExpressionGroup : ExpressionBase, IExpressionGroup
    {
        private string m_action;
        #region IExpressionGroup Members
        /// <summary>
        /// Returns null when no "Left" child exists, and Text and Execute then throw
        /// NullReferenceException.
        /// </summary>
        public IExpressionBase Left {get{ return Contains("Left") ? (IExpressionBase)this["Left"] :  null;} set{this["Left"] = value;}}
        #endregion
        #region public methods

        /// <summary>operatorText</summary>
        [StateProperty(FieldTypes.String50)]
        public virtual string OperatorText { get { return "";} }
        #endregion
        #region ExpressionBase Members

        public override string Text
        {
            get
            {
                // With the empty operator a group around value "x" reads "( (x))"; ExpressionNot
                // gives "(! (x))".
                return string.Concat("(" ,OperatorText , " " , Left.Text , ")");
            }
        }
        public override object Execute(ICommContext context)
        {
            return Left.Execute(context);
        }
        #endregion
    }
}

/*
 * Root of the expression tree: gives every node empty text and a default result, and enumerates
 * the container's m_dataList.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;
using System.Collections;

namespace Welvoro.Comm.Expressions
{
    public abstract class ExpressionBase : ContainerComm, IExpressionBase
    {
        #region IExpressionBase Members
        [StateProperty(FieldTypes.Text)]
        public virtual string Text { get { return string.Empty; } }
        public virtual object Execute(ICommContext context)
        {
            // A plain new object is neither bool, IComparable nor IEnumerable, so operators
            // receiving it take their fallback path.
            return new object();
        }
        # endregion
        IEnumerator IEnumerable.GetEnumerator()
        {
            return m_dataList.GetEnumerator();
        }
    }
}

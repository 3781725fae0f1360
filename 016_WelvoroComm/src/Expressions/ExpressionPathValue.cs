/*
 * Reads one property from the first node a path search finds and returns it raw, keeping its
 * string form in Value.
 */
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;
using Welvoro.Comm.Singletons;

namespace Welvoro.Comm.Expressions
{
    public class ExpressionPathValue : ExpressionValue
    {
        protected string m_path;
        protected string m_property;
        #region public methods
        [StateProperty(FieldTypes.Text)]
        public virtual string DataPath { get { return m_path; } set { m_path = value; } }
        [StateProperty(FieldTypes.Text)]
        public virtual string Property { get { return m_property; } set { m_property = value; } }
        public override object Execute(ICommContext context)
        {
            object retValue = null;
            List<ICommBase> results = SearchManager.Instance.PathSearch(DataPath, context);
            if (results.Count > 0)
            {
                ICommBase comm = results[0];
                // Only the first match is used; containers are read through
                // GetPropertyOrAtomValue, other nodes through GetProperty.
                retValue = comm is IContainerComm ?  ((IContainerComm)comm).GetPropertyOrAtomValue(Property) : comm.GetProperty(Property) ;

            }
            // With no match the result is null and Value becomes empty, and null fails the
            // IComparable tests in the operators; Value changes on every run, so Text shows the
            // last result.
            Value = retValue != null ? retValue.ToString() : string.Empty;
            return retValue;
        }
        #endregion
    }
}

/*
 * Groups data columns as plain container children and enumerates them straight from the inherited
 * m_dataList.
 */
using System.Collections;
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Extensions
{
    public class DataColumnGroupContainer : ContainerComm, IDataColumnGroupContainer
    {
        public IEnumerator GetEnumerator()
        {
            return m_dataList.GetEnumerator();
        }
    }
}

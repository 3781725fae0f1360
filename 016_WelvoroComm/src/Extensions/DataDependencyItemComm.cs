/*
 * A single dependency entry. CreateDependencyAndAttach stores the tracked document in its Tag.
 */
using System.Collections;
using Welvoro.Comm.Containers;

namespace Welvoro.Comm.Extensions
{
    public class DataDependencyItemComm<T>: DataDependencyComm<T>, IDataDependencyItemComm<T> where T : IDocumentComm
    {
        public new IEnumerator GetEnumerator()
        {
            return m_dataList.GetEnumerator();
        }
    }
}

using System.Collections;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Extensions
{
    public class DataDependencyContainer<T> : DataDependencyComm<T>, IDataDependencyContainer<T> where T : IDocumentComm
    {
        public new IEnumerator GetEnumerator()
        {
            return m_dataList.GetEnumerator();
        }

        public void AddDependencyContainer(string group, ICommContext context)
        {
            Contains(group);
        }
    }
}

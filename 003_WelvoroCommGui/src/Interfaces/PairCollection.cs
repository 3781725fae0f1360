/*
 * A typed list of PairC. Push inserts at the front and Pop removes from the back, so pushed items
 * come out in first-in, first-out order.
 */
using System.Collections;

namespace Welvoro.Comm.Gui.Interfaces
{
    public class PairCollection : CollectionBase
    {
        public PairC this[int index]
        {
            get { return (PairC)List[index]; }
        }

        public void Add(PairC emp)
        {
            List.Add(emp);
        }

        public void Remove(PairC emp)
        {
            List.Remove(emp);
        }

        public void Push(PairC obj)
        {
            List.Insert(0, obj);
        }

        public PairC Pop()
        {
            // On an empty collection the index is -1, and the indexer throws.
            PairC last = this[Count - 1];
            List.RemoveAt(Count - 1);
            return last;
        }
    }
}

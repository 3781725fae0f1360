/*
 * Holds a shared list of Crac units reached through GetInstance, with indexed access, a count and
 * a check by name.
 */
using System.Collections.Generic;

namespace Welvoro.CoolSim.Comms
{
    public class CracSortContainer
    {
        private static CracSortContainer instance;

        public List<Crac> ItemList { get; private set; }

        public Crac this[int index]
        {
            get { return ItemList[index]; }
        }

        public int Count
        {
            get { return ItemList.Count; }
        }

        public CracSortContainer()
        {
            ItemList = new List<Crac>();
        }

        /// <summary>
        /// The shared instance is created on the first call and returned on every later call. The
        /// public constructor still allows separate, independent lists.
        /// </summary>
        public static CracSortContainer GetInstance()
        {
            if (instance == null)
            {
                if (instance == null)
                {
                    instance = new CracSortContainer();
                }
            }

            return instance;
        }

        public void AddCrac(Crac crac)
        {
            ItemList.Add(crac);
        }

        /// <summary>
        /// Units are matched by Name only, so a different unit with the same name counts as
        /// present. AddCrac itself does no such check.
        /// </summary>
        public bool NotContain(Crac crac)
        {
            foreach (Crac item in ItemList)
            {
                if (item.Name == crac.Name)
                {
                    return false;
                }
            }
            return true;
        }
    }
}

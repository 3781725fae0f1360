using System.Collections.Generic;
using Welvoro.Comm.Atoms;

namespace Welvoro.CoolSim.Comms
    {
    /// <summary>
    /// Singleton class for Cutouts sort.
    /// </summary>
    public class CableSortContainer
        {
        /// <summary>
        /// One shared list for the whole process, created the first time GetInstance is called.
        /// </summary>
        private static CableSortContainer instance = null;

        //Cutout Container List
        public List<Cutout> CutOutList;

        //Get instance
        public static CableSortContainer GetInstance()
            {
            if (instance == null)
                if (instance == null)
                    instance = new CableSortContainer();

            return instance;
            }

        /// <summary>
        /// Singleton constructor.
        /// </summary>
        private CableSortContainer()
            {
            CutOutList = new List<Cutout>();
            }

        //Add a Cutout into container
        public void AddCoutOut(Cutout cutout)
            {
            // Duplicates are not rejected here; callers use NotContain to skip cutouts that are
            // already in the list.
            CutOutList.Add(cutout);
            }

        //Return container count.
        public int Count
            {
            get
                {
                return CutOutList.Count;
                }
            }


        //Using to eliminate the cutout that has been sorted.
        public bool NotContain(Cutout cutout)
            {
            // Cutouts are matched by Name, so two cutouts with the same name count as a single
            // entry.
            foreach (Cutout b in CutOutList)
                {
                if (cutout.Name == b.Name)
                    return false;
                }
            // Returns true when the list is empty.
            return true;
            }

        /// <summary>
        /// Cutout List Getter
        /// </summary>
        public Cutout this[int index]
            {
            // Throws ArgumentOutOfRangeException when the index is outside 0 to Count - 1.
            get { return CutOutList[index]; }
            }
        }
    }

using System.Collections.Generic;
using Welvoro.Comm.Atoms;

namespace Welvoro.CoolSim.Comms
    {
    /// <summary>
    /// Singleton class for Baffles sort.
    /// </summary>
    public class BaffleSortContainer
        {
        /// <summary>
        /// There is one shared list for the whole process, created the first time GetInstance is
        /// called.
        /// </summary>
        private static BaffleSortContainer instance = null;

        //Baffle Container List
        public List<Baffle> baffleList;

        //Get instance
        public static BaffleSortContainer GetInstance()
            {
            // The list is created lazily, so every caller gets the same list of baffles that have
            // already been sorted.
            if (instance == null)
                if (instance == null)
                    instance = new BaffleSortContainer();

            return instance;
            }

        /// <summary>
        /// Singleton constructor.
        /// </summary>
        private BaffleSortContainer()
            {
            baffleList = new List<Baffle>();
            }

        //Add a baffle into container
        public void AddBaffle(Baffle baffle)
            {
            // Duplicates are not rejected here; callers check NotContain first when they need each
            // baffle only once.
            baffleList.Add(baffle);
            }

        //Return container count.
        public int Count
            {
            get
                {
                return baffleList.Count;
                }
            }


        //Using to eliminate the baffle that has been sorted.
        public bool NotContain(Baffle baffle)
            {
            // Baffles are matched by Name, not by reference, so two different baffles with the
            // same name count as the same one.
            foreach (Baffle b in baffleList)
                {
                if (baffle.Name == b.Name)
                    return false;
                }
            // Returns true when the list is empty.
            return true;
            }

        /// <summary>
        /// Baffle List Getter
        /// </summary>
        public Baffle this[int index]
            {
            // Throws ArgumentOutOfRangeException when the index is outside 0 to Count - 1.
            get { return baffleList[index]; }
            }
        }
    }

using System.Collections.Generic;

namespace Welvoro.CoolSim.Comms
{
    /// <summary>Container class for storage of seleted rack rows. (Singleton design pattern)</summary>
    //============================================================================================//
    public class RackSortContainer
    {
        /// <summary>
        /// Created lazily by GetInstance; the public constructor still allows other instances
        /// beside this one.
        /// </summary>
        private static RackSortContainer instance = null; // will be assigned only for the 1st call
        public List<RackRow> ItemList { get; private set; }

        public RackSortContainer()
        {
            ItemList = new List<RackRow>();
        }

        /// <summary>Implementing Singleton design pattern.</summary>
        //------------------------------------------------------------------------------------//
        public static RackSortContainer GetInstance()
        {
            if (instance == null) {
                instance = new RackSortContainer();
            }
            return instance;
        }

        public RackRow this[int index]
        {
            get {
                // Throws for an index outside 0 to Count - 1.
                return ItemList[index];
            }
        }

        /// <summary>Adds a new rack row.</summary>
        //------------------------------------------------------------------------------------//
        public void AddRack(RackRow rack)
        {
            // Adds without a duplicate check; callers use NotContain first to keep names unique.
            ItemList.Add(rack);
        }

        /// <summary>Check if a rack row is already in the list of selected racks.</summary>
        //------------------------------------------------------------------------------------//
        public bool NotContain(RackRow rack)
        {
            foreach (RackRow row in ItemList)
            {
                // Rows are matched by name, not by reference, so two different rows with the same
                // name count as one.
                if (rack.Name == row.Name)
                {
                    return false;
                }
            }
            return true;
        }

        /// <summary>Number of racks in the list.</summary>
        //------------------------------------------------------------------------------------//
        public int Count
        {
            get {
                return ItemList.Count;
            }
        }
    }
}

/*
 * Keeps one shared list of tile rows behind a lazily created single instance. It offers index and
 * count access, appending, and a name-based presence check.
 */
using System.Collections.Generic;

namespace Welvoro.CoolSim.Comms
{
    public class TileSortContainer
    {
        private static TileSortContainer instance = null;
        public List<TileRow> TileList;
        public static TileSortContainer GetInstance()
        {
            // The first call creates the instance, and every later call returns that same object,
            // so all callers share one list.
            if (instance == null)
            {
                if (instance == null)
                {
                    instance = new TileSortContainer();
                }
            }
            return instance;
        }

        private TileSortContainer()
        {
            TileList = new List<TileRow>();
        }

        public TileRow this[int index]
        {
            get
            { return TileList[index]; }
        }

        public int Count
        {
            get { return TileList.Count; }
        }

        public void AddTile(TileRow tile)
        {
            this.TileList.Add(tile);
        }

        public bool NotContain(TileRow tile)
        {
            // Matches by Name only, so a different row with the same name counts as present. An
            // empty list returns true.
            foreach (var t in TileList)
            {
                if (tile.Name == t.Name)
                {
                    return false;
                }
            }
            return true;
        }
    }


}

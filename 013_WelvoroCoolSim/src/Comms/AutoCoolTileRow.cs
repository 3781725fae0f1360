using System;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists; 
using Welvoro.Comm.Containers;
using Welvoro.CoolSim.DataComms;

namespace Welvoro.CoolSim.Comms
{
    /// <summary>
    /// This class holds the Tile Row information for AutoCool
    /// </summary>
    public class AutoCoolTileRow : AutoCoolComponent
    {
        #region Properties

        /// <summary>
        /// Acessor for Number of tiles
        /// </summary>
        public int TileCount {
            get;
            set;
        }

        /// <summary>
        /// Accessor for Percent Open Area of Tiles
        /// </summary>
        public double PercentOpenArea {
            get;
            set;
        }
        #endregion

        #region Constructor

        public AutoCoolTileRow() : base("TileRow")
        {
            this.Type = "TileRow";
          // The tile count and percent open area both default to 1 until real values are set.
          TileCount = 1;
          PercentOpenArea = 1;
        }       

        #endregion        
    }
}

using System;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Graphics.Geometry;

namespace Welvoro.CoolSim.Comms
{
/// <summary>
    /// Class to hold rectangular block information for AutoCoolComm class.
    /// </summary>
    public class AutoCoolRectangularBlock : AutoCoolComponent
    {
        /// <summary>
        /// This is a public string field, not a property, and starts as "Check".
        /// </summary>
        public string m_CRACHeatLoad;

        #region Constructor
        public AutoCoolRectangularBlock()
            : base("RectangularBlock")
        {
            this.Type = "RectangularBlock";
            m_CRACHeatLoad = "Check";
        }
        #endregion
    }
}

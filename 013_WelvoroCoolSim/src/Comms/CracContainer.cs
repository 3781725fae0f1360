/*
 * Geometry container for CRAC units. The constructor sets its small icon resource, and
 * GetGroupType reports Crac as the type of object it groups.
 */
using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Utils;
using Welvoro.Graphics.Interfaces;

namespace Welvoro.CoolSim.Comms
{
    /// <summary>
    /// Class CracContainer, containing CRAC model information
    /// </summary>
    public class CracContainer : GeometryContainer
    {
        /// <summary>
        /// Constructor
        /// </summary>
        public CracContainer()
        {
            SmallIconResource = "cracbtn.png";
        }

        public override System.Type GetGroupType()
        {
            // Reports Crac as the group type, whereas the line container reports GeometryLineComm.
            return typeof(Crac);
        }
    }
}

/*
 * A Duct subtype for CRAC units that adds no behaviour of its own; its constructor only sets the
 * small icon resource.
 */
using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Utils;
using Welvoro.CoolSimRSFLib;

using Welvoro.Graphics.Interfaces;

namespace Welvoro.CoolSim.Comms
{
    public class CracDuct : Duct
    {
        public CracDuct()
        {
            SmallIconResource = "ductbtn.png";
        }
    }
}

/*
 * Groups Pump objects: it accepts the "Pump" document type, uses the pump icon and reports Pump as
 * its group type.
 */
using System;

using Welvoro.Comm;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Base;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Utils;

using Welvoro.Graphics.Base;

namespace Welvoro.CoolSim.Comms {
    // collection of Pump



    internal class PumpContainer : GeometryContainer {

        public PumpContainer()
            : base() {
            SmallIconResource = "pump_button_48x48.png";
            m_documentTypes.Add("Pump");
        }

        /// <summary>
        /// Returns typeof(Pump), matching the "Pump" entry added to m_documentTypes.
        /// </summary>
        public override Type GetGroupType() { return typeof(Pump); }
       
        
    } // PumpContainer
}

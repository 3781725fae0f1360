/*
 * Geometry container for Sensor children; sets a sensor icon and adds "Sensor" to its document
 * types.
 */
using System;
using Welvoro.Comm.Graphics.Geometry;

namespace Welvoro.CoolSim.Comms
{
    internal class SensorContainer : GeometryContainer
    {
        public SensorContainer()
        {
            SmallIconResource = "sensorbtn.png";
            m_documentTypes.Add("Sensor");
        }

        public override Type GetGroupType()
        {
            return typeof(Sensor);
        }

    }
}

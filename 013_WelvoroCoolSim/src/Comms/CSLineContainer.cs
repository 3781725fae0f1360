/*
 * Geometry container for line objects: the constructor accepts the GeometryLineComm document type,
 * and GetGroupType reports that same type.
 */
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Graphics.Interfaces;
using System;

namespace Welvoro.CoolSim.Comms
{
    public class CSLineContainer : GeometryContainer
    {
        public CSLineContainer()
        {
            m_documentTypes.Add("GeometryLineComm");
        }

        public override Type GetGroupType()
        {
            return typeof(GeometryLineComm);
        }
    }
}

/*
 * Container that registers the "GeometryGroup" document type and reports GeometryGroup as the kind
 * of item it groups.
 */
using Welvoro.Comm.Base;
using System;
using System.Windows.Forms;
using Welvoro.Comm.Graphics.Geometry;

namespace Welvoro.CoolSim.Comms
{
    public class GeometryGroupContainer: GeometryContainer
    {
        public GeometryGroupContainer()
        {
            m_documentTypes.Add("GeometryGroup");
        }

        public override Type GetGroupType()
        {
            return typeof(GeometryGroup);
        }
    }
}

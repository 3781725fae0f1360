/*
 * Container that registers the "GeometryOrgPlaneComm" document type and reports
 * GeometryOrgPlaneComm as the kind of item it groups.
 */
using System;
using Welvoro.Comm.Graphics.Geometry;

namespace Welvoro.CoolSim.Comms
{
    public class GeometryOrgPlaneContainer: GeometryContainer
    {
        public GeometryOrgPlaneContainer()
        {
            m_documentTypes.Add("GeometryOrgPlaneComm");
        }

        public override Type GetGroupType()
        {
            return typeof(Welvoro.Comm.Graphics.Geometry.GeometryOrgPlaneComm);
        }
    }
}

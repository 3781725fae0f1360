/*
 * Container that registers the "GeometryPlaneComm" document type and reports GeometryPlaneComm as
 * the item type it groups, like its sibling containers.
 */
using Welvoro.Comm.Base;
using System;
using System.Windows.Forms;
using Welvoro.Comm.Graphics.Geometry;

namespace Welvoro.CoolSim.Comms
{
    public class GeometryPlaneContainer: GeometryContainer
    {
        public GeometryPlaneContainer()
        {
            m_documentTypes.Add("GeometryPlaneComm");
        }
        public override Type GetGroupType()
        {
            return typeof(Welvoro.Comm.Graphics.Geometry.GeometryPlaneComm);
        }
    }
}

/*
 * Container whose grouped item type is Grill, and which registers no document type of its own.
 */
using Welvoro.Comm.Base;
using System;
using System.Windows.Forms;
using Welvoro.Comm.Graphics.Geometry;

namespace Welvoro.CoolSim.Comms
{
    public class GrillContainer: GeometryContainer
    {
        public override Type GetGroupType()
        {
            return typeof(Grill);
        }
        
        public GrillContainer()
        {

        }
    }
}

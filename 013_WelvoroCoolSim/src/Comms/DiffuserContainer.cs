/*
 * A geometry container whose group type is Diffuser.
 */
namespace Welvoro.CoolSim.Comms
{
    using Welvoro.Comm.Graphics.Geometry;

    public class DiffuserContainer : GeometryContainer
    {
        public override System.Type GetGroupType() { return typeof(Diffuser); }
      public DiffuserContainer()
      {
      }
    }
}

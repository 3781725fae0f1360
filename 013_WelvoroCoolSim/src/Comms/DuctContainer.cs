/*
 * A container of NewDuct objects that can create children automatically and, when merging, ignores
 * names and removes children that are not matched.
 */
namespace Welvoro.CoolSim.Comms
{
    using Welvoro.Comm.Graphics.Geometry;

    public class DuctContainer : GeometryContainer 
    {
      public DuctContainer()
      {
        CanCreateChildAutomatically = true;
        IgnoreNamesDuringMerge = true;
        RemoveUnmatchedDuringMerge = true;
      }
        public override System.Type GetGroupType() { return typeof(NewDuct); }
    }
}

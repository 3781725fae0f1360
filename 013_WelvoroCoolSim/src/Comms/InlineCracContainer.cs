using System;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;

namespace Welvoro.CoolSim.Comms  //-------------START NAMESPACE -------------
{

  /// <summary>
  /// Inline CRAC Container Comm
  /// </summary>
  public class InlineCracContainer : Welvoro.Comm.Graphics.Geometry.GeometryContainer
  {
    /// <summary>
    /// Constructor
    /// </summary>
    public InlineCracContainer()
    {

    }


    /// <summary>
    /// Container for inline CRAC blocks
    /// </summary>
    /// <returns>Block type for the Container</returns>
    public override System.Type GetGroupType()
    {
      // Blocks held by this container are created as InlineCrac, which adds nothing to
      // GeometryBrickComm.
      return typeof(InlineCrac);
    }



  }//----------------END CLASS---------------//



}

namespace Welvoro.CoolSim.Comms  //-------------START NAMESPACE -------------
{

  /// <summary>
  /// Minimum INLINE CRAC Block comm
  /// </summary>
  public class InlineCrac : Welvoro.Comm.Graphics.Geometry.GeometryBrickComm
  {

    /// <summary>
    /// Constructor 
    /// </summary>
    public InlineCrac()
    {

    }    
  }//----------------END CLASS---------------//



}

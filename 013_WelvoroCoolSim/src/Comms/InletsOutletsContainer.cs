/*
 * Declares a geometry container whose group type is InletsOutlets, registering the "InletsOutlets"
 * document type and leaving the small icon resource empty.
 */
namespace Welvoro.CoolSim.Comms  //-------------BEGIN NAMESPACE -------------
{

  public class InletsOutletsContainer : Welvoro.Comm.Graphics.Geometry.GeometryContainer
  {

    public InletsOutletsContainer()
    {
      SmallIconResource = "";
      m_documentTypes.Add("InletsOutlets");
    }

    public override System.Type GetGroupType()
    {
      return typeof(InletsOutlets);
    }



#region "NameSpace End"

  }//---------------END CLASS-------------//

#endregion

}

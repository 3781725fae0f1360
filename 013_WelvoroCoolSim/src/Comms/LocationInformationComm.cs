/*
 * Holds location details as static properties, so all instances and any other caller share one
 * country, state, location, identifier and coordinate set; the constructor sets nothing.
 */
namespace Welvoro.CoolSim.Comms  //-------------BEGIN NAMESPACE -------------
{
  public class LocationInformationComm : Welvoro.Comm.Containers.ContainerOfDocuments
  {
    private static string m_country;
    private static string m_state;
    private static string m_location;


    public static string Country
    {
      get { return m_country; }
      set { m_country = value; }
    }
    public static string State
    {
      get { return m_state; }
      set { m_state = value; }
    }
    public static string Location
    {
      get { return m_location; }
      set { m_location = value; }
    }
    /// <summary>
    /// Identifier and coordinates are plain static strings, stored without parsing or range checks.
    /// </summary>
    public static string LocationId
    {
      get;
      set;
    }
    public static string Lattitude
    {
      get;
      set;
    }
    public static string Longitude
    {
      get;
      set;
    }

    public LocationInformationComm()
    {
    }



  }
  #region "NAme Space End"
}//---------------Name Space END-------------//
#endregion

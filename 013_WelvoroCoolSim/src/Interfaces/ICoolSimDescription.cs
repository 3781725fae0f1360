namespace Welvoro.CoolSim.Interfaces
{
    /// <summary>
    /// The root document's description (CoolSimDescription).
    /// </summary>
    public interface ICoolSimDescription
    {
    }
}


namespace Welvoro.Comm.Atoms
{
    /// <summary>
    /// A template that holds a script.
    /// </summary>
    public interface IScriptComm : ITemplateComm
    {
    }
}

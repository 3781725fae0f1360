
namespace Welvoro.Comm.Atoms
{
    /// <summary>
    /// A template whose value is worked out each time it is read.
    /// </summary>
    public interface IDynamicStringComm : ITemplateComm
    {
    }
}


namespace Welvoro.Comm.Extensions
{
    /// <summary>
    /// The data signatory of a root document.
    /// </summary>
    public interface IRootDocumentDataSignatory : IDataSignatory
    {
    }
}

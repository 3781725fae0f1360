/*
 * Contract for writing out a given MhtmlDocument through SaveMhtml.
 */
namespace Pririno.Web.Mhtml
{
    public interface IPersistAdapter
    {
        void SaveMhtml(MhtmlDocument mht);
    }
}

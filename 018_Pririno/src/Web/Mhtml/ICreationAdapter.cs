/*
 * Contract for filling a given MhtmlDocument; FileCreationAdapter implements it.
 */
namespace Pririno.Web.Mhtml
{
    public interface ICreationAdapter
    {
        void LoadMhtml(MhtmlDocument mht);
    }
}

namespace Pririno.Web.Mhtml
{
    /// <summary>
    /// This adapter ignores its path, and its LoadMhtml does nothing to the document.
    /// </summary>
    public class FileCreationAdapter : ICreationAdapter
    {
        public FileCreationAdapter(string localPath)
        {
        }

        #region ICreationAdapter Members

        public void LoadMhtml(MhtmlDocument mht)
        {
        }

        #endregion
    }
}

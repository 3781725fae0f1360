using Pririno.MhtmlLib.IO;

namespace Pririno.Web.Mhtml
{
    /// <summary>
    /// This adapter fills the document from the .mht file at its path.
    /// </summary>
    public class FileCreationAdapter : ICreationAdapter
    {
        private string m_localPath;

        public FileCreationAdapter(string localPath)
        {
            m_localPath = localPath;
        }

        #region ICreationAdapter Members

        public void LoadMhtml(MhtmlDocument mht)
        {
            new FileContentAdapter(m_localPath).LoadMhtml(mht);
        }

        #endregion
    }
}

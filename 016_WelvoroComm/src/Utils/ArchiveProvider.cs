using System.Collections.Generic;
using System.IO;

namespace Welvoro.Comm.Utils
{
    public class ArchiveProvider : IArchive
    {
        #region IArchive Members

        /// <summary>
        /// Open an archive file
        /// </summary>
        /// <param name="fileName">The name of the file to open</param>
        /// <returns>A handle to the archive file</returns>
        public int OpenFile(string fileName, bool readOnly)
        {
            return -1;
        }

        /// <summary>
        /// Close an archive file
        /// </summary>
        /// <param name="handle">The handle of the file to close</param>
        public void CloseFile(int handle)
        {
        }

        /// <summary>
        /// Get a list of the items in the archive
        /// </summary>
        /// <param name="handle">The archive handle</param>
        /// <returns>The list of items</returns>
        public List<string> GetAllItems(int handle)
        {
            return new List<string>();
        }

        /// <summary>
        /// Get an item from the archive
        /// </summary>
        /// <param name="handle">the archive handle</param>
        /// <param name="itemName">the name of the item to open</param>
        /// <returns>A stream to the item</returns>
        public StreamReader GetItem(int handle, string itemName)
        {
            return null;
        }

        /// <summary>
        /// Set an item in the archive
        /// </summary>
        /// <param name="handle">The archive handle</param>
        /// <param name="stream">The stream to save to the archive</param>
        /// <param name="itemName">The name of the item to save</param>
        public void SetItem(int handle, StreamWriter stream, string itemName)
        {
        }

        public void AddFolder(int handle, StreamWriter stream, string itemName)
        {
        }

        public void Save(int handle)
        {
        }
        #endregion
    }
}

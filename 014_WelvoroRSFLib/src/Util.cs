using System;
using System.IO;

namespace Welvoro.RSFLib
{
    /// <summary>
    /// File helpers for the files sent to the solver service.
    /// </summary>
    public static class Util
    {
        /// <summary>
        /// Rewrites WorkingDirectory + FileName in place with its carriage returns removed, so the
        /// solver's Unix machines read it. Returns false when the file can't be read or written.
        /// </summary>
        public static bool FileRemoveCR(string FileName, string WorkingDirectory)
        {
            try
            {
                string path = WorkingDirectory + FileName;
                byte[] data = File.ReadAllBytes(path);
                int length = 0;
                for (int i = 0; i < data.Length; i++)
                {
                    if (data[i] != (byte)'\r')
                        data[length++] = data[i];
                }
                using (FileStream stream = File.Create(path))
                {
                    stream.Write(data, 0, length);
                }
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }
    }
}

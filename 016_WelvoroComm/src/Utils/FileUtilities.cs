using System;
using System.Diagnostics;
using System.IO;

namespace Welvoro.Comm.Utils
{
    public static class FileUtilities
    {
        /// <summary>
        /// Opens a document, folder, link or mail address: Windows with the program set for it;
        /// elsewhere (Mono opens none itself) the desktop's opener, xdg-open.
        /// </summary>
        public static void OpenWithDesktop(string path)
        {
            if (Environment.OSVersion.Platform == PlatformID.Unix)
                Process.Start("xdg-open", "\"" + path + "\"");
            else
                Process.Start(path);
        }

        public static bool FileCompare(string file1, string file2)
        {
            // Equal path strings return true without opening either file. Different spellings of
            // one path are compared by content.
            if (file1 == file2) return true;

            // FileMode.Open throws if either file is missing.
            FileStream fs1 = new FileStream(file1, FileMode.Open);
            FileStream fs2 = new FileStream(file2, FileMode.Open);
            // Check the file sizes. If they are not the same, the files 
            // are not the same.
            if (fs1.Length != fs2.Length)
            {
                // Close the file
                fs1.Close();
                fs2.Close();
                return false;
            }

            int file1byte, file2byte;

            do
            {
                file1byte = fs1.ReadByte();
                file2byte = fs2.ReadByte();
            }
            while ((file1byte == file2byte) && (file1byte != -1));
            fs1.Close();
            fs2.Close();

            // True only when both reads reached end of file together.
            return ((file1byte - file2byte) == 0);
        }
    }
}

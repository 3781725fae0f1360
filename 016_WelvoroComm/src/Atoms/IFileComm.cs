using Welvoro.Comm.Base;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Atoms
{
    /// <summary>
    /// A string atom naming a file: the value is the file name, the stored copy sits under the
    /// storage name in the file's directory.
    /// </summary>
    public interface IFileComm : IAtomComm<string>
    {
        string StorageName { get; set; }
        string Filter { get; set; }
        string MimeType { get; set; }
        bool IsBinary { get; set; }
        bool EnableMonitoring { get; set; }
        bool IsVirtual { get; set; }
        bool IsOwner { get; set; }
        string CurrentTempFile { get; }
        string CurrentOriginalFile { get; }
        string FullPath { get; set; }

        string GetFileDirectory(ICommContext context);
        void SetFile(string fullpath, ICommContext context);
        void GetFile(string dir, ICommContext context);
    }
}

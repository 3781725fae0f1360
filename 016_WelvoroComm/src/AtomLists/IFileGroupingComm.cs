/*
 * Declares a group of FileComm atoms with string values, whose directory follows from
 * TargetDirectory and the path segment. Every operation on it, such as copying, zipping or
 * opening, takes an ICommContext.
 */
using System.Collections.Generic;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.AtomLists
{
    /// <summary>
    /// A group of files kept in one directory, which TargetDirectory and the path segment decide.
    /// </summary>
    public interface IFileGroupingComm : IAtomList<FileComm, string>
    {
        string TemporaryArea { get; set; }
        string ManualRoot { get; set; }
        string PathSegment { get; set; }
        FileDirectoryAreas TargetDirectory { get; set; }

        void InitializeFileGroup(ICommContext context);
        string GetSegment(ICommContext context);
        void ZipGroup(string directoryToSave, ICommContext context);
        void CopyGroup(string directoryToCopyTo, ICommContext context);
        void CopyGroupAndOpen(string directoryToCopyTo, string fileToOpen, ICommContext context);
        /// <summary>
        /// Besides the directory and the file of the shorter overload, this one also names a
        /// program and its arguments.
        /// </summary>
        void CopyGroupAndOpen(string directoryToCopyTo, string fileToOpen, string programToLaunch, string programArgs, ICommContext context);
        string GetTemporaryDirectory(ICommContext context);
        string GetDirectory(ICommContext context);
    }
}

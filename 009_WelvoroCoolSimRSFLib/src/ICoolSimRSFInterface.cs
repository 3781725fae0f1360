/*
 * Declares the calls of the legacy simulation service: authentication, project creation, file
 * upload and download, job status, running-job listing, subscriber checks and killing a project.
 * Creation, download and status calls come in plain, post and energy variants. The int results are
 * codes, the download calls report success as bool, and the listing and user queries return
 * strings.
 */
using System.Collections;
using System.Collections.Specialized;

namespace Welvoro.CoolSimRSFLib
{
    /// <summary>
    /// The legacy simulation service as CoolSim calls it; see CoolSimRSFInterface for the codes.
    /// </summary>
    public interface ICoolSimRSFInterface
    {
        int Authentication(string UserName, string Password);
        int CreateProject(string Username, string ProjectName, string ProjectId);
        int CreatePostProject(string UserName, string ProjectName, string ProjectId);
        int CreateEnergyProject(string UserName, string ProjectName, string ProjectId);
        int UploadFiles(string Url, string[] FilePath, string[] FileType, string[] FileContentType, NameValueCollection Nvc);
        bool DownloadFiles(string Username, string WorkingDir, string ProjectId, SortedList FilesToDownload);
        bool DownloadFilesPost(string UserName, string WorkingDir, string ProjectId, SortedList FilesToDownload);
        bool DownloadFileEnergy(string UserName, string WorkingDir, string ProjectId, SortedList FilesToDownload);
        /// <summary>
        /// Callers compare the returned code with PlatformStatus values such as Success or
        /// IncompleteJob.
        /// </summary>
        int GetJobStatus(string UserName, string ProjectId, string StatusFileName);
        int GetJobStatusPost(string UserName, string ProjectId, string StatusFileName);
        int GetJobStatusEnergy(string UserName, string ProjectId, string StatusFileName);
        string DownloadLinkFile(string url);
        bool DownloadZipFile(string url, string outputFilePath);
        string BindRunningJobGrid(string UserName);
        string IsUserSubscriber(string UserName);
        string UserAllowJobStatus(string UserName);
        string KillProjectCSClient(string UserName, string ProjectId);
    }
}

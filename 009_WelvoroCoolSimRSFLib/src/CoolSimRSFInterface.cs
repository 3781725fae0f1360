/*
 * Wraps a generated remote-service proxy and an HTTP upload/download path behind one interface.
 * Service replies come back as strings: numeric replies are turned into ints, and text replies are
 * passed through. Failures become negative codes instead of exceptions: -999 when the exception
 * text reports an unresolvable host name, -101 or -999 for other failures depending on the method,
 * and -1 or -100 for an empty reply. Each instance owns one proxy, created in the constructor and
 * reused by every call. File transfers are separate paths: downloads decode base64 text from the
 * proxy and write it under a working directory, while uploads hand-build a multipart POST.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.IO;
using System.Linq;
using System.Net;
using Welvoro.CoolSimRSFLib.NewCoolSimService;

namespace Welvoro.CoolSimRSFLib
{
    public class CoolSimRSFInterface : ICoolSimRSFInterface
    {
        /// <summary>
        /// Protected so a derived class can reach or replace the proxy, and shared by every call on
        /// this instance.
        /// </summary>
        protected CoolSim m_CoolSimService;

        public CoolSimRSFInterface()
        {
            m_CoolSimService = new Welvoro.CoolSimRSFLib.NewCoolSimService.CoolSim();
        }

        /// <summary>
        /// The third argument is always passed as "1". A null reply passes the empty-string test,
        /// and Convert.ToInt32 turns null into 0, so the method returns 0. A non-numeric reply such
        /// as "ok" makes Convert.ToInt32 throw FormatException, which lands in the catch and yields
        /// -101.
        /// </summary>
        public int Authentication(string UserName, string Password)
        {
            try
            {
                string returnValue = m_CoolSimService.authenticationProcess_New(UserName, Password, "1");

                if (returnValue != "")
                {
                    return Convert.ToInt32(returnValue);
                }
            }
            catch (Exception ex)
            {
                // The check matches on exception message text, so a host-resolution failure is
                // only told apart from other failures while the framework reports it with these
                // English words.
                if (ex.Message.Contains("The remote name could not be resolved"))
                {
                    return -999;
                }
                return -101;
            }
            return -100;
        }

        /// <summary>
        /// Unlike Authentication, every exception returns -999 here, including a FormatException
        /// from a non-numeric reply. An empty reply returns -1.
        /// </summary>
        public int CreateProject(string Username, string ProjectName, string ProjectId)
        {
            try
            {
                string returnvalue = m_CoolSimService.createProject_CS_4_5_Above(Username, ProjectName, ProjectId);

                if (returnvalue != "")
                {
                    return Convert.ToInt32(returnvalue);
                }
            }
            catch (Exception E)
            {
                return -999;
            }
            return -1;
        }

        /// <summary>
        /// Same code mapping as CreateProject: the parsed number on success, -999 on any exception,
        /// -1 on an empty reply.
        /// </summary>
        public int CreatePostProject(string UserName, string ProjectName, string ProjectId)
        {
            try
            {
                string returnvalue = m_CoolSimService.createProject_Post(UserName, ProjectName, ProjectId);

                if (returnvalue != "")
                {
                    return Convert.ToInt32(returnvalue);
                }
            }
            catch (Exception E)
            {
                return -999;
            }
            return -1;
        }

        /// <summary>
        /// Same code mapping as CreateProject: -999 on any exception, -1 for an empty reply.
        /// </summary>
        public int CreateEnergyProject(string UserName, string ProjectName, string ProjectId)
        {
            try
            {
                var returnValue = m_CoolSimService.createEnergyProject(UserName, ProjectName, ProjectId);

                if (returnValue != "")
                {
                    return Convert.ToInt32(returnValue);
                }
            }
            catch (System.Exception E)
            {
                return -999;
            }

            return -1;
        }

        /// <summary>
        /// Forwards unchanged, so the returned codes are those of HttpUploadFiles: 0 on success,
        /// -11 for a missing file, -1 or -999 on a failed response.
        /// </summary>
        public int UploadFiles(string Url, string[] FilePath, string[] FileType, string[] FileContentType, NameValueCollection Nvc)
        {
            return HttpUploadFiles(Url, FilePath, FileType, FileContentType, Nvc);
        }

        /// <summary>
        /// Values are read with GetByIndex, so files are fetched in the SortedList's key order, and
        /// the keys themselves are never sent. An empty list makes no calls and returns true. The
        /// first failure returns false, but files already written stay on disk.
        /// </summary>
        public bool DownloadFiles(string Username, string WorkingDir, string ProjectId, SortedList FilesToDownload)
        {
            int countFiles = FilesToDownload.Count;
            string[] s = new string[countFiles];

            try
            {
                for (var i = 0; i < countFiles; i++)
                {
                    if (FilesToDownload.GetByIndex(i) == null)
                    {
                        // A null entry becomes "". The target path is then WorkingDir alone, and
                        // File.Create on that path normally throws, which ends the loop with
                        // false.
                        s[i] = "";
                    }
                    else
                    {
                        s[i] = FilesToDownload.GetByIndex(i).ToString();
                    }

                    var result = Convert.FromBase64String(m_CoolSimService.downloadFile(Username, ProjectId, s[i]));
                    // Plain concatenation, so WorkingDir must already end with a path separator:
                    // "C:\\work" plus "a.dat" would create "C:\\worka.dat". File.Create overwrites
                    // any existing file.
                    var stream = File.Create(WorkingDir + s[i], result.Length);
                    stream.Write(result, 0, result.Length);
                    stream.Close();
                }
            }
            catch (System.Exception)
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Same loop and failure rules as DownloadFiles, but uses the proxy's downloadFile_Post
        /// call.
        /// </summary>
        public bool DownloadFilesPost(string UserName, string WorkingDir, string ProjectId, SortedList FilesToDownload)
        {
            int countFiles = FilesToDownload.Count;
            string[] s = new string[countFiles];

            try
            {
                for (var i = 0; i < countFiles; i++)
                {
                    if (FilesToDownload.GetByIndex(i) == null)
                    {
                        s[i] = "";
                    }
                    else
                    {
                        s[i] = FilesToDownload.GetByIndex(i).ToString();
                    }

                    var result = Convert.FromBase64String(m_CoolSimService.downloadFile_Post(UserName, ProjectId, s[i]));
                    var stream = File.Create(WorkingDir + s[i], result.Length);
                    stream.Write(result, 0, result.Length);
                    stream.Close();
                }
            }
            catch (Exception)
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Same loop and failure rules as DownloadFiles, fetching through downloadFile_Energy.
        /// </summary>
        public bool DownloadFileEnergy(string UserName, string WorkingDir, string ProjectId, SortedList FilesToDownload)
        {
            var countFiles = FilesToDownload.Count;
            var s = new string[countFiles];
            try
            {
                for (var i = 0; i < countFiles; i++)
                {
                    if (FilesToDownload.GetByIndex(i) == null)
                    {
                        s[i] = "";
                    }
                    else
                    {
                        s[i] = FilesToDownload.GetByIndex(i).ToString();
                    }
                    byte[] result = Convert.FromBase64String(m_CoolSimService.downloadFile_Energy(UserName, ProjectId, s[i]));
                    System.IO.FileStream stream = System.IO.File.Create(WorkingDir + s[i], result.Length);
                    stream.Write(result, 0, result.Length);
                    stream.Close();
                }
            }
            catch (System.Exception)
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Returns the parsed status number. An empty reply gives -1, an unresolvable host gives
        /// -999, and any other exception, including a non-numeric reply, gives -101.
        /// </summary>
        public int GetJobStatus(string UserName, string ProjectId, string StatusFileName)
        {
            try
            {
                string returnvalue = m_CoolSimService.jobStatus(UserName, ProjectId, StatusFileName);

                if (returnvalue != string.Empty)
                {
                    return Convert.ToInt32(returnvalue);
                }
            }
            catch (Exception ex)
            {
                if (ex.Message.Contains("The remote name could not be resolved"))
                {
                    return -999;
                }
                return -101;
            }
            return -1;
        }

        /// <summary>
        /// Same mapping as GetJobStatus, using the proxy's jobStatus_Post call.
        /// </summary>
        public int GetJobStatusPost(string UserName, string ProjectId, string StatusFileName)
        {
            try
            {
                string returnvalue = m_CoolSimService.jobStatus_Post(UserName, ProjectId, StatusFileName);

                if (returnvalue != string.Empty)
                {
                    return Convert.ToInt32(returnvalue);
                }
            }
            catch (Exception ex)
            {
                if (ex.Message.Contains("The remote name could not be resolved"))
                {
                    return -999;
                }
                return -101;
            }
            return -1;
        }

        /// <summary>
        /// Same code mapping as GetJobStatus, and it calls the same jobStatus proxy method.
        /// </summary>
        public int GetJobStatusEnergy(string UserName, string ProjectId, string StatusFileName)
        {
            try
            {
                string returnvalue = m_CoolSimService.jobStatus(UserName, ProjectId, StatusFileName);

                if (returnvalue != string.Empty)
                {
                    return Convert.ToInt32(returnvalue);
                }
            }
            catch (Exception ex)
            {
                if (ex.Message.Contains("The remote name could not be resolved"))
                {
                    return -999;
                }
                return -101;
            }
            return -1;
        }

        /// <summary>
        /// Parameters[i] and ContentType[i] are read in step with FilePath[i], so both arrays must
        /// be at least as long as FilePath. Exceptions from creating the request or writing the
        /// body are not caught here; only the response phase maps errors to codes.
        /// </summary>
        public int HttpUploadFiles(string Url, string[] FilePath, string[] Parameters, string[] ContentType, NameValueCollection Nvc)
        {
            // The tick count in hexadecimal makes a boundary string that is very unlikely to
            // appear inside the uploaded data.
            string boundary = "---------------------------" + DateTime.Now.Ticks.ToString("x");
            // The leading CRLF lets each boundary both close the previous part and open the next
            // one.
            byte[] boundarybytes = System.Text.Encoding.ASCII.GetBytes("\r\n--" + boundary + "\r\n");
            HttpWebRequest wr = (HttpWebRequest)WebRequest.Create(Url);
            wr.ContentType = "multipart/form-data; boundary=" + boundary;
            wr.Method = "POST";
            wr.KeepAlive = true;
            wr.Credentials = System.Net.CredentialCache.DefaultCredentials;
            // 1,200,000 ms is 20 minutes, for both the overall request and each read or write on
            // the stream.
            wr.Timeout = 1200000;
            wr.ReadWriteTimeout = 1200000;

            Stream rs = wr.GetRequestStream();

            string formdataTemplate = "Content-Disposition: form-data; name=\"{0}\"\r\n\r\n{1}";
            foreach (string key in Nvc.Keys)
            {
                rs.Write(boundarybytes, 0, boundarybytes.Length);
                string formitem = string.Format(formdataTemplate, key, Nvc[key]);
                byte[] formitembytes = System.Text.Encoding.UTF8.GetBytes(formitem);
                rs.Write(formitembytes, 0, formitembytes.Length);
            }
            // Written after the last form field, or right after the header if Nvc is empty, so the
            // first file part starts on its own boundary.
            rs.Write(boundarybytes, 0, boundarybytes.Length);

            string headerTemplate = "Content-Disposition: form-data; name=\"{0}\"; filename=\"{1}\"\r\nContent-Type: {2}\r\n\r\n";
            string header = "";

            for (int i = 0; i < FilePath.Count(); i++)
            {
                if (File.Exists(FilePath[i]))
                {
                    // Only the bare file name goes into the filename attribute; the local
                    // directory is not sent.
                    header = string.Format(headerTemplate, Parameters[i], Path.GetFileName(FilePath[i]), ContentType[i]);
                    byte[] headerbytes = System.Text.Encoding.UTF8.GetBytes(header);
                    rs.Write(headerbytes, 0, headerbytes.Length);

                    FileStream fileStream = new FileStream(FilePath[i], FileMode.Open, FileAccess.Read);
                    byte[] buffer = new byte[4096];
                    int bytesRead = 0;

                    while ((bytesRead = fileStream.Read(buffer, 0, buffer.Length)) != 0)
                    {
                        rs.Write(buffer, 0, bytesRead);
                    }

                    fileStream.Close();
                    // No boundary follows the last file, because the closing trailer written after
                    // the loop supplies the final delimiter.
                    if (i < FilePath.Count() - 1)
                    {
                        rs.Write(boundarybytes, 0, boundarybytes.Length);
                    }
                }
                else
                {
                    // A missing file stops the upload at once and returns -11. The request has
                    // already been partly written and is never sent to completion.
                    return -11;
                }
            }

            byte[] trailer = System.Text.Encoding.ASCII.GetBytes("\r\n--" + boundary + "--\r\n");
            rs.Write(trailer, 0, trailer.Length);
            rs.Close();

            try
            {
                // GetResponse throws a WebException for error statuses, so a 4xx or 5xx answer
                // also ends in the catch below and returns -999.
                using (WebResponse wresp = wr.GetResponse())
                {
                    if (wresp != null)
                    {
                        wresp.Close();
                        wr.Abort();
                        return 0;
                    }

                    return -1;
                }
            }
            catch (Exception ex)
            {
                return -999;
            }
            finally
            {
                wr = null;
            }
        }

        /// <summary>
        /// Callers get three kinds of string: the trimmed body on success, "HTTP Error:
        /// &lt;status&gt;" on a non-success status, and "Error: &lt;message&gt;" for a failure
        /// inside the request. They must tell these apart from real content.
        /// </summary>
        public string DownloadLinkFile(string url)
        {
            try
            {
                using (System.Net.Http.HttpClient httpClient = new System.Net.Http.HttpClient())
                {
                    try
                    {
                        // Make the GET request
                        var response = httpClient.GetAsync(url).Result;

                        // Check if the request was successful
                        if (response.IsSuccessStatusCode)
                        {
                            // .Result blocks the calling thread until the whole body has been
                            // read.
                            string content = response.Content.ReadAsStringAsync().Result;
                            return content.Trim();
                        }
                        else
                        {
                            return string.Format("HTTP Error: {0}", response.StatusCode);
                        }
                    }
                    catch (Exception e)
                    {
                        return "Error: " + e.Message;
                    }
                }
            }
            catch (Exception e)
            {
                // Only failures outside the inner try reach here, such as building the HttpClient,
                // and they yield an empty string.
                return "";
            }
        }

        /// <summary>
        /// The output file is created, or truncated, before the request is made. Any failure,
        /// including an empty response body, therefore leaves an empty or partial file at
        /// outputFilePath and returns false.
        /// </summary>
        public bool DownloadZipFile(string url, string outputFilePath)
        {
            byte[] buffer = new byte[32768];
            int offset = 0;
            bool anyRead = false;

            try
            {
                using (FileStream outputStream = new FileStream(outputFilePath, FileMode.Create, FileAccess.Write))
                {
                    using (WebResponse webResponse = WebRequest.Create(url).GetResponse())
                    {
                        using (Stream responseStream = webResponse.GetResponseStream())
                        {
                            int count;
                            do
                            {
                                count = responseStream.Read(buffer, 0, buffer.Length);
                                // A body whose very first read returns zero bytes counts as a
                                // failed download, not as an empty zip.
                                if (count == 0 && !anyRead)
                                    return false;
                                anyRead = true;
                                // The loop stops after the read that returns 0; writing that
                                // zero-length count adds nothing to the file.
                                outputStream.Write(buffer, 0, count);
                            }
                            while (count > 0);
                        }

                        return true;
                    }
                }
            }
            catch (Exception ex)
            {
                return false;
            }
        }

        /// <summary>
        /// Passes the service string through unchanged. Failures come back as the text "-999" or
        /// "-101", so callers must check for those values before treating the result as grid data.
        /// </summary>
        public string BindRunningJobGrid(string UserName)
        {
            try
            {
                return m_CoolSimService.bindRunningJobGrid_CS_4_5_Above(UserName);
            }
            catch (Exception ex)
            {
                if (ex.Message.Contains("The remote name could not be resolved"))
                {
                    return Convert.ToString(-999);
                }

                return Convert.ToString(-101);
            }
        }

        /// <summary>
        /// Same pass-through and "-999"/"-101" failure strings as BindRunningJobGrid.
        /// </summary>
        public string IsUserSubscriber(string UserName)
        {
            try
            {
                return m_CoolSimService.isUserSubscriber(UserName);
            }
            catch (Exception ex)
            {
                if (ex.Message.Contains("The remote name could not be resolved"))
                {
                    return Convert.ToString(-999);
                }

                return Convert.ToString(-101);
            }
        }

        /// <summary>
        /// Same pass-through and failure strings as BindRunningJobGrid.
        /// </summary>
        public string UserAllowJobStatus(string UserName)
        {
            try
            {
                return m_CoolSimService.userAllowJobStatus(UserName);
            }
            catch (Exception ex)
            {
                if (ex.Message.Contains("The remote name could not be resolved"))
                {
                    return Convert.ToString(-999);
                }
                return Convert.ToString(-101);
            }
        }

        /// <summary>
        /// Only a host-resolution failure is turned into "-999". Every other exception is rethrown
        /// with its original stack, so callers of this method must handle exceptions themselves.
        /// </summary>
        public string KillProjectCSClient(string UserName, string ProjectId)
        {
            try
            {
                return m_CoolSimService.killProjectCSClient(UserName, ProjectId);
            }
            catch (Exception ex)
            {
                if (ex.Message.Contains("The remote name could not be resolved"))
                {
                    return Convert.ToString(-999);
                }

                throw;
            }
        }
    }

    /// <summary>
    /// Declares no members and is not referenced elsewhere in this file.
    /// </summary>
    internal class CoolSimRSFStatusCode
    {
    }
}

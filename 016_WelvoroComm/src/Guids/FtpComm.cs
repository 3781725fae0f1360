/*
 * Uploads local files to a folder on an FTP server. The host, path, user name, password and link
 * are named StringComm children created by the constructor, and the properties read and write
 * their Value. OpenConnection must run first: it builds the folder request m_ftp with credentials
 * and keep-alive. UploadFiles then copies those settings into a new request for each file path in
 * FileNames and streams each file up in fixed-size chunks.
 */
using Welvoro.Comm.Base;
using System;
using System.IO;
using System.Net;
using Welvoro.Comm.Context;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;

namespace Welvoro.Comm.Guids
{
    public class FtpComm : DocumentComm
    {
        /// <summary>
        /// Each of these string properties reads and writes the Value of the child atom with its
        /// own name, so the constructor's Add calls must have run before any access.
        /// </summary>
        public virtual string FTPHost
        {
            get
            {
                return ((StringComm)this["FTPHost"]).Value;
            }
            set
            {
                ((StringComm)this["FTPHost"]).Value = value;
            }
        }

        public virtual string FTPPath
        {
            get
            {
                return ((StringComm)this["FTPPath"]).Value;
            }
            set
            {
                ((StringComm)this["FTPPath"]).Value = value;
            }
        }

        public virtual string FTPUsername
        {
            get
            {
                return ((StringComm)this["FTPUsername"]).Value;
            }
            set
            {
                ((StringComm)this["FTPUsername"]).Value = value;
            }
        }

        public virtual string FTPPassword
        {
            get
            {
                return ((StringComm)this["FTPPassword"]).Value;
            }
            set
            {
                ((StringComm)this["FTPPassword"]).Value = value;
            }
        }

        public virtual string FTPLink
        {
            get
            {
                return ((StringComm)this["FTPLink"]).Value;
            }
            set
            {
                ((StringComm)this["FTPLink"]).Value = value;
            }
        }

        /// <summary>
        /// Returns the child named "LogList" as the list of local file paths that UploadFiles opens
        /// and sends.
        /// </summary>
        public StringListComm FileNames
        {
            get
            {
                return (StringListComm)this["LogList"];
            }
        }

        /// <summary>
        /// A template request set by OpenConnection. The shown code never sends it; UploadFiles
        /// only copies its URI, credentials, keep-alive and method.
        /// </summary>
        private FtpWebRequest m_ftp;

        public FtpComm()
            : base()
        {
            this.Add("FTPHost", new StringComm());
            this.Add("FTPPath", new StringComm());
            this.Add("FTPUsername", new StringComm());
            this.Add("FTPPassword", new StringComm());
            this.Add("FTPLink", new StringComm());
        }

        public virtual void OpenConnection(ICommContext context)
        {
            // With a null or empty host nothing happens, and m_ftp keeps its previous value, which
            // is null on a fresh object.
            if (!string.IsNullOrEmpty(FTPHost))
            {
                string fullurl = FTPHost;
                string ftpObjectUri = "ftp://" + fullurl + "/" + FTPPath + "/";
                m_ftp = (FtpWebRequest)WebRequest.Create(ftpObjectUri);
                m_ftp.Credentials = new NetworkCredential(FTPUsername, FTPPassword);
                m_ftp.KeepAlive = true;
            }
        }

        public virtual void CloseConnection(ICommContext context)
        {
        }

        public virtual void UploadFiles(ICommContext context)
        {
            // Chunk size in bytes: a 250000-byte file is sent as 100000, 100000 and then 50000.
            long bytesRead = 100000;
            // Needs OpenConnection to have set m_ftp first; each file gets its own request built
            // from it.
            m_ftp.Method = WebRequestMethods.Ftp.UploadFile;
            foreach (StringComm filename in FileNames.Atoms)
            {
                var localfile = File.OpenRead(filename.Value);
                // GetFileName drops the local folders and EscapeDataString encodes the rest. A
                // local path ending in "a b.txt" is therefore sent as a%20b.txt under the folder
                // URI.
                var request = (FtpWebRequest)WebRequest.Create(new Uri(m_ftp.RequestUri, Uri.EscapeDataString(System.IO.Path.GetFileName(filename.Value))));
                request.Credentials = m_ftp.Credentials;
                request.KeepAlive = m_ftp.KeepAlive;
                request.Method = m_ftp.Method;
                Stream writingStream = request.GetRequestStream();
                long size = localfile.Length;

                // An empty file skips the loop but still opens and closes a request stream, so an
                // empty upload is still sent.
                while (size > 0)
                {
                    long bytesToRead = Math.Min(size, bytesRead);
                    var data = new byte[bytesToRead];
                    try
                    {
                        localfile.Read(data, 0, data.Length);
                        writingStream.Write(data, 0, data.Length);
                    }
                    catch (Exception)
                    {
                        // On a read or write error the streams are closed and the error is passed
                        // on.
                        writingStream.Close();
                        localfile.Close();
                        throw;
                    }
                    size -= bytesToRead;
                }

                writingStream.Close();
                // Fetching and closing the response completes this file's transfer before the next
                // file's request is created.
                request.GetResponse().Close();
                localfile.Close();
            }
        }
    }
}

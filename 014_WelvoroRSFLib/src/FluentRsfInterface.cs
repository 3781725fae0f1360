using System;
using System.Web;
using System.Collections.Generic;
using System.Collections;
using System.IO;

namespace Welvoro.RSFLib
{
    /// <summary>
    /// This is a wrapper class for all functions membersof RSF. 
    /// </summary>
    public class FluentRsfInterface : IRsfInterface
    {
        #region methods
        private MsgApiService msgApiService;

        // Variables
        private string Url = null;
        private string Local_Wsdl_File = null;
        private string End_Point_Url = null;
        private int exitCode;

        /// <summary>
        /// This function fetches the list of projects with their jobs.
        /// Each entry holds the project name, the number of jobs and, per job,
        /// the job id, job state, retrieved flag, cpu time, start date and end date.
        /// </summary>
        /// <param name="ShowAllJobs">Takes value TRUE to also list the details of jobs whose results were already retrieved</param>
        /// <returns>Returns the list of projects</returns>
        public ArrayList GetProjectList(string SessionId, bool ShowAllJobs)
        {
            ArrayList slist = new ArrayList();
            String[] projectNames;
            int theProjectJobsCount = -1;
            String theProjectJobs;

            int curProjectId;
            int curQueueId;
            int curAppId;
            String curUserInfo;
			
			int projectsCount = 0;

            try
            {
                // Getting the project list from WebService
                exitCode = msgApiService.projectList(SessionId, 0, "*", out projectNames);

                if (exitCode != 0)
                {
                    return slist;
                }

			    try
			    {
				    // A null name array throws here and yields an empty list.
				    projectsCount = projectNames.Length;
			    }
			    catch(Exception ex)
			    {
                    return slist;			
			    }

                for (int i = 0; i < projectsCount; i++)
                {
                    theProjectJobs = "";
                    String curProject = projectNames[i];

                    curProjectId = 0;
                    curQueueId = 0;
                    curAppId = 0;

                    try
                    {
                        exitCode = msgApiService.projectFind(SessionId, curProject, out curProjectId);
                    }

                    catch
                    {
                        {
                            return slist;
                        }
                    }

                    // A project whose id cannot be found is skipped without an entry.
                    if (exitCode != 0)
                        continue;

				    String[] jobs;
                    try
                    {
                        exitCode = msgApiService.jobList(SessionId, curProjectId, curQueueId, curAppId, 0, out jobs);
                    }
                    catch
                    {
                        return slist;
                    }

                    if (exitCode == 0)
                    {
                        try
                        {
                            theProjectJobsCount = jobs.Length;
                        }
                        catch
                        {
                            // A null job array gives -1. The inner loop then does not run, but -1
                            // appears as the count in the entry.
                            theProjectJobsCount = -1;
                        }
                    }
                    else
                    {
                        // When jobList fails, the project is still listed, with a count of 0.
                        theProjectJobsCount = 0;
                    }

                    for (int j = 0; j < theProjectJobsCount; j++)
                    {
                        JobInfoStruct jis = msgApiService.jobInfo(SessionId, Convert.ToInt32(jobs[j]));
                        if (jis.status != 0)
                        {
                            // One failed jobInfo ends the whole listing and returns only the
                            // projects gathered so far.
                            return slist;
                        }
                        curUserInfo = jis.userInfo;
                        if (curUserInfo != "Retrieved" || ShowAllJobs)
                        {
                            theProjectJobs = theProjectJobs + jis.id.ToString() + "," + jis.jobState + ",";
                            if (curUserInfo == "Retrieved")
                                theProjectJobs = theProjectJobs + "Yes,";
                            else
                                theProjectJobs = theProjectJobs + "No,";
                            // The cpu time and dates follow the id, state and retrieved flag of
                            // each listed job.
                            theProjectJobs = theProjectJobs + jis.cpuTime.ToString() + "," + jis.dateStarted + "," + jis.dateEnded + ",";
                        }
                    }
                    // Each entry has the form "name,count,job fields...", with a trailing comma
                    // after every field. The count is the server's job count, even when retrieved
                    // jobs are left out because ShowAllJobs is false.
                    slist.Add(projectNames[i] + "," + theProjectJobsCount.ToString() + "," + theProjectJobs);

                }
            }
            catch
            {
                return slist;
            }
			
            msgApiService.disconnect(SessionId);
			
            return slist;
        }


        /// <summary>
        /// This site name is passed to connect on every login.
        /// </summary>
        private string RSFSite = "fluent";

		#region FluentSimulation 
        /// <summary>
        /// This function creates a new project when it does not exist yet.
        /// It uses the job name as project label
        /// Uploads all the file that is required for the job
        /// Validates whether file is uploaded or not.
        /// Creates and submits the job.
        /// </summary>
        /// <param name="JobName">The project label of the project.</param>
        /// <param name="QueuePrefixed">The queue the job is submitted to.</param>
        /// <param name="WorkingDirectory">The local directory containing the files to upload.</param>
        /// <param name="FilesToUpload">A list of files that need to be uploaded.</param>
        /// <param name="FluentCPUsToBeUsed">The number of CPUs to be used to run this job</param>
        /// <returns>Returns the project id, or 0 on failure</returns>
        public int StartSimulation(string SessionId, string JobName, string QueuePrefixed, string FluentJournalFileName,
                                          string RSFapplication, string WorkingDirectory,SortedList FilesToUpload, string StackSize,
                                          int FluentCPUsToBeUsed, string FluentDimToBeUsed, string FluentJournalFileDir)
        {
            int projectId = 0;

            // At least one CPU is always requested; zero or negative counts become 1.
            FluentCPUsToBeUsed = Math.Max(FluentCPUsToBeUsed, 1);

            // Finding the project ID from project name - used for uploading/downloading files
            try
            {
                exitCode = msgApiService.projectFind(SessionId, JobName, out projectId);
                // Only exit code 14 from projectFind leads to creating the project. Exceptions are
                // swallowed, so fileList below may run with projectId 0.
                if (exitCode == 14)
                {
                    msgApiService.projectCreate(SessionId,0, JobName, JobName + "description", out projectId);
                }
            }
            catch
            {
            }

            string[] fileNames;
            try
            {
                exitCode = msgApiService.fileList(SessionId, projectId, "*", out fileNames);
            }
            catch
            {
                return 0;
            }

            if (exitCode != 0) 
                return 0;

            // A null file list from the server counts as an empty project.
            int nFilesInProject = (fileNames != null) ? fileNames.Length : 0;

            bool FileFound = false;

            // Verify if the file is already uploaded or not
            for (int i = 0; i < FilesToUpload.Count; i++)
            {
                for (int k = 0; k < nFilesInProject; k++)
                {
                    if (FilesToUpload.GetByIndex(i) == (object)fileNames[k])
                    {
                        FileFound = true;
                    }                   
                }


                // Paths are built by plain concatenation, so WorkingDirectory must end with a
                // directory separator.
                FileInfo TheFile = new FileInfo(WorkingDirectory + FilesToUpload.GetByIndex(i));

                if (FileFound == false)
                {
					if (TheFile.Exists == false)
                    {
                        return 0;
                    }


                    // Correct the format of jou file to unix format
                    if ((FilesToUpload.GetByIndex(i).ToString().Contains(".jou")))
					{
                        if (Util.FileRemoveCR(FilesToUpload.GetByIndex(i).ToString(), WorkingDirectory) == false)
                        {
                            return 0;
                        };
					}


                    // Correct the format of scm file to unix format
                    if ((FilesToUpload.GetByIndex(i).ToString().Contains(".scm")))
                    {
                        if (Util.FileRemoveCR(FilesToUpload.GetByIndex(i).ToString(), WorkingDirectory) == false)
                        {
                            return 0;
                        };
                    }
                    // Correct the format of csh file to unix format
                    if ((FilesToUpload.GetByIndex(i).ToString().Contains(".csh")))
                    {
                        if (Util.FileRemoveCR(FilesToUpload.GetByIndex(i).ToString(), WorkingDirectory) == false)
                        {
                            return 0;
                        };
                    }
                    // Journal, scheme and csh files, and names containing "convertTOunix", have
                    // their carriage returns stripped before upload. If any conversion fails, the
                    // whole call aborts with 0.
                    if (FilesToUpload.GetByIndex(i).ToString().Contains("convertTOunix"))
                    {
                        if (Util.FileRemoveCR(FilesToUpload.GetByIndex(i).ToString(), WorkingDirectory) == false)
                        {
                            return 0;
                        };
                    }

                     
					String filename = WorkingDirectory + FilesToUpload.GetByIndex(i);
					try
					{
						// Files uploaded before a failing one stay on the server; nothing is
						// undone.
						exitCode = DIME.DoFileUpload(SessionId, projectId, filename, msgApiService.Url);
					}
					catch (Exception e)
					{
						return 0;
					}
                    
                    if (exitCode != 0)
					{
						return 0;
					}
                }
            }

            // The job id returned by Start is not used. StartSimulation returns the project id
            // even if job creation or submission failed.
            Start(SessionId, QueuePrefixed, FluentJournalFileName, JobName, projectId, RSFapplication,
                   StackSize, FluentCPUsToBeUsed, FluentDimToBeUsed, FluentJournalFileDir);

            // Each public operation ends by disconnecting the session it was given, but only on
            // its success path. Early returns leave the session connected.
            msgApiService.disconnect(SessionId);
            return projectId;
        }
		#endregion FluentSimulation
        /// <summary>
        /// This function retrieves the input/output file.
        /// 
        /// </summary>
        /// <param name="SessionId"></param>
        /// <param name="WorkingDirectory">The local directory the files are written to.</param>
        /// <param name="labelProject">The project label of the project.</param>
        /// <param name="FilesToDownload">A list of files that need to be downloaded.</param>
        /// <returns>Returns true on success</returns>
        public bool RetrieveFiles(string SessionId, string WorkingDirectory,string labelProject,SortedList FilesToDownload, string labelJob)
        {
            int projectId = 0;
            int filesCopied = 0;

            // labelJob must parse as an integer. Convert.ToInt32 throws before any server call,
            // and that exception is not caught here.
            int jobId = Convert.ToInt32(labelJob);

            // Finding the project ID from project name - used for uploading/downloading files
            try
            {
                exitCode = msgApiService.projectFind(SessionId, labelProject, out projectId);
            }
            catch 
            {
                return false;
            }

            if (exitCode != 0) return false;

            
            int FilesToDownloadCnt = FilesToDownload.Count;
            
            // Get the files which wer epresent in the file list.
            String[] FilesToDownloadArray;
            FilesToDownloadArray = new String [FilesToDownloadCnt];

            for (int j = 0; j < FilesToDownloadCnt; j++)
            {
                // Null entries become "", which RSFFiles skips.
                if (FilesToDownload.GetByIndex(j) == null)
                    FilesToDownloadArray[j] = "";
                else
                    FilesToDownloadArray[j] = ((FilesToDownload.GetByIndex(j)).ToString());
            }

            // UpDownLoad 1 selects download, 0 selects upload and -1 selects delete only. Delete
            // is false here, so files stay on the server.
            if (RSFFiles(WorkingDirectory, SessionId, FilesToDownloadCnt,  out filesCopied,
                     FilesToDownloadArray, 1, false, projectId) == false)
            {
                return false;
            }

            // Set the retrieved property to jobs means; the results are fetched by the user.
            try
            {
                // The job is marked "Retrieved", the exact string GetProjectList compares against
                // to hide jobs. The exit code of this call is not checked.
                exitCode = msgApiService.jobSetUserInfo(SessionId, jobId, "Retrieved");
            }
            catch
            {
                return false;
            }
            

            msgApiService.disconnect(SessionId);
            return true;
        }

        /// <summary>
        /// This method kills the running job which is identified by jobId.
        /// </summary>
        /// <param name="labelJob">The id of the job to kill.</param>
        /// <returns>Returns true on success.</returns>
        public bool KillJob(string SessionId, string labelJob)
        {
            try
            {
                // Kill the job on the grid
                exitCode = msgApiService.jobKill(SessionId, Convert.ToInt32(labelJob));
            }
            catch (System.Exception e)
            {
                return false;
            }
            // Exit code 100 from jobKill is accepted as success, alongside 0.
            if (exitCode != 0 && exitCode != 100)
            {
                return false;
            }

              Disconnect(SessionId);
            return true;
        }

        /// <summary>
        /// Deletes project.
        /// </summary>
        /// <param name="labelProject"></param>
        /// <returns>Returns true on success.</returns>
        public bool DeleteProject(string SessionId, string labelProject)
        {
            try
            {
                // Delete the project
                exitCode = msgApiService.projectDelete(SessionId, 0, labelProject, 1);
            }
            catch (System.Exception e)
            {
                return false;
            }

            if (exitCode != 0)
            {
                return false;
            }

            Disconnect(SessionId);

            return true;
        }

        /// <summary>
        /// THis function fetches the file list of a project.
        /// It calls fileList() to get the list of all the file.
        /// </summary>
        /// <param name="curProjectId">projId - the unique id of an existing project. Must not 
        /// be 0</param>
        /// <returns>ArrayList containing the filenames.</returns>
        public ArrayList GetProjectFilesList(string SessionId, int curProjectId)
        {
            ArrayList AR = new ArrayList();
            String[] Filenames = null;
            int filesCount = 0;

            try
            {
                exitCode = msgApiService.fileList(SessionId, curProjectId, "*", out Filenames);
            }
            catch (Exception e)
            {
                // A failure returns null, while an empty project returns an empty list. Callers
                // must tell the two apart.
                return null;
            }

            if (exitCode != 0)
            {
                return null;
            }

            try
            {
                filesCount = Filenames.Length;
            }
            catch (NullReferenceException e)
            {
                // A null name array gives -1, so the loop is skipped and an empty list is
                // returned.
                filesCount = -1;
            }
         
            for (int i = 0; i < filesCount; i++)
            {
                    AR.Add(Filenames[i]);
            }

            Disconnect(SessionId);
            return AR;

        }      
        
        /// <summary>
        /// Reads the text from file using RSF function
        /// </summary>
        /// <param name="SessionId"></param>
        /// <param name="labelProject"></param>
        /// <param name="curFilename"></param>
        /// <param name="curLines"></param>
        /// <param name="headortail"></param>
        /// <returns></returns>
        public string ReadTailFileData(string SessionId, string labelProject, string curFilename, int curLines, string headortail)
        {
            int projectId = 0;


            // Finding the project ID from project name - used for uploading/downloading files
            try
            {
                exitCode = msgApiService.projectFind(SessionId, labelProject, out projectId);

                if (exitCode != 0)
                {
                    // A lookup failure returns "", which cannot be told apart from an empty file.
                    return "";
                }
            }
            catch (System.Exception e)
            {
                return "";
            }
            long offset = 0;
            long count = 0;

            if (headortail == "head")
            {
                offset = 0;
            }
            else if (headortail == "tail")
            {
                // For "tail" the offset passed to fileRead is -1 and for "head" it is 0. Any other
                // value of headortail leaves the offset at 0, and the text comes back without line
                // trimming.
                offset = -1;
            }

            // Requests about 80 characters per line, kept within 2048 to 32767. For example, 10
            // lines gives 800, raised to 2048; 500 lines gives 40000, lowered to 32767.
            count = curLines * 80;

            if (count < 2048)
            {
                count = 2048;
            }
            else if (count > (1024 * 32) - 1)
            {
                count = (1024 * 32) - 1;
            }

            FileReadStruct readBuffer;
            try
            {
                readBuffer = msgApiService.fileRead(SessionId, projectId, curFilename, offset, count, "text");
                if (readBuffer.status != 0)
                {
                    return "";
                }
            }
            catch
            {
                return "";
            }

            int linecnt = 0;
          
            int maxcnt = 0;
            string retVal = null;

            retVal = readBuffer.data;
            maxcnt = retVal.Length;
            int j;

            if (headortail == "head")
            {
                for (j = 0; j < maxcnt; j++)
                {
                    if (retVal.Substring(j, 1) == "\n")
                    {
                        linecnt++;
                        if (linecnt >= curLines)
                        {
                            retVal = retVal.Substring(0, j + 1);
                            break;
                        }
                    }
                }
            }
            else if (headortail == "tail")
            {
                for (j = maxcnt - 1; j > 0; j--)
                {
                    if (retVal.Substring(j, 1) == "\n")
                    {
                        linecnt++;
                        if (linecnt >= curLines)
                        {
                            break;
                        }
                    }
                }
                retVal = retVal.Substring(j);
            }

            return retVal;
        }

        /// <summary>
        /// RSF User login
        /// </summary>
        /// <param name="Username"></param>
        /// <param name="Password"></param>
        /// <param name="RsfUrl1"></param>
        /// <returns></returns>
        public String Login(String Username, String Password, String RsfUrl1)
        {
            string key = null;
            //  Invoke the Web service by calling the proxy method. Note however that it is only the proxy object that is called
            try
            {
                // RSF Msg API connection
                if (msgApiService == null)
                {
                    // The proxy is created once and reused. Its Url is reset on every login, so
                    // all later calls go to the last URL given.
                    msgApiService = new MsgApiService();
                }
                msgApiService.Url = RsfUrl1;

                exitCode = msgApiService.connect(Username, Password, RSFSite, out key);
                if (exitCode != 0)
                {
                    // These three error strings are returned in place of a session key. Callers
                    // must check for them before using the result as a SessionId.
                    return ("loginerror");
                }

                exitCode = msgApiService.checkSession(key);
                if (exitCode != 0)
                {
                    return ("checksessionerror");
                }
            }
            catch 
            { 
                return ("connectionerror"); 
            }

            return key;
        }

        /// <summary>
        /// Logout from RSF
        /// </summary>
        /// <returns></returns>
        public int Disconnect(string SessionId)
        {
            // This is called on the proxy without a null check, so Login must have run first.
            return msgApiService.disconnect(SessionId);
        }

        /// <summary>
        /// This function returns account balance.
        /// </summary>
        /// <returns>accountbalance in double.</returns>
        public double GetAccountBalance(string SessionId)
        {
            float balance = 0;
            float actbalance = 0;
            try
            {
                // A nonzero exit code or an exception leaves the balance at 0, which cannot be
                // told apart from a real zero balance.
                exitCode = msgApiService.GetAccountBalance(SessionId, out actbalance);
                if (exitCode == 0) 
                    balance = (float)actbalance;
            }
            catch (Exception e)
            {
            }

            Disconnect(SessionId);
            return (double)balance;
        }

        /// <summary>
        /// This module functions makes an upload to or a download from the server, depending on the
        /// parameter UpDownLoad. it has a lpoop so it handles many files.
        /// </summary>
        private bool RSFFiles(String WorkingDirectory, string SessionId, int nFilesIn, out int nFilesOut, String[] FileList, int UpDownLoad, bool Delete, int projID)
        {
            String tstPath = null;
            String fileString = null;
            int returnval = 0;

            // copy Upload or download  a file.

            nFilesOut = 0;
            for (int fileCount = 0; fileCount < (nFilesIn); fileCount++)
            {
                if (FileList[fileCount] == "")
                    continue;
                fileString = FileList[fileCount];
                if (UpDownLoad == 1) // RSF download
                {
                    tstPath = WorkingDirectory + fileString;
					try
					{
						returnval = DIME.DoFileDownload(SessionId, projID, fileString, tstPath, msgApiService.Url);
						// On download a nonzero return value aborts with false, and a file is
						// counted only when the call succeeds. A NullReferenceException skips the
						// file without counting it and the loop continues; any other exception
						// aborts with false.
						if (returnval != 0)
						{
							return false;
						}
						nFilesOut++;
					}
                    catch (NullReferenceException e)
                    {
                    }
					catch (Exception e)
                    {
                        return false;
                    }
                }        
                // uploading
                if (UpDownLoad == 0)
                {
                    try
                    {
                        returnval = DIME.DoFileUpload(SessionId, projID, fileString, msgApiService.Url);
                        nFilesOut++;
                    }
                    catch (Exception e)
                    {
                        return false;
                    }
                    if (returnval != 0)
                    {
                        return false;
                    }
                }
                if (Delete == true)
                {
                    // Do delete
                    try
                    {
                        returnval = msgApiService.fileDelete(SessionId, projID, fileString, 0);
                        // Deleted files are counted only in delete-only mode, so that upload or
                        // download plus delete does not count a file twice.
                        if (UpDownLoad == -1)
                        {
                            nFilesOut++;
                        }
                    }
                    catch (Exception e)
                    {
                        return false;
                    }
                    if (returnval != 0)
                    {
                        return false;
                    }
                }
            }

            return true;
        }

        /// <summary>
        /// This function creates and submits the job.
        /// </summary>
        /// <returns>Returns the job id.</returns>
        public int Start(string SessionId, string QueuePrefixed, string FluentJournalFileName, string labelProject, int curProjectId,
                         string RSFapplication, string StackSize, int FluentCPUsToBeUsed, string FluentDimToBeUsed, string FluentJournalFileDir)
        {
            string theAppPars = null;
			int QueueId = 0;
            int labelJobId = 0;
            
            string filename = null;


            try
            {
                // If queueFind fails without throwing, QueueId stays 0 and is sent as queue=0.
                exitCode = msgApiService.queueFind(SessionId, QueuePrefixed, out QueueId);
            }
            catch
            {
                return 0;
            }

            // The output name is derived from the journal name: "run.jou" or "run.csh" becomes
            // "run_rsf.trn". With neither extension, filename stays null and primary_output is
            // written empty.
            if (FluentJournalFileName.Contains(".jou"))
            {
                filename = FluentJournalFileName.Replace(".jou", "_rsf.trn");
            }
            else if (FluentJournalFileName.Contains(".csh"))
            {
                filename = FluentJournalFileName.Replace(".csh", "_rsf.trn");
            }

            try
            {
                // The parameters are semicolon-separated key=value pairs. For example, dir "in/",
                // journal "run.jou", dim "3d", queue 7, 4 CPUs gives
                // "primary_input=in/run.jou;primary_output=run_rsf.trn;appVersion=3d;queue=7;useNullGraphics=gu;runtime=2.0;numCpus=4".
                theAppPars = "primary_input=" + FluentJournalFileDir + FluentJournalFileName + ";primary_output=" + filename + ";";

                // RSF Create Parameter list               
                if (!String.IsNullOrEmpty(FluentDimToBeUsed)) // The theDim parameter is null in case of old journal files (or when the dimension field does not exist)
                {
                    theAppPars = theAppPars + "appVersion=" + FluentDimToBeUsed + ";"; // Version of fluent executable to use, command to use -> v130_3d
                }
                theAppPars = theAppPars + "queue=" + Convert.ToString(QueueId) + ";useNullGraphics=gu;runtime=2.0;numCpus=" + Convert.ToString(FluentCPUsToBeUsed);

                if (!String.IsNullOrEmpty(StackSize))
                {
                    // StackSize is appended as it is, with no separator after the numCpus value.
                    // It must therefore begin with ";" to form its own parameter.
                    theAppPars += StackSize;
                }

                // RSF Create Job.
                // An exception here is swallowed and labelJobId stays 0. jobSubmit is still called
                // with that id, and 0 is returned.
                exitCode = msgApiService.jobCreate(SessionId, curProjectId, RSFapplication, theAppPars, labelProject, out labelJobId);
             }
            catch
            {
            }
            try
            {
                exitCode = msgApiService.jobSubmit(SessionId, labelJobId, QueuePrefixed);
            }
            catch
            {
            } 

            return labelJobId;
        }
        #endregion methods
    }
}

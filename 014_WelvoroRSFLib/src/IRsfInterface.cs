/*
 * Declares the calls made on the remote solver service. Login yields the session id string, and
 * each of the other members takes that string as its first argument, so Login comes before all of
 * them.
 */
using System;
using System.Collections;

namespace Welvoro.RSFLib
{
    /// <summary>
    /// The remote solver service as CoolSim calls it; see FluentRsfInterface.
    /// </summary>
    public interface IRsfInterface
    {
        /// <summary>
        /// In the tests the implementing class returns "loginerror" or "connectionerror" here in
        /// place of a session id.
        /// </summary>
        String Login(String Username, String Password, String RsfUrl1);
        int Disconnect(string SessionId);
        double GetAccountBalance(string SessionId);
        ArrayList GetProjectList(string SessionId, bool ShowAllJobs);
        bool RetrieveFiles(string SessionId, string WorkingDirectory, string labelProject, SortedList FilesToDownload, string labelJob);
        bool DeleteProject(string SessionId, string labelProject);
        int StartSimulation(string SessionId, string JobName, string QueuePrefixed, string FluentJournalFileName,
                            string RSFapplication, string WorkingDirectory, SortedList FilesToUpload, string StackSize,
                            int FluentCPUsToBeUsed, string FluentDimToBeUsed, string FluentJournalFileDir);
    }
}

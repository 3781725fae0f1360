/*
 * Downloads text from the address in LatestURL when a "CheckLatestVersion" command runs, reading
 * the whole response into a local string. A new WebClient is created on each run and is disposed
 * by the using block. The download sits inside a try that catches only WebException. HTTP 401 and
 * 404 responses are treated as no content, any other HTTP status is rethrown, and a WebException
 * that has no HTTP response ends the run without an error.
 */
using System.IO;
using System.Windows.Forms;
using Welvoro.Comm;
using Welvoro.Comm.Base;
using System.Net;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.CoolSim.Actions;

namespace Welvoro.CoolSim.Actions
{
    // ----------------------------------------------------------------------------------------
    //   CheckLatestVersion
    // ----------------------------------------------------------------------------------------
    //
    public class CheckLatestVersion : ModelCommand
    {

        // --------------------------------------------------
        //   Fields
        // --------------------------------------------------
        #region Fields
        private string m_latestURL;
        #endregion


        // ------------------------------------------------
        //   LatestURL
        // ------------------------------------------------
        #region LatestURL
        [StateProperty(FieldTypes.Text)]
        public virtual string LatestURL
        {
            // Returns the stored address without checking it, so an unusable value fails only when
            // run passes it to OpenRead.
            get
            {
                return m_latestURL;
            }
            set
            {
                m_latestURL = value;
            }
        }
        #endregion
        // --------------------------------------------------
        //   Constructor
        // --------------------------------------------------
        #region Constructor
        public CheckLatestVersion() : base()
        {
            // The key is "CheckLatestVersion", and IsMatch tests for the same name.
            m_commandKey = "CheckLatestVersion";
        }
        #endregion

        // ------------------------------------------------
        //   IsMatch
        // ------------------------------------------------
        #region IsMatch
        public override bool IsMatch(CommandEventArgs args)
        {
            // Match the command name
            if (args.CommandName == "CheckLatestVersion") return true;
            // No Match
            return false;
        }
        #endregion


        // ----------------------------------------
        //   run
        // ----------------------------------------
        #region run
        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            string releaseNotesContents = null;
            using (WebClient client = new WebClient())
            {
                string username = string.Empty;
                string password = string.Empty;
                // Credentials are attached only when both username and password are non-empty.
                // Otherwise the request is sent without explicit credentials.
                if (!string.IsNullOrEmpty(username) && !string.IsNullOrEmpty(password))
                    client.Credentials = new NetworkCredential(username, password);
                try
                {
                    // If OpenRead fails, the failure surfaces as WebException and is handled by
                    // the catch below. On success, ReadToEnd reads the entire body into one
                    // string.
                    StreamReader streamReader = new StreamReader(client.OpenRead(LatestURL));
                    releaseNotesContents = streamReader.ReadToEnd();
                }
                catch (WebException exc)
                {
                    // Only errors that carry an HttpWebResponse reach the status switch. Others,
                    // such as a failure to connect, are caught without being rethrown and leave
                    // releaseNotesContents null.
                    if (exc.Response is HttpWebResponse)
                    {
                        switch (((HttpWebResponse)exc.Response).StatusCode)
                        {
                            // Example: when the server answers 401 Unauthorized or 404 Not Found,
                            // the run ends normally with releaseNotesContents set to null.
                            case HttpStatusCode.Unauthorized:
                                {
                                    releaseNotesContents = null;
                                    break;
                                }
                            case HttpStatusCode.NotFound:
                                {
                                    releaseNotesContents = null;
                                    break;
                                }
                            default:
                                {
                                    // The bare throw rethrows the caught WebException with its
                                    // original stack trace. Callers of run therefore see statuses
                                    // such as 500.
                                    throw;
                                }
                        }
                    }
                }

            }

        }
        #endregion
    }
}

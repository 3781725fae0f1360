/*
 * Starts the Windows Forms program. Main builds MainApp, whose constructor sets up the shared
 * singletons, the CoolSim application, one package and one document. It then offers a newer
 * version and runs the registration page, then runs the application's AppSpec control as the main
 * form. Errors during setup are caught inside the constructor and passed to ShowError. Errors that
 * escape Main's own try block get a similar backup-and-report dialog. In both paths each package
 * is backed up first and its backup path is listed in the report.
 */
using System;
using System.Linq;
using System.IO;
using System.Windows.Forms;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Graphics.Setup;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Gui.Forms;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.CoolSim.Singletons;
using Welvoro.CoolSim.Forms;

namespace Welvoro.CoolSim
{
    /// <summary>
    /// Creates and initializes the application, its package and its document.
    /// </summary>
    public partial class MainApp
    {
        /// <summary>
        /// Session context whose current document, root document and package are set during
        /// initialization; it is also handed to the registration and welcome pages.
        /// </summary>
        private ICommContext m_context;
        /// <summary>
        /// Assigned only after the application is registered as current; it stays null if setup
        /// throws earlier, which Main checks before running a form.
        /// </summary>
        private CoolSimApplication m_app;
        public CoolSimApplication App
        {
            get
            {
                return m_app;
            }
        }
        /// <summary> MainApp public constructor </summary>
        public MainApp(string[] args)
        {
            InitializeCommApp(args);
        }

        /// <summary>
        /// Backs up the open packages and shows a report of the given error
        /// </summary>
        public void ShowError(Exception er, string additional)
        {
            MessageViewer MessageBox = new MessageViewer();
            // The label text is also used as the start of the message body.
            string sBackupMsgs = MessageBox.MessageLabel =
                "CoolSim exited with a severe exception.";
            MessageBox.TitleText = "Severe Error Report";
            string sBackups = "";
            // Any exception while backing up is discarded so the report dialog still appears.
            try
            {
                if (App != null)
                {
                    foreach (IPackageComm xPackage in App.GetCommChildren<IPackageComm>(false))
                    {
                        xPackage.PerformBackup(xPackage.CurrentContext);
                        sBackups += xPackage.GetBackupPath(xPackage.CurrentContext) + Environment.NewLine;
                    }
                }
            }
            catch (Exception)
            {
            }
            // Backup paths go ahead of the label text, one per line.
            if (!String.IsNullOrEmpty(sBackups))
                sBackupMsgs = "Backups:" + Environment.NewLine + sBackups + sBackupMsgs;
            MessageBox.MessageText = sBackupMsgs + Environment.NewLine
                + "Details:" + Environment.NewLine + er.ToString()
                + Environment.NewLine + er.Message + Environment.NewLine
                + additional;
            MessageBox.Cursor = Cursors.Arrow;
            // All text is selected before the modal dialog opens.
            MessageBox.SelectAllText();
            MessageBox.ShowDialog();
        }

        /// <summary> Initialize the CommApp server part application object </summary>
        private void InitializeCommApp(string[] args)
        {
            // Exceptions never leave the constructor; a missing file reports its FileName as extra
            // text, and any other exception repeats its Message.
            try
            {
                // Both singletons are created only for their construction; the instances are not
                // kept here.
                new LocalCommHandler();
                // new singleton to convert units
                new Legacy.ConverterUtils();

                // Create and Initialize the server engine objects
                // this is the CoolSim Application object (session and package)
                CoolSimApplication app = new CoolSimApplication();
                app.Name = CoolSimConstants.Instance.ApplicationName.Value;
                app.CommandLineArguments = args.ToList();
                // Taken before initialization and reused below as the same context object as
                // m_context.
                ICommContext context = app.Session.CurrentContext;
                // The application is registered and made current before units are reloaded and
                // initialization runs.
                ApplicationManager.Instance.AddApplication(app, null);
                ApplicationManager.Instance.CurrentApplication = app;
                // set the main application object
                m_app = app;
                UnitsManager.Instance.ReloadUnitsFromResource();
                app.PreInitializeApplication(app.Session.CurrentContext);
                app.InitializeApplication(context);
                // Changes the process working directory, so later relative paths resolve against
                // the application's working directory.
                System.Environment.CurrentDirectory = app.GetWorkingDirectory(context);

                CoolSimPackage package = new CoolSimPackage();
                // The package joins the application before the document is attached to it.
                app.AddPackage(package);
                // Create the document object
                CoolSimDoc document = new CoolSimDoc();

                //package initialization
                m_context = context;
                package.AddDocument(document);
                // The context's document, root document and package are set before
                // InitializeDocument, which receives this context.
                m_context.CurrentDocument = document;
                m_context.CurrentRootDocument = document;
                m_context.CurrentPackage = package;
                document.InitializeDocument(m_context);
                int checkuser = new CoolSimRSF(app.Session.CurrentContext).Authentication();
                string currentVersion = context.CurrentApplication.GetProductVersion();
                // The version prompt is skipped when Authentication returns -999 or -101; for
                // example, a result of -101 gives no prompt whatever NewVersionNotification would
                // return.
                if (!(checkuser == -999) && !(checkuser == -101) && app.NewVersionNotification(currentVersion))
                {
                    if (DaylightMessageBox.Show("A newer version of CoolSim is available.\n"
                            + "Download it from vendor-downloads.example now?", "New Version Available",
                            MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                            == DialogResult.Yes)
                        System.Diagnostics.Process.Start(app.NewVersionDownloadUrl
                            ?? "https://vendor-downloads.example/download/");
                }
                RegistrationPage RegPage = new RegistrationPage(m_context);
                RegPage.Load();
                // StartApp runs only for a valid user; m_app is already set either way.
                if (RegPage.IsValidUser)
                {
                    StartApp(args, context, package, document, app);
                    // The welcome page loads only when GetRegistryWelcomeKey returns false.
                    if (!app.GetRegistryWelcomeKey())
                    {
                        WelcomePage WelPage = new WelcomePage(m_context);
                        WelPage.Load();
                    }
                }
            }
            catch (FileNotFoundException ex)
            {
                ShowError(ex, ex.FileName);
            }
            catch (Exception ex)
            {
                ShowError(ex, ex.Message);
            }
        }

    }

    internal static class Program
    {
        /// <summary> The main entry point for the application. </summary>
        [STAThread]
        static void Main(string[] args)
        {
            // Both calls come before any form is created, as Windows Forms requires.
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            MainApp MainApp_ = null;
            try
            {
                MainApp_ = new MainApp(args);

                // Run starts only when the application and its AppSpec exist; the raw control is
                // cast to the main Form.
                if (MainApp_ != null && MainApp_.App != null && MainApp_.App.AppSpec != null)
                {
                    Application.Run((Form)((IViewSpec)MainApp_.App.AppSpec).ControlProxy.RawControl);
                }
            }
            catch (Exception ex)
            {
                // If the main form was created and is not disposed, Main returns without a report.
                if (MainApp_ != null &&
                    !((Control)((IViewSpec)MainApp_.App.AppSpec).ControlProxy.RawControl).IsDisposed)
                    return;
                MessageViewer MessageBox = new MessageViewer();
                string sBackupMsgs = MessageBox.MessageLabel =
                    "CoolSim exited with an exception.";
                MessageBox.TitleText = "Severe Error Report";
                string sBackups = "";
                try
                {
                    if (MainApp_ != null && MainApp_.App != null)
                    {
                        // Same backup pass as ShowError, with failures ignored.
                        foreach (IPackageComm xPackage in MainApp_.App.GetCommChildren<IPackageComm>(false))
                        {
                            xPackage.PerformBackup(xPackage.CurrentContext);
                            sBackups += xPackage.GetBackupPath(xPackage.CurrentContext) + Environment.NewLine;
                        }
                    }
                }
                catch (Exception)
                {
                }
                if (!String.IsNullOrEmpty(sBackups))
                    sBackupMsgs = "Backups:" + Environment.NewLine + sBackups + sBackupMsgs;
                // Unlike ShowError, the message comes before the full exception text here.
                MessageBox.MessageText = "This text has been copied to your clipboard." + Environment.NewLine
                    + sBackupMsgs + Environment.NewLine
                    + "Details:" + Environment.NewLine + ex.Message
                    + Environment.NewLine + ex.ToString();
                MessageBox.Cursor = Cursors.Arrow;
                MessageBox.SelectAllText();
                MessageBox.ShowDialog();
            }
        }
    }
}

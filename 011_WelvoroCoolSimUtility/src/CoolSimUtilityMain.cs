using System;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Context;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Graphics.Setup;
using Welvoro.CoolSim;
using Welvoro.CoolSim.Singletons;
using CoolSimLegacy.Utility;

namespace Welvoro.CoolSimUtility
{
    internal static class Program
    {
        /// <summary>
        /// Starts the utility as CoolSim starts (see 001 coolsimMain/coolsimStart) but without a
        /// window: the startup system runs the work queued from the arguments, then the
        /// application closes.
        /// </summary>
        [STAThread]
        static void Main(string[] args)
        {
            new LocalCommHandler();
            new Welvoro.CoolSim.Legacy.ConverterUtils();

            CoolSimUtilityApp app = new CoolSimUtilityApp();
            app.Name = CoolSimConstants.Instance.ApplicationName.Value;
            app.CommandLineArguments = args.ToList();
            ICommContext context = app.Session.CurrentContext;
            ApplicationManager.Instance.AddApplication(app, null);
            ApplicationManager.Instance.CurrentApplication = app;
            UnitsManager.Instance.ReloadUnitsFromResource();
            new LegacyReader(app);
            app.PreInitializeApplication(context);
            app.InitializeApplication(context);
            System.Environment.CurrentDirectory = app.GetWorkingDirectory(context);

            CoolSimPackage package = new CoolSimPackage();
            app.AddPackage(package);
            CoolSimDoc document = new CoolSimDoc();
            package.AddDocument(document);
            context.CurrentDocument = document;
            context.CurrentRootDocument = document;
            context.CurrentPackage = package;
            document.InitializeDocument(context);

            // Stand-in until the application makes its own thread handler.
            if (app.ThreadHandler == null)
            {
                app.ThreadHandler = new ThreadHandlerComm();
                app.Add("ThreadHandler", app.ThreadHandler);
            }

            app.PrepareToBuildSystems(context);
            app.BuildSystems(context);
            app.InitializeSystems(context);
            // The queued work goes on in threads; their completions come through the message loop.
            while (app.HasRunningThreads())
            {
                Application.DoEvents();
                Thread.Sleep(20);
            }
            app.ShutdownStartup(context);

            // No window shows the messages: the errors go to the output CoolSim reads.
            foreach (IMessageComm message in app.GetMessageLibrary().GetCommChildren<IMessageComm>(true))
            {
                if (message.Key == MessageKey.Error)
                    Console.WriteLine(message.Name + ": " + message.Message);
            }
            // CoolSim's ProcessComm hands text on only with the progress line that follows it.
            Console.WriteLine("100%");
            app.CloseOut(context);
            // The embedded library engine keeps pooled attachments; under Mono the process can
            // hang at exit while they are open.
            FirebirdSql.Data.FirebirdClient.FbConnection.ClearAllPools();
        }
    }
}

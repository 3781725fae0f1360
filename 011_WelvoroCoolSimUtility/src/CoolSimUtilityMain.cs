using System;
using System.Linq;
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
            System.Console.Error.WriteLine("STEP 1");
            new Welvoro.CoolSim.Legacy.ConverterUtils();
            System.Console.Error.WriteLine("STEP 2");

            CoolSimUtilityApp app = new CoolSimUtilityApp();
            System.Console.Error.WriteLine("STEP 3");
            app.Name = CoolSimConstants.Instance.ApplicationName.Value;
            System.Console.Error.WriteLine("STEP 4");
            app.CommandLineArguments = args.ToList();
            System.Console.Error.WriteLine("STEP 5");
            ICommContext context = app.Session.CurrentContext;
            System.Console.Error.WriteLine("STEP 6");
            ApplicationManager.Instance.AddApplication(app, null);
            System.Console.Error.WriteLine("STEP 7");
            ApplicationManager.Instance.CurrentApplication = app;
            System.Console.Error.WriteLine("STEP 8");
            UnitsManager.Instance.ReloadUnitsFromResource();
            System.Console.Error.WriteLine("STEP 9");
            new LegacyReader(app);
            System.Console.Error.WriteLine("STEP 10");
            app.PreInitializeApplication(context);
            System.Console.Error.WriteLine("STEP 11");
            app.InitializeApplication(context);
            System.Console.Error.WriteLine("STEP 12");
            System.Environment.CurrentDirectory = app.GetWorkingDirectory(context);
            System.Console.Error.WriteLine("STEP 13");

            CoolSimPackage package = new CoolSimPackage();
            System.Console.Error.WriteLine("STEP 14");
            app.AddPackage(package);
            System.Console.Error.WriteLine("STEP 15");
            CoolSimDoc document = new CoolSimDoc();
            System.Console.Error.WriteLine("STEP 16");
            package.AddDocument(document);
            System.Console.Error.WriteLine("STEP 17");
            context.CurrentDocument = document;
            System.Console.Error.WriteLine("STEP 18");
            context.CurrentRootDocument = document;
            System.Console.Error.WriteLine("STEP 19");
            context.CurrentPackage = package;
            System.Console.Error.WriteLine("STEP 20");
            document.InitializeDocument(context);
            System.Console.Error.WriteLine("STEP 21");

            app.PrepareToBuildSystems(context);
            System.Console.Error.WriteLine("STEP 22");
            app.BuildSystems(context);
            System.Console.Error.WriteLine("STEP 23");
            app.InitializeSystems(context);
            System.Console.Error.WriteLine("STEP 24");
            app.ShutdownStartup(context);
            System.Console.Error.WriteLine("STEP 25");
            foreach (Welvoro.Comm.Extensions.IMessageComm m in app.GetMessageLibrary().GetCommChildren<Welvoro.Comm.Extensions.IMessageComm>(true)) System.Console.Error.WriteLine("MSG " + m.Key + " " + m.Name + ": " + m.Message + " | " + m.DebugInfo);
            app.CloseOut(context);
            System.Console.Error.WriteLine("STEP 26");
        }
    }
}

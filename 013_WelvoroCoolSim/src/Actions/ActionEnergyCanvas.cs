/*
 * Under the "LoadCanvas" command key, creates a fresh CoolSim package holding one initialized
 * document and makes both current everywhere. run passes empty ids to doAction, which ignores
 * them. doAction adds the package to the application, initializes the document and its engine
 * before adding the document to the package, and calls GetRoom. It then points the session
 * context, the calling context and the package's own context at the new document and package. It
 * finishes by refreshing geometry, clearing recycle-library snapshots, raising the command's event
 * and ending the long-operation state.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.Singletons;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Forms;

namespace Welvoro.CoolSim.Actions
{
	internal class ActionEnergyCanvas : ActionGuiCommand
	{
		public ActionEnergyCanvas()
		{
			base.CommandKey = "LoadCanvas";
		}

		protected override void run(ICommBase caller, CommandEventArgs args)
		{
			doAction(string.Empty, string.Empty, caller, args);
		}

		protected override void doAction(string objectId, string viewSpecId, ICommBase caller, CommandEventArgs args)
		{
            CoolSimPackage coolsimPackage = new CoolSimPackage();
            args.Context.CurrentApplication.AddPackage(coolsimPackage);
            CoolSimDoc coolsimDoc = new CoolSimDoc();
            // Document and engine are initialized against the context before the document joins
            // the package.
            coolsimDoc.InitializeDocument(args.Context);
            coolsimDoc.InitializeEngine(args.Context);
            coolsimPackage.AddDocument(coolsimDoc);
            coolsimDoc.GetRoom();
            // The same document is assigned to the session context, the argument context and the
            // package context, so a reader of any of them sees the new document.
            args.Context.CurrentApplication.Session.CurrentContext.CurrentDocument = coolsimDoc;
            args.Context.CurrentApplication.Session.CurrentContext.CurrentRootDocument = coolsimDoc;
            args.Context.CurrentDocument = coolsimDoc;
            args.Context.CurrentPackage = coolsimPackage;
            args.Context.CurrentRootDocument = coolsimDoc;
            args.Context.CurrentApplication.Session.CurrentContext.CurrentRootDocument = coolsimDoc;
            args.Context.CurrentApplication.Session.CurrentContext.CurrentPackage = coolsimPackage;
            // Reads the package back through the session context set just above, so this reaches
            // the new package's own context.
            args.Context.CurrentApplication.Session.CurrentContext.CurrentPackage.CurrentContext.CurrentRootDocument = coolsimDoc;
            args.Context.CurrentApplication.Session.CurrentContext.CurrentPackage.CurrentContext.CurrentDocument = coolsimDoc;
            coolsimDoc.RefreshGeometry();
            args.Context.CurrentApplication.GetRecycleLibrary().ClearAllSnapShots(args.Context);
            RaiseEvent(this, args.Context);
            fireEndLongOperationEvent(args.Context);

        }
	}
}

/*
 * Defines the command keyed DeleteGraphicsObjects, with TargetPaths as its one data argument name.
 */
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Utils;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Graphics.Setup;
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Graphics.Commands
{
    public class DeleteObjectsCommand : ModelCommand
    {
        public DeleteObjectsCommand()
        {
            CommandKey = "DeleteGraphicsObjects";
            m_dataArgPropertyNames = "TargetPaths";
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            // Reads the root document through the session's current context rather than through
            // args.Context.CurrentRootDocument.
            IRootDocumentComm doc = args.Context.CurrentApplication.Session.CurrentContext.CurrentRootDocument;
        }
    }
}

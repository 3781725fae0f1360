/*
 * Opens the model tree window for the current context under the command key "ModelTree". run
 * bypasses the object lookup by calling doAction with empty ids.
 */
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Guids;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim.Forms;

namespace Welvoro.CoolSim.Actions
{
    class ActionOpenModelTree : ActionGuiCommand
    {
        public ActionOpenModelTree()
            : base()
        {
            this.CommandKey = "ModelTree";
        }

        protected override void run(ICommBase caller, CommandEventArgs args)
        {
            this.doAction(string.Empty, string.Empty, caller, args);
        }

        protected override void doAction(string objectId, string viewSpecId, ICommBase caller, CommandEventArgs args)
        {
            var rootDoc = args.Context.CurrentRootDocument;
            var obj = (ICommandBase)args.Context.CurrentDocument.FindObject<ICommBase>(this.DataPath, this.CurrentContext);

            var v = args.Context.GetDataItem("GraphicsViewPort");

            // ModelTree.Open receives the whole context and does the opening; this action keeps no
            // state of its own.
            ModelTree.Open(args.Context);
        }
    }
}

/*
 * Running the command builds a ModelDescription for the args' context, loads it, then raises the
 * command event with the original sender. The data argument property name is TargetPaths.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.CoolSim.Forms;

namespace Welvoro.CoolSim.Commands
{
    class ModelDescriptionCommand : ModelCommand
    {
        public ModelDescriptionCommand() : base()
        {
            CommandKey = "ModelDescription";
            m_dataArgPropertyNames = "TargetPaths";
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            new ModelDescription(args.Context).Load();
            RaiseEvent(sender, args.Context);
        }
    }
}

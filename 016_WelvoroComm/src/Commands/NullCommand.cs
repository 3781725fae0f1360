/*
 * A command with the key "Null" whose IsMatch accepts any args and whose run does nothing.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Expressions;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Guids;

namespace Welvoro.Comm.Commands
{
    /// <summary>
    /// Summary description for NullCommand
    /// </summary>
    public class NullCommand : CommandBase
    {

        public NullCommand()
            : base()
        {
            this.CommandKey = "Null";
        }

        /// <summary>
        /// Returns true for every args, unlike EventTrigger, which never matches.
        /// </summary>
        public override bool IsMatch(CommandEventArgs args)
        {
            return true;
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {

        }
    }
}

/*
 * Base for commands that fire their child commands. A trigger matches when the first resolved
 * target is its parent and the command name equals its key. Running it runs each ICommandBase
 * child in turn with the same sender and args.
 */
using System.Collections.Generic;
using System.Linq;
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Commands
{
    public abstract class TriggerBase:CommandBase, ITriggerBase
    {
        public TriggerBase()
            : base()
        {
            this.CommandKey = "Trigger";
        }

        public override bool IsMatch(CommandEventArgs args)
        {
            // Only the first resolved target is compared; none resolved gives null and no match.
            return args.ResolveTargets().FirstOrDefault() == this.Parent && args.CommandName == this.CommandKey;
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {


            foreach (ICommandBase command in GetCommChildren<ICommandBase>(false))
            {
                command.Run(sender, args);
            }
        }

        #region IEnumerable Members

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
        {
            return m_dataList.GetEnumerator();
        }

        #endregion
    }
}

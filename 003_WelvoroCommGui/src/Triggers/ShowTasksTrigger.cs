/*
 * A trigger for "RequestShowTasks" commands that name an object through an "ObjectId" entry. It
 * matches when that id resolves to an object in the command's context and, if ForObjectType is
 * set, the object is of that type. A match forwards the sender and the arguments to each
 * ICommandBase child.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.Interfaces;
using System.Collections.Generic;

namespace Welvoro.Comm.Gui.Triggers
{
    public class ShowTasksTrigger: ActionPathPropertyApply
    {
        #region Constructor
        public ShowTasksTrigger()
        {
            CommandKey = "RequestShowTasks";
        }
        #endregion Constructor

        #region Overrides
        public override bool IsMatch(CommandEventArgs args)
        {
            bool handle = false;
            if (args.CommandName == CommandKey)
            {
                if (args.Data != null && args.Data.ContainsKey("ObjectId"))
                {
                    // The entry must hold a string or null; any other type makes this cast throw
                    // instead of returning false.
                    string guid = (string)args.Data["ObjectId"];
                    ICommBase comm = PathComm.GetFromGUID(guid, args.Context);
                    if (comm != null)
                    {
                        // An empty ForObjectType accepts any resolved object.
                        if (string.IsNullOrEmpty(ForObjectType) || CommFactory.IsOfType(comm.GetType(), ForObjectType))
                        {
                            return true;
                        }
                    }
                }

            }
            return handle;
        }
        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            IEnumerable<ICommandBase> children = GetCommChildren<ICommandBase>();
            foreach (ICommandBase child in children)
            {
                child.Run(sender, args);
            }
        }
        #endregion Overrides
    }
}

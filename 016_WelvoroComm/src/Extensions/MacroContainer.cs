/*
 * Groups runnable macros into a tree and dispatches them. RunMacro looks for the named macro in
 * this container. If it is absent, the search passes down to every child MacroContainer. A found
 * command gets arguments built from the context's Target, and it runs through the runMacro hook
 * only if its IsMatch accepts them. HandleCommandEvent instead runs every command child whose
 * IsMatch accepts an incoming event. Subclasses steer the flow through canRunMacro, buildMacroArgs
 * and runMacro.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Guids;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Extensions
{
    public class MacroContainer : CommandBase
    {
        private string m_groupName;

        [StateProperty(FieldTypes.String255)]
        public virtual string Group
        {
            get => m_groupName;
            set => m_groupName = value;
        }

        public MacroContainer()
        {
            m_groupName = string.Empty;
        }

        public override bool IsMatch(CommandEventArgs args)
        {
            return base.IsMatch(args);
        }

        public virtual void RunMacro(string macro, ICommContext context)
        {
            if (!canRunMacro(macro, context))
                return;

            // A hit here ends the search. Children are not visited even when the command's IsMatch
            // rejects the arguments.
            if (Contains(macro) && this[macro] is ICommandBase)
            {
                ICommandBase command = (ICommandBase)this[macro];
                CommandEventArgs args = buildMacroArgs(command, context);
                if (command.IsMatch(args))
                    runMacro(command, args);
                return;
            }

            // The macro is not held here, so every child container repeats the search, and the
            // loop does not stop after one child finds it.
            foreach (MacroContainer child in GetCommChildren<MacroContainer>(false))
                child.RunMacro(macro, context);
        }

        [LaunchableMethod("Container")]
        public override bool CanAddObject(ICommBase itemComm)
        {
            if (itemComm is MacroContainer || itemComm is MacroComm)
                return true;
            return base.CanAddObject(itemComm);
        }

        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            foreach (ICommandBase macro in GetCommChildren<ICommandBase>(false))
                if (macro.IsMatch(args))
                    macro.Run(sender, args);
        }

        virtual protected bool canRunMacro(string rule, ICommContext context)
        {
            return true;
        }

        virtual protected void runMacro(ICommandBase macro, CommandEventArgs args)
        {
        }

        virtual protected CommandEventArgs buildMacroArgs(ICommandBase macro, ICommContext context)
        {
            // The context must hold a Target that casts to IContainerComm, or this cast throws.
            IContainerComm target = (IContainerComm)context.GetObject("Target");
            Dictionary<string, object> arguments = new Dictionary<string, object>();
            arguments["Target"] = target;
            arguments["Macro"] = macro.GUID;
            return new CommandEventArgs("RunMacro", this, context, arguments);
        }
    }
}

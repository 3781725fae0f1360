/*
 * Builds a tree of command descriptors that follows how commands nest while they run.
 * CurrentCommand holds the relative path of the descriptor for the command in progress.
 * DoCommandStart attaches a new descriptor below it and moves CurrentCommand down to the new one.
 * DoCommandEnd stores the finished command's ResultData and moves CurrentCommand back up to the
 * parent. When CurrentCommand is empty, a root descriptor for a placeholder NullCommand is created
 * on demand.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Commands
{
    public class CommandDescriptorContainerComm : DocumentComm, ICommandDescriptorContainerComm
    {
        private string m_currentCommand;
        private ICommandBase m_root;

        public virtual ICommandBase CommandRoot
        {
            get {
                if (m_root == null)
                {
                    // The placeholder is created once and added as a child, so all later reads
                    // return the same NullCommand named "RootPlaceHolder".
                    m_root = new NullCommand();
                    m_root.Name = "RootPlaceHolder";
                    this.Add(m_root);
                }
                return m_root; 
            }
        }

        [StateProperty(FieldTypes.String50)]
        public virtual string CurrentCommand
        {
            get 
            {
                return m_currentCommand;
            }
            set
            {
                m_currentCommand = value;
            }
        }

        public override bool CanAddObject(ICommBase itemComm)
        {
            // Besides what the base class allows, only atoms, atom lists and command descriptors
            // may be added.
            return ((base.CanAddObject(itemComm)) && ((itemComm is IAtomComm) || (itemComm is IAtomList) || (itemComm is CommandDescriptorComm)));
        }

        public virtual void DoCommandStart(ICommandBase command, ICommContext context)
        {
            ICommandDescriptorComm currentDescriptor = getDescriptor(context);
            // This must be read before the new descriptor is attached, so that the new descriptor
            // goes under the command that was current at the start.
            ICommandDescriptorComm descriptorParent = GetCurrentCommandDescriptor(context);


            currentDescriptor.SetCommand(command, context);
            currentDescriptor.Name = command.Name;
            descriptorParent.Add(currentDescriptor);

            // From here on, commands that start become children of this descriptor.
            CurrentCommand = GetRelativePath(currentDescriptor, context);
        }

        public virtual void DoCommandEnd(ICommandBase command, ICommContext context)
        {
            ICommandDescriptorComm currentDescriptor = GetCurrentCommandDescriptor(context);
            // Only a descriptor nested under another one records results and moves up a level. At
            // the top, CurrentCommand is left unchanged.
            if (currentDescriptor.Parent is ICommandDescriptorComm)
            {
                // ResultsPath is taken from the live command's ResultData, read through
                // GetOriginal, so the live command must still be findable.
                currentDescriptor.ResultsPath = currentDescriptor.GetOriginal(context).ResultData;

                CurrentCommand = GetRelativePath(currentDescriptor.Parent, context);
            }
            else
            {
                // Ensures the root placeholder exists.
                ICommandBase root = CommandRoot;
            }
        }

        protected virtual ICommandDescriptorComm getDescriptor(ICommContext context)
        {
            // The extension point that decides which descriptor type gets created.
            return new CommandDescriptorComm();
        }

        protected override void closeOut(ICommContext context)
        {
            base.closeOut(context);

        }

        public virtual ICommandDescriptorComm GetCurrentCommandDescriptor(ICommContext context)
        {
            ICommandDescriptorComm value = null;

            // An empty CurrentCommand means nothing has started yet, so a fresh root descriptor
            // wrapping CommandRoot is added and returned.
            if (string.IsNullOrEmpty(CurrentCommand))
            {
                value = getDescriptor(context);
                value.Name = CommandRoot.Name;
                this.Add(value);
                value.SetCommand(CommandRoot, context);
            }
            else
            {
               value = this.FindObject<ICommandDescriptorComm>(CurrentCommand, context);
            }

            return value;
        }
    }
}

/*
 * A model command registered under the key UpdateSelection that holds a selection action and an
 * object type name as state properties.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Extensions;
using System.ComponentModel;

namespace Welvoro.Comm.Commands
{
    public class UpdateSelectionCommand:ModelCommand
    {
        private string m_objectType;
        /// <summary>
        /// Holds the default value of SelectionActionType until SelectionAction is set.
        /// </summary>
        private SelectionActionType m_action;

        [StateProperty(FieldTypes.String50)]
        [Category("")]
        [Description("")]
        public virtual SelectionActionType SelectionAction
        {
            get { return m_action; }
            set { m_action = value; }
        }

        [StateProperty(FieldTypes.String255)]
        [Category("ActionsStateApplier")]
        [Description("")]
        public virtual string SelectionObjectType
        {
            get { return m_objectType; }
            set { m_objectType = value; }
        }

        public UpdateSelectionCommand()
        {
            CommandKey="UpdateSelection";
        }
        protected override void run(ICommBase sender, CommandEventArgs args)
        {

        }
    }
}

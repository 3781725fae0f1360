/*
 * Defines the GroupSelectedObjects command, which stores a selection group name as a text state
 * property. Its constructor sets only CommandKey, so unlike the align and close-gaps commands it
 * lists no data argument names.
 */
using System;
using System.ComponentModel;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Graphics.Commands
{
    public class GroupSelectedObjectsCommand : ModelCommand
    {
        private String m_selectedName = null;

        [StateProperty(FieldTypes.Text), CategoryAttribute("UngroupSelectedObjects"), DescriptionAttribute("")]
        public virtual String SelectionGroup
        {
            get { return m_selectedName; }
            set { m_selectedName = value; }
        }

        public GroupSelectedObjectsCommand()
        {
            CommandKey = "GroupSelectedObjects";
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
        }
    }
}

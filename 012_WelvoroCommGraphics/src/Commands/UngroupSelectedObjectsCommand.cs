/*
 * Model command keyed UngroupSelectedObjects that names ForObjectType, SelectionGroup and DataPath
 * as its data arguments; its run override is empty and performs no work.
 */
using System;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Utils;
using System.ComponentModel;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.AtomLists;

namespace Welvoro.Comm.Graphics.Commands
{
    public class UngroupSelectedObjectsCommand : ModelCommand
    {
        private string m_selectedName;

        /// <summary>
        /// SelectionGroup is a text state property backed by m_selectedName, and it appears in the
        /// data argument names.
        /// </summary>
        [Category("UngroupSelectedObjects")]
        [Description("")]
        [StateProperty(FieldTypes.Text)]
        public virtual string SelectionGroup
        {
            get { return m_selectedName; }
            set { m_selectedName = value; }
        }

        public UngroupSelectedObjectsCommand() : base()
        {
            CommandKey = "UngroupSelectedObjects";

            m_dataArgPropertyNames = "ForObjectType,SelectionGroup,DataPath";
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
        }
    }
}

/*
 * Holds a single text state property, SelectedIds, which is kept in a private field and listed
 * under the ActionOpenGetSubset category; the class adds no behavior of its own to
 * ActionGuiCommand.
 */
namespace Welvoro.Comm.Gui.Actions {
    using System;

    using Welvoro.Comm.Base;
    using Welvoro.Comm.Commands;
    using Welvoro.Comm.Containers;
    using Welvoro.Comm.Context;
    using Welvoro.Comm.Specs;
    using Welvoro.Comm.Utils;
    using Welvoro.Comm.Gui.Interfaces;
    using Welvoro.Comm.Gui.Singletons;
    using Welvoro.Comm.Gui.ViewSpecs;
    using Welvoro.Comm.Singletons;

    public class ActionOpenGetSubset : Welvoro.Comm.Gui.Actions.ActionGuiCommand {
        String m_isSelectedIds;

        [ StateProperty( FieldTypes.Text )]
        [ System.ComponentModel.Category("ActionOpenGetSubset")]
        [ System.ComponentModel.Description("." )]
        public string SelectedIds {
            get {
                return m_isSelectedIds;
            }
            set {
                m_isSelectedIds = value;
            }
        }
    }
}

/*
 * Holds the object id and editor view-spec id that a GUI command needs to open an editor, plus a
 * modal flag. It lets the incoming command data override the two ids before acting. run reads the
 * stored properties and replaces either one with the "EditObjectId" or "ViewSpecObjectId" entry
 * from args.Data when that key is present. It calls doAction only if both ids end up non-empty.
 * IsMatch returns false for every event.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Singletons;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using Welvoro.Comm.Gui.Actions;


namespace Welvoro.CoolSim.Actions
{
    public class ActionEditorBase : ActionGuiCommand
    {
        #region Protected Fields

        /// <summary>
        /// Backing field for EditingObjectId; being protected, subclasses can set it directly
        /// without going through the virtual property.
        /// </summary>
        protected string m_editingObjectId;
        protected string m_viewSpecObjectId;
        /// <summary>
        /// Defaults to false and is exposed through ActivateModal; editor subclasses set it to true
        /// in their constructors.
        /// </summary>
        protected bool m_isModal = false;

        #endregion


        #region Public Properties

        [StateProperty(FieldTypes.Text)]
        [Category("ActionOpenEditor")]
        [Description("The object id for which to edit.")]
        public virtual string EditingObjectId
        {
            get { return m_editingObjectId; }
            set { m_editingObjectId = value; }
        }

        [StateProperty(FieldTypes.Boolean)]
        [Category("ActionOpenEditor")]
        [Description("The object id for which to edit.")]
        public virtual bool ActivateModal
        {
            get { return m_isModal; }
            set { m_isModal = value; }
        }


        [StateProperty(FieldTypes.Text)]
        [Category("ActionOpenEditor")]
        [Description("The object id of editor view spec.")]
        public virtual string ViewSpecObjectId
        {
            get { return m_viewSpecObjectId; }
            set { m_viewSpecObjectId = value; }
        }

        #endregion

        #region Public Methods
        public override bool IsMatch(CommandEventArgs args)
        {
            return false;
        }
        #endregion
        /// <summary>
        /// Example: with EditingObjectId "A", ViewSpecObjectId "V" and Data holding EditObjectId
        /// "B", doAction receives ("B", "V"); if either id ends up null or empty, nothing runs.
        /// </summary>
        protected override void run(ICommBase caller, CommandEventArgs args)
        {
            string editingObjectId = EditingObjectId;
            string viewSpecObjectId = ViewSpecObjectId;

            Dictionary<string, object> data = args.Data;

            if (data != null && data.ContainsKey("EditObjectId"))
            {
                // The cast throws InvalidCastException if the entry is not a string; a null entry
                // gives a null id, which then stops doAction.
                editingObjectId = (string)data["EditObjectId"];
            }
            if (data != null && data.ContainsKey("ViewSpecObjectId"))
            {
                viewSpecObjectId = (string)data["ViewSpecObjectId"];
            }

            if (!string.IsNullOrEmpty(editingObjectId) && !string.IsNullOrEmpty(viewSpecObjectId))
            {
                doAction(editingObjectId, viewSpecObjectId, caller, args);
            }
        }
    }
}

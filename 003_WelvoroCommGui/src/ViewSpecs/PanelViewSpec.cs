/*
 * A group spec whose control type is Panel. It adds a ForceUndock state flag and a ChangeColor
 * method. ChangeColor makes the panel visible and enabled, sets its background to dark green and
 * writes a line to the console.
 */
using System.ComponentModel.Design;
using System.Drawing;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Specs;
using WeifenLuo.WinFormsUI.Docking;
using System;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    /// <summary>
    /// A Group that draws an empty rectangle.
    /// </summary>
    public class PanelViewSpec : GroupViewSpec
    {
        private bool m_forceUndock = false;

        /// <summary>
        /// ForceUndock is a state property whose default is false. Nothing in this class reads it.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        public virtual bool ForceUndock
        {
            get { return m_forceUndock; }
            set { m_forceUndock = value; }
        }

        public PanelViewSpec()
        {
            m_type = ControlTypes.Panel;
        }

        public void ChangeColor()
        {
            // This writes the backing fields directly, so any logic in the Visible or Enabled
            // setters is not run.
            m_visible = true;
            m_enabled = true;

            // The colour is set both through the BackColor property and on its backing field.
            this.BackColor = Color.DarkGreen;
            m_backColor = Color.DarkGreen;
            Console.WriteLine("Reached and changed");
        }
    }
}

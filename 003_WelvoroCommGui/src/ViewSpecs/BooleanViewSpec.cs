/*
 * Sets up a bool atom view as a boolean editor with zero margins and padding of 1 on every side,
 * and adds a persisted HideLabel flag; all value syncing comes from AtomViewSpec<bool>.
 */
using System;
using System.ComponentModel;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Specs;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    /*==========================================================================
     * CLASS BooleanViewSpec
     */
    public class BooleanViewSpec : AtomViewSpec<bool>
    {
        #region Protected fields ============================================
        private bool m_hideLabel;
        #endregion

        #region Public properties ============================================
        /// <summary>
        /// Defaults to false; this class only stores the flag.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        [Category("AtomViewSpec")]
        [Description( "If true, hide the label on the control.")]
        public virtual bool HideLabel
        {
            get { return m_hideLabel; }
            set { m_hideLabel = value; }
        }
        #endregion

        #region Constructors ============================================
        public BooleanViewSpec() : base()
        {
            // Set after the base constructor runs, so these values replace whatever it assigned.
            m_type = ControlTypes.BooleanEditor;
            LeftMargin = RightMargin = TopMargin = BottomMargin = 0;
            LeftPadding = RightPadding = TopPadding = BottomPadding = 1;
        }
        #endregion
    }
}

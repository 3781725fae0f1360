/*
 * Panel spec for a chart that creates its ChartComm data child at construction, exposes it by name
 * and carries a mini-mode flag.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Guids;
using Welvoro.Comm.Gui.Interfaces;

namespace Welvoro.Comm.Gui.ViewSpecs
{
	/*==========================================================================
     * CLASS ChartPanelViewSpec
     */
    public class ChartPanelViewSpec : PanelViewSpec
    {
        #region Protected fields ================================================
        bool m_isMini = false;
        #endregion ==============================================================

        #region Public properties ===============================================
        /// <summary>
        /// Looks up the child by the name ChartData given in the constructor; the explicit cast
        /// throws if that entry is replaced by an object that is not a ChartComm.
        /// </summary>
        [StateProperty(FieldTypes.Text)]
        [Category("ChartLineViewSpec")]
        [Description( "." )]
        public virtual ChartComm ChartData => (ChartComm)this["ChartData"];

        [StateProperty(FieldTypes.Boolean)]
        [Category("ChartLineViewSpec")]
        [Description( "." )]
        public virtual bool IsMini
        {
            // Defaults to false; this class only stores the flag.
            get => m_isMini;
            set => m_isMini = value;
        }
        #endregion

        #region Constructors ====================================================
        public ChartPanelViewSpec() : base()
        {
            m_type = ControlTypes.ChartPanel;
            SetAutoSizeAtLayout = true;
            // Created here, so ChartData has an entry to find on every new instance.
            Add( new ChartComm() { Name = "ChartData" } );
        }
        #endregion
    }
}

/*
 * Panel spec whose only behaviour of its own is the ChoicePanel control type; Activate and
 * HandleCommandEvent only delegate to the base unchanged, so activation and event handling come
 * entirely from PanelViewSpec.
 */
using System.Windows.Forms;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Guids;
using Welvoro.Comm.Gui.Interfaces;


namespace Welvoro.Comm.Gui.ViewSpecs
{
    /*==========================================================================
     * CLASS ChoicePanelViewSpec
     */
    public class ChoicePanelViewSpec : PanelViewSpec
    {
        #region Constructors =================================================
        public ChoicePanelViewSpec() : base()
        {


            // Set after the base constructor, replacing the type it assigned.
            m_type = ControlTypes.ChoicePanel;
        }
        #endregion
        #region Methods =======================================================
        public override void Activate( ICommContext context, bool recurse)
        {
            base.Activate( context, recurse );
        }

        public override void HandleCommandEvent( ICommBase sender, CommandEventArgs args )
        {
            base.HandleCommandEvent( sender, args );
        }
        #endregion
    }
}   

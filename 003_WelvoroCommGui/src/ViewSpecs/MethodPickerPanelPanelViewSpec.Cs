using System.Collections.Generic;
using System.Xml.Serialization;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Commands;
using System.Windows.Forms;
using WeifenLuo.WinFormsUI.Docking;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Context;


namespace Welvoro.Comm.Gui.ViewSpecs
{
    #region Public Classes

    /// <summary>
    /// Encapsulate operation of side bar windows and their relationship to an active window.
    /// </summary>
    public class MethodPickerPanelPanelViewSpec : PanelViewSpec
    {

        #region Public Constructors

        public MethodPickerPanelPanelViewSpec()
        {
        }
        #endregion Public Constructors

        #region Protected Methods

        protected override void buildSpec(ICommContext context)
        {
            base.buildSpec(context);
            m_top = new LabelViewSpec();
            m_top.Name = "Header";
            Add(m_top);
        }

        protected override void refreshValues(ICommContext context)
        {
            base.refreshValues(context);
            List<ICommBase> data = GetData(context);

            string msg = "No Data";
            if(data.Count > 0 && data[0] is IDocumentComm)
            {
                msg = (data[0] as IDocumentComm).Path;
            }
            m_top.Label = msg;
        }

        protected override void updateSpec(ICommContext context)
        {
            base.updateSpec(context);
        }
        #endregion Protected Methods


        #region Private Fields
        private LabelViewSpec m_top;
 
        #endregion Private Fields

    }
    #endregion Public Classes
}

/*
 * Shows a header label for the bound data. On the first item that is an IDocumentComm, the label
 * shows that item's Path. buildSpec must run before refreshValues, because refreshValues writes to
 * the label that buildSpec creates.
 */
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    public class ObjectMonitorPanelViewSpec : PanelViewSpec
    {
        #region Fields

        private LabelViewSpec m_top = null;

        #endregion

        #region constructor

        public ObjectMonitorPanelViewSpec()
        {
            
        }

        #endregion

        #region Internal Members

        protected override void buildSpec(ICommContext context)
        {
            base.buildSpec(context);

            // The label is created after base.buildSpec, so it is added after anything the base
            // adds, and it is stored in m_top for later refreshes.
            m_top = new LabelViewSpec();
            m_top.Name = "Header";
            this.Add(m_top);
        }

        protected override void refreshValues(ICommContext context)
        {
            base.refreshValues(context);

            List<ICommBase> data = GetData(context);

            // This is the fallback text when the data list is empty or its first item is not an
            // IDocumentComm. Only data[0] is checked; later items are never looked at.
            string displayText = "No Data";

            if (data.Count > 0 && data[0] is IDocumentComm)
            {
                IDocumentComm docs = (IDocumentComm)data[0];

                displayText = docs.Path;
            }

            m_top.Label = displayText;
        }

        /// <summary>
        /// This adds nothing to the base update; the header text is set only in refreshValues.
        /// </summary>
        protected override void updateSpec(ICommContext context)
        {
            base.updateSpec(context);


        }

        #endregion // Internal Members
    }
}

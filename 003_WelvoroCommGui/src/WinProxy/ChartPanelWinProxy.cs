/*
 * Wraps a chart control as a proxy whose layout is suspended when the control is built and resumed
 * in DoLayout, so every setting made in between is applied in one layout pass. Refresh reads the
 * ChartPanelViewSpec and loads the chart with the chart data and the data of each
 * ChartLineViewSpec child. When the parent view is a status strip, the proxy's visible control is
 * a ToolStripStatusLabel instead. In that case Reset draws the chart into a bitmap and shows that
 * bitmap as the label's image. Attaching and detaching events only switches the proxy's attached
 * and active flags.
 */
using System.Collections.Generic;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;

using Welvoro;
using Welvoro.Comm.Base;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.UserControls;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Gui.ViewSpecs;

using Welvoro.Comm.Utils;
using Welvoro.Comm.Singletons;

using Guids = Welvoro.Comm.Guids;

using Welvoro.Comm.Gui.Utils;

namespace Welvoro.Comm.Gui.WinProxy
{
    public class ChartPanelWinProxy : PanelWinProxy
    {

        #region Attributes

        /// <summary>
        /// Created in constructControls. It is either the control that is shown or, under a status
        /// strip, only the source that Reset renders into the label's image.
        /// </summary>
        ExtendedChart m_chart;

        #endregion

        #region Public Methods

        #region Designer Properties

        [Category("DEBUG"), Description("Debugging information.")]
        public bool IsChartAttached
        {
            get { return m_isChartAttached; }
        }
        /// <summary>
        /// Set by AttachEvents and cleared by DetachEvents, so repeated calls of either one change
        /// nothing.
        /// </summary>
        bool m_isChartAttached;


        #endregion

        #endregion

        #region Proxy

        #region Proxy Properties

        public override bool CanHaveLabel { get { return false; } }
        public override bool HasVisible { get { return true; } }
        public override bool HasEnabled { get { return true; } }
        public override bool HasExpanded { get { return false; } }
        public override bool HasChecked { get { return true; } }
        public override bool HasSelected { get { return false; } }
        public override bool HasTextFont { get { return true; } }
        public override bool HasTextColor { get { return true; } }

        #endregion
        #region Proxy Methods

        protected override void constructControls()
        {
            m_chart = new ExtendedChart();
            // The id returned here must be passed back to MonitoredResumeLayout in DoLayout, which
            // ends this suspension.
            m_suspendId = ControlUtilities.MonitoredSuspendLayout(m_chart);

            // Under a status strip the chart is never added as a child control, so m_control and
            // m_container both point to a new status label.
            if (ViewSpec.Parent is StatusStripViewSpec)
            {
                m_control = m_container = new ToolStripStatusLabel();
            }
            else
            {
                m_container = m_chart; m_control = m_chart;
            }
            base.constructControls();
        }

        #region Events

        public override void AttachEvents(ControlProxyMethods attacher)
        {
            base.AttachEvents(attacher);

            // The flag check makes a second attach a no-op. No chart event is subscribed; only the
            // flags change.
            if (CanAttach() && m_isChartAttached == false)
            {
                m_isChartAttached = true;
                m_isActive = true;
            }
        }

        public override void DetachEvents(ControlProxyMethods detacher)
        {
            base.DetachEvents(detacher);

            if (CanDetach() && m_isChartAttached == true)
            {
                m_isChartAttached = false;
                m_isActive = false;
            }
        }

        #endregion

        #endregion

        public override void Reset()
        {
            base.Reset();
            if (ViewSpec.Parent is StatusStripViewSpec)
            {
                m_chart.Width = ViewSpec.Width;
                m_chart.Height = ViewSpec.Height;
                m_chart.Margin = new Padding(0);
                m_chart.HideAxis();
                // Status-strip case only: m_control was built as a ToolStripStatusLabel in
                // constructControls, so this cast matches it.
                ToolStripStatusLabel lable = (ToolStripStatusLabel)m_control;
                Image old = lable.Image;
                lable.Image = m_chart.RenderToBitmap(50, 100);
                // The previous bitmap is disposed only after the new one is assigned, so the label
                // never holds a disposed image, and Reset can run many times without leaking
                // images.
                if (old != null) { old.Dispose(); }
            }
        }

        public override void Refresh()
        {
            //get chart specs
            if (ViewSpec is ChartPanelViewSpec)
            {
                ChartPanelViewSpec spec = (ChartPanelViewSpec)ViewSpec;
                Guids.ChartComm chartData = spec.ChartData;
                // Only direct children are taken (false), in the spec's own order. Each child adds
                // one entry to lineData, so the line order passed to the chart follows the child
                // order.
                List<ChartLineViewSpec> lineChildren = spec.GetCommChildren<ChartLineViewSpec>(false);
                List<Guids.ChartLineComm> lineData = new List<Guids.ChartLineComm>();
                foreach (ChartLineViewSpec line in lineChildren)
                {
                    lineData.Add(line.GetChartLineData());
                }


                m_chart.InitializeChart(chartData, lineData);
            }



            // Runs after the chart has been loaded, so the base refresh works on the new data.
            base.Refresh();
        }

        public override void DoLayout()
        {
            base.DoLayout();

            ControlUtilities.MonitoredResumeLayout(m_chart, m_suspendId);
        }


        #endregion


    }


}

/*
 * Sets up one tab page inside an editor container. initializeControls picks one of three scroll
 * setups from the spec. When EditorLayout applies, the page scrolls and re-fits its label column
 * on each layout pass; otherwise scrolling follows the spec's ScrollType. After each child is
 * added, both scrollbars are hidden again unless EditorLayout applies.
 */
using System.Windows.Forms;

using Welvoro.Comm.Base;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Context;

using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Gui.Forms;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Interfaces;

using Welvoro.Comm.Gui.Utils;

namespace Welvoro.Comm.Gui.WinProxy
{
    public class EditorGroupWinProxy : TabWinProxy
    {
        public override bool CanHaveLabel => false;

        public override bool HasVisible => true;
        public override bool HasEnabled => true;

        // IToggleControlProxy
        public override bool HasExpanded => false;
        public override bool HasChecked => false;

        // IListControlProxy
        public override bool HasSelected => false;

        // ITextControlProxy
        public override bool HasTextFont => true;
        public override bool HasTextColor => true;

        protected override void initializeControls()
        {
            base.initializeControls();

            // m_container is expected to be a TabPage, as set up by the base class.
            TabPage tabPage = (TabPage)m_container;

            if (EditorLayout.Applies(ViewSpec))
            {
                tabPage.AutoScroll = true;
                // The handler is removed before being added so that running initializeControls
                // again leaves a single subscription.
                tabPage.Layout -= fitLabels;
                tabPage.Layout += fitLabels;

            }
            else if (ViewSpec.ScrollType != ScrollTypes.None)
            {
                // With scrolling enabled, only the vertical bar is shown.
                tabPage.AutoScroll = true;
                tabPage.HorizontalScroll.Visible = false;
                tabPage.VerticalScroll.Visible = true;
            }
            else
            {
                tabPage.AutoScroll = false;
                tabPage.HorizontalScroll.Visible = false;
                tabPage.VerticalScroll.Visible = false;
            }
        }
        public override void Add(IControlProxy child)
        {
            base.Add(child);

            TabPage tabPage = (TabPage)m_container;

            // Under EditorLayout the scroll settings from initializeControls are left as they are.
            if (EditorLayout.Applies(ViewSpec))
            {
                return;
            }

            // Hides both bars after each add, which also applies when ScrollType is not None.
            tabPage.HorizontalScroll.Visible = false;
            tabPage.VerticalScroll.Visible = false;
        }

        private static void fitLabels(object sender, LayoutEventArgs e)
        {
            // sender is the tab page whose Layout event fired; its label column is fitted on every
            // layout pass.
            EditorLayout.FitLabelColumn((Control)sender);
        }

        public override void Refresh()
        {
            base.Refresh();
        }

        public override void DoLayout()
        {
            base.DoLayout();
        }
    }
}

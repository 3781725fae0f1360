/*
 * Presents a ComboDrillDown control as a string-valued filter view hosted in a TreeNode container.
 * Construction suspends the combo's layout and keeps the suspend id, and DoLayout later passes
 * that id back to resume it. Options and Value forward to the combo. The Value setter switches the
 * combo's listening off around the write and switches it back on only if it was on before.
 * AttachEvents and DetachEvents are paired through m_isFilterAttached. While attached, a combo
 * selection change fires the view spec's value-changed notification and the refresh button
 * reactivates the FilterViewSpec in its current context.
 */
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.UserControls;
using Welvoro.Comm.Gui.Utils;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui.ViewSpecs;

namespace Welvoro.Comm.Gui.WinProxy
{
    public class FilterWinProxy : StringWinProxy,
        IFilterView
    {
        /// <summary>
        /// Returns null, and ignores assignments, when the control is not a ComboDrillDown. A
        /// successful set calls Refresh, which reapplies the three combo labels from the
        /// FilterViewSpec.
        /// </summary>
        public List<CBPair<string, List<CBPair<string, List<string>>>>> Options
        {
            get
            {
                if (m_control is ComboDrillDown)
                {
                    return ((ComboDrillDown)m_control).SetOptions;
                }
                return null;
            }
            set
            {
                if (m_control is ComboDrillDown)
                {
                    ((ComboDrillDown)m_control).SetOptions = value;
                    this.Refresh();
                }
            }
        }
        /// <summary>
        /// Unlike Options, this property casts without checking the type, so it requires the
        /// control to be a ComboDrillDown.
        /// </summary>
        public override string Value
        {
            get
            {
                return ((ComboDrillDown)m_control).CurrentChoice;
            }
            set
            {
                ComboDrillDown combo = (ComboDrillDown)m_control;
                // The prior listening state is saved so the write does not switch listening on for
                // a combo that was not listening yet, for example before AttachEvents has run.
                bool listening = combo.GetIsListening();
                if (listening)
                {
                    combo.SetListening(false);
                }
                ((ComboDrillDown)m_control).CurrentChoice = value;
                if (listening)
                {
                    combo.SetListening(true);
                }
            }
        }

        /// <summary>
        /// Holds the same TreeNode that constructControls assigns to m_container.
        /// </summary>
        TreeNode m_treeNode;
        bool m_isFilterAttached;
        [Category("DEBUG")]
        [Description("Debugging information.")]
        public bool IsFilterAttached
        {
            get
            {
                return m_isFilterAttached;
            }
        }

        public override bool CanHaveLabel { get { return true; } }
        public override bool HasVisible { get { return true; } }
        public override bool HasEnabled { get { return true; } }
        public override bool HasExpanded { get { return false; } }
        public override bool HasChecked { get { return false; } }
        public override bool HasSelected { get { return false; } }
        public override bool HasTextFont { get { return true; } }
        public override bool HasTextColor { get { return true; } }

        protected override void constructControls()
        {
            ComboDrillDown ctrl = new ComboDrillDown();
            // The returned id is kept in m_suspendId, and DoLayout hands it back to
            // MonitoredResumeLayout, so the combo stays suspended until DoLayout runs.
            m_suspendId = ControlUtilities.MonitoredSuspendLayout(ctrl);
            m_control = ctrl;
            // Both m_control and the container are assigned before base.constructControls runs, so
            // the base sees the combo and its TreeNode.
            m_container = m_treeNode = new TreeNode();
            base.constructControls();
        }
        protected override void initializeControls()
        {
            base.initializeControls();
        }




        void combo_OnComboSelectionChanged()
        {
            ((IValueSpec)this.ViewSpec).FireValueChanged(true);
        }

        /// <summary>
        /// Reactivates the filter's view spec with its current context, passing true, whenever the
        /// combo's refresh button is pressed.
        /// </summary>
        void combo_OnRefreshPressed()
        {
            FilterViewSpec vs = (FilterViewSpec)this.ViewSpec;
            vs.Activate(vs.CurrentContext, true);
        }
        public override void Refresh()
        {
            base.Refresh();
            // The cast assumes this proxy's ViewSpec is always a FilterViewSpec, because
            // ComboLabel1 to ComboLabel3 are read from it.
            FilterViewSpec vs = (FilterViewSpec)this.ViewSpec;
            ((ComboDrillDown)m_control).SetLabels(vs.ComboLabel1, 
                                                  vs.ComboLabel2, vs.ComboLabel3);
        }
        public override void DoLayout()
        {
            base.DoLayout();
            ControlUtilities.MonitoredResumeLayout(
                (ComboDrillDown)m_control, m_suspendId);
        }

        public override void AttachEvents(ControlProxyMethods attacher)
        {
            base.AttachEvents(attacher);
            // m_isFilterAttached blocks a second subscription, which would otherwise make each
            // event fire its handler twice. Listening is turned on only after both handlers are
            // hooked.
            if (CanAttach() && !m_isFilterAttached)
            {
                m_isFilterAttached = true;
                m_isActive = true;
                ComboDrillDown c = (ComboDrillDown)m_control;
                c.OnRefreshPressed += combo_OnRefreshPressed;
                c.OnComboSelectionChanged += combo_OnComboSelectionChanged;
                c.SetListening(true);
            }
        }

        public override void DetachEvents(ControlProxyMethods detacher)
        {
            base.DetachEvents(detacher);
            // This mirrors AttachEvents in reverse: listening is turned off first, then both
            // handlers are removed. The flag ensures handlers are only removed if they were added.
            if (this.CanDetach() && m_isFilterAttached)
            {
                m_isFilterAttached = false;
                m_isActive = false;
                ComboDrillDown c = (ComboDrillDown)m_control;
                c.SetListening(false);
                c.OnRefreshPressed -= combo_OnRefreshPressed;
                c.OnComboSelectionChanged -= combo_OnComboSelectionChanged;
            }
        }
    }
}

/*
 * Hosts two child proxies in a SplitContainer and keeps its splitter position, orientation,
 * minimum sizes and collapsed panels in step with a SplitterViewSpec in both directions. Refresh
 * and DoLayout push spec values into the control through updateSplitter, which raises
 * m_updatingSplitter so the moves it causes are not reported back. User moves travel the other way
 * through split_SplitterMoved. It acts only within one second of a mouse press or release on the
 * splitter, once the spec is initialized and a layout has run. Children arrive through
 * PostAddChildControl: the first goes into Panel1 and later ones into Panel2.
 */
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Utils;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Specs;
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Welvoro.Comm.Gui.WinProxy {
    public class SplitterWinProxy : Extensions.WinFormsProxy {
        /// <summary>
        /// First child, placed in Panel1; it is null until PostAddChildControl runs after
        /// initializeControls has reset it.
        /// </summary>
        private Interfaces.IControlProxy m_child1;
        /// <summary>
        /// Child placed in Panel2.
        /// </summary>
        private Interfaces.IControlProxy m_child2;

        private SplitContainer m_split;
        /// <summary>
        /// Spec distance recorded at the end of each updateSplitter, in pixels or as a fraction
        /// depending on the spec, and exposed only as debug information.
        /// </summary>
        private double m_lastDistance;
        private bool m_isSplitAttached;
        /// <summary>
        /// Time of the last mouse press or release on the splitter; split_SplitterMoved measures
        /// its one-second window from here.
        /// </summary>
        private DateTime m_mouseUpAt;
        /// <summary>
        /// True only while updateSplitter runs, so SplitterMoved events raised by its own
        /// assignments are ignored.
        /// </summary>
        private bool m_updatingSplitter;

        /// <summary>
        /// Set by the first DoLayout; SplitterMoved events before that are ignored.
        /// </summary>
        protected bool hasDoneLayout;

        [System.ComponentModel.Category("DEBUG"), System.ComponentModel.Description("Debugging information.")]
        public double LastDistance { get { return m_lastDistance; } }

        [System.ComponentModel.Category("DEBUG"), System.ComponentModel.Description("Debugging information.")]
        public bool IsSplitterAttached { get { return m_isSplitAttached; } }

        public override bool CanHaveLabel {
            get {
                return false;
            }
        }

        public override bool HasVisible {
            get {
                return true;
            }
        }

        public override bool HasEnabled {
            get {
                return true;
            }
        }

        public override bool HasExpanded {
            get {
                return false;
            }
        }

        public override bool HasChecked {
            get {
                return false;
            }
        }

        public override bool HasSelected {
            get {
                return false;
            }
        }

        public override bool HasTextFont {
            get {
                return true;
            }
        }

        public override bool HasTextColor {
            get {
                return true;
            }
        }

        public override bool CanSuspendLayoutUpdates {
            get {
                return true;
            }
        }

        public SplitterWinProxy() {
            this.m_child1 = null;
            this.m_child2 = null;
        }

        protected override void constructControls() {
            base.constructControls();

            m_split = new Gui.UtilityControls.ExtendedSplitContainer();
            m_suspendId = ControlUtilities.MonitoredSuspendLayout(m_split);

            this.m_container = this.m_split;
            this.m_control = this.m_split;

            //clear out edited flag as first SplitterMoved event might be spurious
            this.m_mouseUpAt = DateTime.Now - new TimeSpan(0, 1, 0);
        }

        protected override void setAutoSize(object control, bool auto) {
            // AutoSize is applied to the SplitContainer whatever control is passed in.
            m_split.AutoSize = auto;
        }

        protected override void initializeControls() {
            this.m_child1 = null;
            this.m_child2 = null;

            // IsHorizontal maps to Orientation.Horizontal, where the panels sit above and below
            // each other and distances run along the height.
            this.m_split.Orientation = ((Gui.ViewSpecs.SplitterViewSpec)this.ViewSpec).IsHorizontal ? Orientation.Horizontal : Orientation.Vertical;
            this.m_split.Panel1.Padding = new Padding(2);
            this.m_split.Panel2.Padding = new Padding(2);
        }

        protected virtual void updateScrollArea(bool isPanel1, Interfaces.IControlProxy child) {
            Gui.ViewSpecs.SplitterViewSpec split = (Gui.ViewSpecs.SplitterViewSpec)this.ViewSpec;
            ScrollTypes scrollType = isPanel1 ? split.ScrollTypePanel1 : split.ScrollTypePanel2;
            Panel panel = isPanel1 ? m_split.Panel1 : m_split.Panel2;

            // Only a child that reports HasScroll, in a panel whose scroll type is not None, gets
            // an auto-scrolling panel.
            if (child.HasScroll && scrollType != ScrollTypes.None) {
                var panelCtrl = (Control)child.GetAddableObject();
                Interfaces.IViewSpec spec = child.ViewSpec;

                panel.AutoScroll = true;

                // A right padding of 10 or less becomes 22 unless the panel scrolls only
                // horizontally; the bottom padding is treated the same way unless it scrolls only
                // vertically.
                if (spec.RightPadding <= 10 && scrollType != ScrollTypes.Horizontal) {
                    spec.RightPadding = 22;
                }

                if (spec.BottomPadding <= 10 && scrollType != ScrollTypes.Vertical) {
                    spec.BottomPadding = 22;
                }

                Size size = panel.PreferredSize;

                int width = size.Width;
                int height = size.Height;

                // The size comes from the splitter's own ViewSpec: a value of 0 or more is used as
                // is, -1 takes the panel's preferred size and anything below -1 gives 0, so Width
                // 300 gives 300. A Horizontal-only scroll type keeps the preferred width, and a
                // Vertical-only one keeps the preferred height.
                if (scrollType != ScrollTypes.Horizontal) {
                    width = this.ViewSpec.Width > -1 ? this.ViewSpec.Width : (this.ViewSpec.Width == -1 ? size.Width : 0);
                }

                if (scrollType != ScrollTypes.Vertical) {
                    height = this.ViewSpec.Height > -1 ? this.ViewSpec.Height : (this.ViewSpec.Height == -1 ? size.Height : 0);
                }

                panel.AutoScrollMinSize = new Size(width, height);
            }
        }

        /// <summary>
        /// Children are not added here; PostAddChildControl places them into the panels.
        /// </summary>
        public override void Add(Interfaces.IControlProxy child) {
        }

        public override void Reset() {
            base.Reset();
        }

        public override void PostAddControlToParent(Interfaces.IControlProxy parent) {
            base.PostAddControlToParent(parent);
        }

        public override void PostAddChildControl(Interfaces.IControlProxy child) {
            base.PostAddChildControl(child);
            SplitContainer split = (SplitContainer)m_control;
            Gui.ViewSpecs.SplitterViewSpec spec = (Gui.ViewSpecs.SplitterViewSpec)this.ViewSpec;
            Control ctrl;

            // The first child goes to Panel1 and each later one to Panel2, so a third child is
            // also added to Panel2 and replaces m_child2.
            if (this.m_child1 == null) {
                this.m_child1 = child;
                ctrl = (Control)this.m_child1.RawControl;

                split.Panel1.Controls.Add(ctrl);
                this.updateScrollArea(true, child);
                return;
            }

            this.m_child2 = child;
            Control ctrl2 = (Control)this.m_child2.RawControl;

            split.Panel2.Controls.Add(ctrl2);
            this.updateScrollArea(false, child);
        }

        public override void AttachEvents(Interfaces.ControlProxyMethods attacher) {
            base.AttachEvents(attacher);

            // m_isSplitAttached keeps the three handlers from being subscribed twice; DetachEvents
            // removes the same three.
            if (this.CanAttach() && m_isSplitAttached == false) {
                m_isSplitAttached = true;
                m_isActive = true;

                m_split.SplitterMoved += split_SplitterMoved;
                m_split.MouseDown += m_split_MouseDown;
                m_split.MouseUp += m_split_MouseUp;
            }
        }

        private void m_split_MouseUp(object sender, MouseEventArgs e) {
            // Both a press and a release open the one-second window in which split_SplitterMoved
            // reports moves.
            this.m_mouseUpAt = DateTime.Now;
        }

        private void m_split_MouseDown(object sender, MouseEventArgs e) {
            this.m_mouseUpAt = DateTime.Now;
        }

        public override void DetachEvents(Interfaces.ControlProxyMethods detacher) {
            base.DetachEvents(detacher);

            if (this.CanDetach() && m_isSplitAttached) {
                m_isSplitAttached = false;
                m_isActive = false;

                m_split.SplitterMoved -= split_SplitterMoved;
                m_split.MouseDown -= m_split_MouseDown;
                m_split.MouseUp -= m_split_MouseUp;
            }
        }

        private void updateSplitter() {
            // Returns without changes when the control is not a SplitContainer.
            if (!(m_control is SplitContainer))
                return;

            SplitContainer ctrl = (SplitContainer)m_control;

            m_updatingSplitter = true;
            SplitterViewSpec prop = (SplitterViewSpec)this.ViewSpec;
            var bounds = ctrl.ClientRectangle;

            ctrl.Orientation = prop.IsHorizontal ? Orientation.Horizontal : Orientation.Vertical;

            // SplitterDistance throws ArgumentOutOfRangeException when a value does not fit the
            // current size and minimum sizes. The exception is swallowed, which keeps the previous
            // position and also skips the collapse assignments, while the finally block still
            // records the distance and clears m_updatingSplitter.
            try {
                if (prop.IsDistancePercent == false) {
                    // A pixel distance is clamped between Panel1MinSize and the extent minus
                    // Panel1MinSize, using the width for vertical and the height for horizontal;
                    // width 400, Panel1MinSize 25 and Distance 500 give min(375, 500) = 375, then
                    // max(25, 375) = 375.
                    int lim = Math.Max(ctrl.Panel1MinSize, Math.Min((!prop.IsHorizontal ? ctrl.Width - ctrl.Panel1MinSize : ctrl.Height - ctrl.Panel1MinSize), (int)prop.Distance));

                    // Nothing is assigned while the control has zero width.
                    if (ctrl.Width != 0) ctrl.SplitterDistance = lim;
                }
                else {
                    if (!prop.IsHorizontal) {
                        // A fractional distance is scaled by the client width and kept between
                        // Panel1MinSize and the width minus Panel2MinSize; width 400 and Distance
                        // 0.25 give 100, and nothing is set while the width is 0.
                        int lim = (int)(bounds.Width * prop.Distance);

                        if (bounds.Width > 0) {
                            if (lim < ctrl.Panel1MinSize)
                                ctrl.SplitterDistance = ctrl.Panel1MinSize;
                            else if (lim > bounds.Width - ctrl.Panel2MinSize)
                                ctrl.SplitterDistance = bounds.Width - ctrl.Panel2MinSize;
                            else
                                ctrl.SplitterDistance = lim;
                        }
                    }
                    else {
                        // The same scaling and clamping, along the client height, for horizontal
                        // orientation.
                        int lim = (int)(bounds.Height * prop.Distance);

                        if (bounds.Height > 0) {
                            if (lim < ctrl.Panel1MinSize)
                                ctrl.SplitterDistance = ctrl.Panel1MinSize;
                            else if (lim > bounds.Height - ctrl.Panel2MinSize)
                                ctrl.SplitterDistance = bounds.Height - ctrl.Panel2MinSize;
                            else
                                ctrl.SplitterDistance = lim;
                        }
                    }
                }

                int _ = ctrl.SplitterDistance;
                this.m_split.Panel1Collapsed = prop.Panel1Collapsed;
                this.m_split.Panel2Collapsed = prop.Panel2Collapsed;
            } catch (ArgumentOutOfRangeException) { }
            finally {
                // m_lastDistance takes the spec's value whether or not the assignment succeeded.
                this.m_lastDistance = prop.Distance;
                this.m_updatingSplitter = false;
            }
        }

        public override void Refresh() {
            base.Refresh();

            if (this.m_container is SplitContainer) {
                SplitterViewSpec prop = (SplitterViewSpec)this.ViewSpec;

                // Minimum sizes and collapse flags are copied before updateSplitter, so its
                // clamping uses the spec's minimums.
                this.m_split.Panel1MinSize = prop.Panel1MinSize;
                this.m_split.Panel2MinSize = prop.Panel2MinSize;

                this.m_split.Panel1Collapsed = prop.Panel1Collapsed;
                this.m_split.Panel2Collapsed = prop.Panel2Collapsed;
                this.updateSplitter();
            }
        }

        public override void DoLayout() {
            base.DoLayout();
            
            // Set before updateSplitter runs, so user moves after the first layout can be
            // reported.
            this.hasDoneLayout = true;

            SplitContainer control = (SplitContainer)this.m_control;
            SplitterViewSpec prop = (SplitterViewSpec)this.ViewSpec;

            this.updateSplitter();

            // Resumes the layout suspended in constructControls, using the saved id.
            ControlUtilities.MonitoredResumeLayout(control, m_suspendId);
        }

        private void split_SplitterMoved(object sender, SplitterEventArgs e) {
            // Only moves within a second after the last mouse-down or mouse-up on the splitter,
            // after initialization and first layout, are reported.
            if (DateTime.Now - m_mouseUpAt < new TimeSpan(0, 0, 1) && this.ViewSpec.IsInitialized == true && this.hasDoneLayout) {
                SplitContainer ctrl = (SplitContainer)m_control;
                SplitterViewSpec prop = (SplitterViewSpec)this.ViewSpec;
                int x;

                // Moves are also ignored while updateSplitter is assigning, while event waits are
                // pending, or before the spec is ready for user input.
                if (m_updatingSplitter == true || HasNoEventWaits() == false || this.ViewSpec.GetIsReadyForUserInput() == false)
                    return;

                float y = 0;

                // A change in collapsed panels is reported instead of a distance: the spec takes
                // the control's collapse state, FireSplitterCollapsed fires, and y stays 0.
                if (m_split.Panel1Collapsed != prop.Panel1Collapsed || m_split.Panel2Collapsed != prop.Panel2Collapsed) {
                    if (m_split.Panel1Collapsed != prop.Panel1Collapsed) {
                        prop.Panel1Collapsed = m_split.Panel1Collapsed;
                        prop.FireSplitterCollapsed(m_split.Panel1Collapsed, m_split.Panel1Collapsed, true);
                    }
                    if (m_split.Panel2Collapsed != prop.Panel2Collapsed) {
                        prop.Panel2Collapsed = m_split.Panel2Collapsed;
                        prop.FireSplitterCollapsed(m_split.Panel2Collapsed, m_split.Panel2Collapsed, true);
                    }
                }
                else if (!prop.IsDistancePercent) {
                    // In pixel mode the distance is reported in pixels.
                    y = ctrl.SplitterDistance;
                }
                else {
                    // In percent mode the distance goes to Interpolate with the source range 0 to
                    // the client extent and the target range 0 to 1, giving the value the spec
                    // stores.
                    var bounds = ctrl.ClientRectangle;

                    y = !prop.IsHorizontal ?
                        (float)Comm.Utils.NumericUtilities.Interpolate((float)ctrl.SplitterDistance, 0, bounds.Width, 0, 1) :
                        (float)Comm.Utils.NumericUtilities.Interpolate((float)ctrl.SplitterDistance, 0, bounds.Height, 0, 1);
                }

                // Distance is updated only for a positive y, so a collapse change or a splitter at
                // 0 leaves it as it was, while FireSplitterMoved still fires with y.
                if (y > 0)
                    prop.Distance = y;

                prop.FireSplitterMoved(y, true);
            }
        }
    }
}

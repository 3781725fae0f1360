/*
 * Keeps a top-level WinForms window in step with a FormViewSpec. The window's geometry is stored
 * in the spec and restored from it. UpdateWindowSize reads the stored bounds, checks them against
 * the screens, applies any edge percents and then places or maximizes the form. StoreWindowSize
 * writes the live bounds back. The move, resize and maximize handlers call FireWindowChanged,
 * which stores the geometry, notifies the spec and pushes timestamped snapshots. Later events are
 * compared with those snapshots, which cuts down repeated notifications. The m_blocked flag and
 * detaching events under Xtra4 keep the code's own placement from being reported as a user change.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
 
using Welvoro.Comm.Containers;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Utils;

using VS = Welvoro.Comm.Gui.ViewSpecs.FormViewSpec;

using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Utils;
using Welvoro.Comm.Gui.Forms;
using Welvoro.Comm.Gui.ViewSpecs;
using System.Collections.Generic;

namespace Welvoro.Comm.Gui.WinProxy
{
    /// <summary>
    /// Proxy whose control, container and main form are one and the same Form object. It exposes
    /// window-level operations such as showing, hiding, closing, top-most handling and a busy
    /// cursor through IForm.
    /// </summary>
    public class FormWinProxy : LayoutWinProxy, IForm
    {
        /// <summary>
        /// While true, every event handler and both Fire methods do nothing; activateElement sets
        /// it around showForm.
        /// </summary>
        private bool m_blocked;
        /// <summary>
        /// True between ResizeBegin and ResizeEnd, so FireWindowChanged stays silent while the user
        /// is still dragging.
        /// </summary>
        private bool m_windowChanging;
        /// <summary>
        /// Also assigned to m_control and m_container in constructForm, so all three refer to the
        /// same window.
        /// </summary>
        protected Form m_mainForm;

        /// <summary>
        /// Last bounds seen while the window was Normal. StoreWindowSize saves these when the form
        /// is maximized, because the maximized bounds only cover the screen.
        /// </summary>
        private Rectangle m_lastKnownRect;
        /// <summary>
        /// Snapshots pushed by FireWindowChanged. The handlers only look at the top entry to decide
        /// whether a new event is worth reporting.
        /// </summary>
        private Stack<CBPair<DateTime, Point>> m_locationCache;
        private Stack<CBPair<DateTime, bool>> m_maximizeCache;
        private Stack<CBPair<DateTime, Size>> m_sizeCache;

        /// <summary>
        /// Form currently given the top position by AssignTopmost, or null once this form takes it
        /// back.
        /// </summary>
        protected IForm m_topmost;
        /// <summary>
        /// Counts completed UpdateWindowSize runs.
        /// </summary>
        private int m_updateCount;

        /// <summary>
        /// Application-wide wait cursor, affecting every open form, unlike UseWaitCursorForSelf.
        /// </summary>
        public bool UseWaitCursorForAll
        {
            get
            {
                return Application.UseWaitCursor;
            }
            set
            {
                Application.UseWaitCursor = value;
            }
        }
        /// <summary>
        /// Reads false when no form exists yet. Setting false puts back the Arrow cursor, not
        /// whatever cursor the form had before.
        /// </summary>
        public bool UseWaitCursorForSelf
        {
            get
            {
                return m_mainForm != null && (m_mainForm.Cursor == Cursors.WaitCursor);
            }
            set
            {
                if (m_mainForm != null)
                {
                    m_mainForm.Cursor = value ? Cursors.WaitCursor : Cursors.Arrow;
                }
            }
        }
        /// <summary>
        /// Guards AttachEvents and DetachEvents, so the form handlers are never added twice or
        /// removed when absent.
        /// </summary>
        private bool m_isFormAttached;
        /// <summary>
        /// Set when a location change tried to fire and cleared once FireWindowChanged actually
        /// runs. If it is still true at ResizeEnd, the move was swallowed during the drag and must
        /// be reported.
        /// </summary>
        private bool m_locationPending;
        /// <summary>
        /// Along with m_sizeHasChanged, records what happened during a drag so ResizeEnd can tell a
        /// plain move from a resize.
        /// </summary>
        private bool m_locationHasChanged;
        private bool m_sizeHasChanged;

        [Category("DEBUG")]
        [Description("Debugging information.")]
        public bool IsFormAttached
        {
            get { return m_isFormAttached; }
        }

        public override bool CanHaveLabel
        {
            get
            {
                return true;
            }
        }

        public override bool HasVisible
        {
            get
            {
                return true;
            }
        }
        public override bool HasEnabled
        {
            get
            {
                return true;
            }
        }
        public override bool HasExpanded
        {
            get
            {
                return false;
            }
        }
        public override bool HasChecked
        {
            get
            {
                return true;
            }
        }
        public override bool HasSelected
        {
            get
            {
                return true;
            }
        }
        public override bool HasTextFont
        {
            get
            {
                return true;
            }
        }
        public override bool HasTextColor
        {
            get
            {
                return true;
            }
        }
        /// <summary>
        /// HasSize and HasLocation are false, and the set position and size overrides below are
        /// no-ops, so the layout system never places the window itself.
        /// </summary>
        public override bool HasSize
        {
            get
            {
                return false;
            }
        }
        public override bool HasLocation
        {
            get
            {
                return false;
            }
        }
        public override bool HasKeyStrokeEvents
        {
            get
            {
                return true;
            }
        }

        #region Base methods

        /// <summary>
        /// The caches start empty, so the first move, resize or maximize event always fires a
        /// window change.
        /// </summary>
        public FormWinProxy()
        {
            m_locationCache = new Stack<CBPair<DateTime, Point>>();
            m_maximizeCache = new Stack<CBPair<DateTime, bool>>();
            m_sizeCache = new Stack<CBPair<DateTime, Size>>();
        }

        protected override void constructControls()
        {
            base.constructControls();
            constructForm();
        }

        /// <summary>
        /// Layout stays suspended from here until DoLayout resumes it with the same m_suspendId.
        /// Opacity 0 keeps the window invisible until Refresh copies the spec's opacity.
        /// </summary>
        protected virtual void constructForm()
        {
            m_control = m_mainForm = new ExtendedForm(false, true);
            m_suspendId = ControlUtilities.MonitoredSuspendLayout(m_mainForm);

            m_mainForm.Opacity = 0;  // hide but monitor suspendId
            m_container = m_mainForm;
        }

        /// <summary>
        /// The spec is marked uninitialized before the form's own initialization runs.
        /// </summary>
        protected override void initializeControls()
        {
            ((FormViewSpec)ViewSpec).IsInitialized = false;
            initializeForm();
        }

        /// <summary>
        /// The control argument is ignored; AutoSize always goes to the main form.
        /// </summary>
        protected override void setAutoSize(object control, bool auto)
        {
            m_mainForm.AutoSize = auto;
        }

        /// <summary>
        /// Resize is wired to form_MaximumSizeChanged, which tracks the maximized state, while
        /// SizeChanged covers Normal-state sizes.
        /// </summary>
        public override void AttachEvents(ControlProxyMethods attacher)
        {
            base.AttachEvents(attacher);

            if (CanAttach() && m_mainForm != null && (m_isFormAttached == false))
            {
                m_isFormAttached = true;
                m_isActive = true;
                Form frm = m_mainForm;

                frm.LocationChanged += this.form_LocationChanged;
                frm.SizeChanged += this.form_SizeChanged;
                frm.Resize += this.form_MaximumSizeChanged;

                frm.FormClosed += this.form_FormClosed;

                frm.ResizeBegin += this.form_ResizeBegin;
                frm.ResizeEnd += this.form_ResizeEnd;
            }
        }
        /// <summary>
        /// Mirrors AttachEvents. UpdateWindowSize uses this pair with Xtra4, so the form's own
        /// moves and resizes during placement are not reported.
        /// </summary>
        public override void DetachEvents(ControlProxyMethods detacher)
        {
            base.DetachEvents(detacher);

            if (CanDetach() && m_mainForm != null && (m_isFormAttached == true))
            {
                m_isFormAttached = false;
                m_isActive = false;
                Form frm = m_mainForm;

                frm.LocationChanged -= this.form_LocationChanged;
                frm.SizeChanged -= this.form_SizeChanged;
                frm.Resize -= this.form_MaximumSizeChanged;

                frm.FormClosed -= this.form_FormClosed;

                frm.ResizeBegin -= this.form_ResizeBegin;
                frm.ResizeEnd -= this.form_ResizeEnd;
            }
        }

        /// <summary>
        /// Callers like this one use GetExtendedForm's result directly, so they rely on
        /// constructForm having made an ExtendedForm.
        /// </summary>
        protected virtual void initializeForm()
        {
            this.GetExtendedForm().InitForm();
        }

        /// <summary>
        /// InitForm(false) is called on the form before it is hidden.
        /// </summary>
        public virtual void Hide()
        {
            if (m_mainForm != null)
            {
                this.GetExtendedForm().InitForm(false);
                m_mainForm.Hide();
            }
        }

        /// <summary>
        /// Returns null for a plain Form, which can happen when a subclass overrides constructForm.
        /// </summary>
        public ExtendedForm GetExtendedForm()
        {
            if (m_mainForm is ExtendedForm)
            {
                return (ExtendedForm)m_mainForm;
            }
            return null;
        }
        #endregion

        #region attach events
        private void form_VisibleChanged(object sender, EventArgs e)
        {
        }
        private void form_Move(object sender, EventArgs e)
        {
        }
        /// <summary>
        /// Ends a user drag: updates the edge percents, clears the drag flags, then decides whether
        /// one more change notification is needed.
        /// </summary>
        private void form_ResizeEnd(object sender, EventArgs e)
        {
            if (m_blocked == false)
            {
                if ((m_locationHasChanged == true) && (m_sizeHasChanged == false))
                {
                    // window moved but not resized
                    // DataLayout in location task should be responsible for location
                    VS spec = (VS)ViewSpec;
                    // With all four percents at zero, both updateViewSpecPercents and
                    // getRectFromPercents skip every edge, so the next restore uses only the
                    // stored absolute position.
                    spec.WindowStartLeftPercent = spec.WindowStartTopPercent = spec.WindowStartRightPercent = spec.WindowStartBottomPercent = 0.0;
                }
                else
                {
                    // Only percents that are already positive are recomputed from the new bounds.
                    updateViewSpecPercents();
                }
                // m_windowChanging must be cleared before the FireWindowChanged calls below, or
                // they would be ignored like the ones made during the drag.
                m_sizeHasChanged = m_locationHasChanged = m_windowChanging = false;
                // Fires when nothing has been recorded yet, or when a location change was
                // swallowed during the drag.
                if ((m_sizeCache.Count == 0) || (m_locationPending == true))
                {
                    FireWindowChanged();
                }
                else if (m_sizeCache.Peek().Second != m_mainForm.Size || (DateTime.Now - m_sizeCache.Peek().First).Seconds > 25)
                {
                    FireWindowChanged();
                }
            }
        }

        public override void ApplyProperties()
        {
            base.ApplyProperties();
        }

        private void form_ResizeBegin(object sender, EventArgs e)
        {
            m_windowChanging = true;
        }
        private void form_FormClosed(object sender, FormClosedEventArgs e)
        {
            this.FireWindowClosed();
        }
        /// <summary>
        /// Fires on the first Resize, or when the maximized state differs from the last snapshot or
        /// its timestamp check passes.
        /// </summary>
        private void form_MaximumSizeChanged(object sender, EventArgs e)
        {
            if (this.m_blocked == true)
            {
                return;
            }
            if (m_maximizeCache.Count == 0)
            {
                FireWindowChanged();
            }
            else if (m_maximizeCache.Peek().Second != (m_mainForm.WindowState == FormWindowState.Maximized) || (DateTime.Now - m_maximizeCache.Peek().First).Seconds > 25)
            {
                FireWindowChanged();
            }
        }
        /// <summary>
        /// Only Normal-state moves are compared and reported. m_locationHasChanged is still set for
        /// any state, so ResizeEnd knows a move happened.
        /// </summary>
        private void form_LocationChanged(object sender, EventArgs e)
        {
            if (this.m_blocked == true)
            {
                return;
            }
            m_locationHasChanged = true;
            if (m_mainForm.WindowState == FormWindowState.Normal)
            {
                if (m_locationCache.Count == 0)
                {
                    m_locationPending = true;
                    FireWindowChanged();
                }
                else if (m_locationCache.Peek().Second != m_mainForm.Location || (DateTime.Now - m_locationCache.Peek().First).Seconds > 25)
                {
                    m_locationPending = true;
                    FireWindowChanged();
                }
            }
        }
        /// <summary>
        /// Same scheme as form_LocationChanged, but the timestamp check uses 5 seconds instead of
        /// 25.
        /// </summary>
        private void form_SizeChanged(object sender, EventArgs e)
        {
            if (this.m_blocked == true)
            {
                return;
            }
            m_sizeHasChanged = true;
            if (m_mainForm.WindowState == FormWindowState.Normal)
            {
                if (m_sizeCache.Count == 0)
                {
                    FireWindowChanged();
                }
                else if (m_sizeCache.Peek().Second != m_mainForm.Size || (DateTime.Now - m_sizeCache.Peek().First).Seconds > 5)
                {
                    FireWindowChanged();
                }
            }
        }

        /// <summary>
        /// Tells the spec the window closed, then unlinks this proxy from the spec. After this, the
        /// `ViewSpec is FormViewSpec` checks are the only guard against later use.
        /// </summary>
        public void FireWindowClosed()
        {
            if (this.m_blocked == false && m_mainForm != null && ViewSpec is FormViewSpec)
            {
                Form frm = m_mainForm;
                VS vewSpec = (VS)ViewSpec;
                vewSpec.FireWindowClosed(true);
                vewSpec.ControlProxy = null;
                this.m_locationPending = false;
            }
        }
        /// <summary>
        /// Order matters here: the geometry is stored into the spec before the spec is notified.
        /// The snapshots are pushed after the notification, so they hold the values that were just
        /// reported.
        /// </summary>
        public void FireWindowChanged()
        {
            if (this.m_blocked == false && this.m_windowChanging == false && m_mainForm != null && ViewSpec is FormViewSpec)
            {
                this.StoreWindowSize();
                Form frm = m_mainForm;
                ((VS)ViewSpec).FireWindowChanged(true);
                this.m_locationPending = false;
                m_sizeCache.Push(new CBPair<DateTime, Size>(DateTime.Now, m_mainForm.Size));
                m_maximizeCache.Push(new CBPair<DateTime, bool>(DateTime.Now, m_mainForm.WindowState == FormWindowState.Maximized));
                m_locationCache.Push(new CBPair<DateTime, Point>(DateTime.Now, m_mainForm.Location));
            }
        }

        /// <summary>
        /// Records bounds only in the Normal state, so minimized or maximized bounds never
        /// overwrite the last restored rectangle.
        /// </summary>
        protected void updateKnownLocationSize()
        {
            if (m_mainForm.WindowState == FormWindowState.Normal)
            {
                m_lastKnownRect = new Rectangle(m_mainForm.Location, m_mainForm.Size);
            }
        }
        #endregion

        #region destroyable, activable, topLevel

        public override void Add(IControlProxy child)
        {
            base.Add(child);
        }

        /// <summary>
        /// The ExtendedForm is prepared for closing before the base class tears down the proxy.
        /// </summary>
        public override void PrepareToBeDestroyed()
        {
            if (m_mainForm is ExtendedForm)
            {
                ((ExtendedForm)m_mainForm).PrepareToClose();
            }
            base.PrepareToBeDestroyed();
        }
        /// <summary>
        /// The form itself is closed only after the base teardown.
        /// </summary>
        public override void DestroyElement()
        {
            base.DestroyElement();
            ForceClose();
        }

        /// <summary>
        /// Always reports success, whatever the base call did.
        /// </summary>
        public override bool ActivateElement()
        {
            base.ActivateElement();
            return true;
        }

        /// <summary>
        /// TopMost comes from the spec. Events are blocked while showForm places the window, so
        /// that placement does not come back as user changes.
        /// </summary>
        protected override void activateElement()
        {
            FormViewSpec spec = (FormViewSpec)ViewSpec;
            
            this.GetExtendedForm().InitForm(true);
            m_mainForm.TopMost = spec.IsTopMost;

            m_blocked = true;
            showForm();
            m_blocked = false;
        }

        /// <summary>
        /// Showing is done through LayoutIsComplete, which also places the window by calling
        /// UpdateWindowSize.
        /// </summary>
        protected virtual void showForm()
        {
            this.LayoutIsComplete();
        }

        public virtual void BringToFront()
        {
            m_mainForm.TopMost = true;
            // Brings the form to the front of the z-order. 
            m_mainForm.BringToFront();

            // We must give it focus, otherwise it will show 
            // in the taskbar and be sent to the back.
            m_mainForm.Focus();

            // We no longer want it to be the top most form.
            m_mainForm.TopMost = false;
            // Activate runs last, after TopMost has been turned off again.
            m_mainForm.Activate();
        }
        #endregion

        #region values

        /// <summary>
        /// Copies the title and opacity from the spec, then shows or hides the form only when its
        /// visibility differs from ViewSpec.Visible.
        /// </summary>
        public override void Refresh()
        {
            base.Refresh();
            if (m_mainForm != null)
            {
                VS spec = (VS)ViewSpec;
                Form frm = m_mainForm;

                frm.Text = spec.CurrentTitle;
                frm.Opacity = (double)spec.Opacity;
                if ((ViewSpec.Visible) && (!frm.Visible))
                {
                    frm.Show();
                }
                else if ((!ViewSpec.Visible) && (frm.Visible))
                {
                    frm.Hide();
                }
            }
        }
        /// <summary>
        /// Places the window from the spec, then picks the icon. The order tried is the form's
        /// title icon, the small icon, the resource id and finally the application's title icon. If
        /// all are empty, the icon is left unchanged.
        /// </summary>
        public override void Reset()
        {
            base.Reset();

            if (m_mainForm == null)
            {
                return;
            }

            Form frm = m_mainForm;
            this.UpdateWindowSize();

            if (string.IsNullOrEmpty(((FormViewSpec)ViewSpec).TitleIconResourceId) == false)
            {
                frm.Icon = new Icon(ViewSpec.CurrentContext.CurrentApplication.GetResource(((FormViewSpec)ViewSpec).TitleIconResourceId));
            }
            else if (string.IsNullOrEmpty(ViewSpec.SmallIconResource) == false)
            {
                frm.Icon = new Icon(ViewSpec.CurrentContext.CurrentApplication.GetResource(ViewSpec.SmallIconResource));
            }
            else if (string.IsNullOrEmpty(ViewSpec.ResourceId) == false)
            {
                frm.Icon = new Icon(ViewSpec.CurrentContext.CurrentApplication.GetResource(ViewSpec.ResourceId));
            }
            else
            {
                string appIcon = ((ApplicationViewSpec)ViewSpec.CurrentContext.CurrentApplication.AppSpec).TitleIconResourceId;
                if (string.IsNullOrEmpty(appIcon) == false)
                {
                    frm.Icon = new Icon(ViewSpec.CurrentContext.CurrentApplication.GetResource(appIcon));
                }
            }
        }

        public override bool IsTopLevelObject()
        {
            return true;
        }

        /// <summary>
        /// After the base values are updated, the current window geometry is written into the spec.
        /// </summary>
        public override void UpdateValues()
        {
            base.UpdateValues();

            this.StoreWindowSize();
        }
        #endregion

        #region Screen manipulation

        /// <summary>
        /// True only when more than one screen is attached.
        /// </summary>
        public virtual bool HasSecondScreen()
        {
            return Screen.AllScreens.Length > 1;
        }

        /// <summary>
        /// When maximized, the screen is looked up from the last Normal-state position instead of
        /// the maximized origin.
        /// </summary>
        protected virtual IScreenComm getCurrentScreen()
        {
            IScreenManagerComm mgr = getScreenManager();

            Point pt = m_mainForm.Location;
            if(m_mainForm.WindowState == FormWindowState.Maximized)
            {
                pt = m_lastKnownRect.Location;
            }
            CBTuple<int> pos = new CBTuple<int>(pt.X, pt.Y);

            // original screen - prior to any changes
            IScreenComm screen = mgr.GetScreenFromPoint(pos, ViewSpec.CurrentContext);
            if (screen != null)
            {
                return screen;
            }
            return null;
        }

        /// <summary>
        /// Turns the window's current bounds into edge percents of its screen's working area. Left
        /// and top are measured from the area's origin; right and bottom are the gap left after the
        /// window. For example, with X=0, Width=1920, Left=192 and window width 960, left becomes
        /// 10 and right becomes (1920-192-960)/1920*100 = 40.
        /// </summary>
        protected virtual void updateViewSpecPercents()
        {
            VS spec = (VS)ViewSpec;
            double left = spec.WindowStartLeftPercent;
            double top = spec.WindowStartTopPercent;
            double right = spec.WindowStartRightPercent;
            double bottom = spec.WindowStartBottomPercent;

            IScreenManagerComm mgr = getScreenManager();
            // The screen is found from a point one pixel inside the window's top-left corner.
            IScreenComm screen = mgr.GetScreenFromPoint(new CBTuple<int>(m_mainForm.Left + 1, m_mainForm.Top + 1), ViewSpec.CurrentContext);
            if (screen != null)
            {
                // Zero or negative percents stay as they are, so an edge only follows the screen
                // once it already has a positive percent.
                if(left > 0)
                {
                    spec.WindowStartLeftPercent = (m_mainForm.Left - screen.ScreenWorkingArea.X.Value)
                        / (double)(screen.ScreenWorkingArea.Width.Value)*100;
                }
                if(top > 0)
                {
                    spec.WindowStartTopPercent = (m_mainForm.Top - screen.ScreenWorkingArea.Y.Value)
                        / (double)(screen.ScreenWorkingArea.Height.Value)*100;
                }
                if (right > 0)
                {
                    int leftOffset = (m_mainForm.Left - screen.ScreenWorkingArea.X.Value);
                    spec.WindowStartRightPercent = (double)(screen.ScreenWorkingArea.Width.Value - leftOffset - m_mainForm.Width) / (double)(screen.ScreenWorkingArea.Width.Value) * 100;
                }
                if(bottom > 0)
                {
                    int topOffset = (m_mainForm.Top - screen.ScreenWorkingArea.Y.Value);
                    spec.WindowStartBottomPercent = (double)(screen.ScreenWorkingArea.Height.Value - topOffset - m_mainForm.Height) / (double)(screen.ScreenWorkingArea.Height.Value) * 100;
                }
            }
        }

        /// <summary>
        /// Computes new window location and size from the stored screen percents.
        /// </summary>
        /// <param name="original">orig location and size</param>
        /// <returns>new location and size</returns>
        protected virtual Rectangle getRectFromPercents(Rectangle original)
        {
            Rectangle ret = original; // Default return original

            VS spec = (VS)ViewSpec;
            double left = spec.WindowStartLeftPercent;
            double top = spec.WindowStartTopPercent;
            double right = spec.WindowStartRightPercent;
            double bottom = spec.WindowStartBottomPercent;

            IScreenManagerComm mgr = getScreenManager();

            // original screen - prior to any changes
            IScreenComm screen = mgr.GetScreenFromPoint(new CBTuple<int>(original.Left + 1, original.Top + 1), ViewSpec.CurrentContext);
            if (screen != null)
            {
                if(left > 0) {
                    // The span used is Width alone, so the result is the inverse of
                    // updateViewSpecPercents. For example, X=1920, Width=1920 and left=10 gives a
                    // span of 1920 and ret.X=2112.
                    ret.X = screen.ScreenWorkingArea.X.Value + (int)((screen.ScreenWorkingArea.Width.Value) * (left * 0.01f));
                }
                if(top > 0) {
                    ret.Y = screen.ScreenWorkingArea.Y.Value + (int)((screen.ScreenWorkingArea.Height.Value) * (top * 0.01f));
                }
                // Width is chosen so the right gap matches the percent. Continuing the example
                // with left=10 and right=40 on 1920: ret.X=192 and width=1920-192-768=960, undoing
                // updateViewSpecPercents.
                if (right > 0)
                {
                    int leftOffset = ret.X - screen.ScreenWorkingArea.X.Value;
                    ret.Width = (screen.ScreenWorkingArea.Width.Value - leftOffset - (int)((screen.ScreenWorkingArea.Width.Value) * (right * 0.01f)));
                }
                // Height follows the same rule as width, using the top offset already computed
                // above.
                if(bottom > 0) {
                    int topOffset = ret.Y - screen.ScreenWorkingArea.Y.Value;
                    ret.Height = (screen.ScreenWorkingArea.Height.Value - topOffset - (int)((screen.ScreenWorkingArea.Height.Value) * (bottom * 0.01f)));
                }
            }
            // With no screen under the original corner, the rectangle is returned unchanged.
            return ret;
        }
        /// <summary>
        /// Updates screen size on show or user selected update
        /// </summary>
        public virtual void UpdateWindowSize()
        {
            // Handlers stay detached while the form is moved and resized here, and are reattached
            // under the same Xtra4 key at the end.
            DetachEvents(ControlProxyMethods.Xtra4);
            if (m_mainForm == null || (ViewSpec is FormViewSpec) == false)
            {
                return;
            }

            Form frm = m_mainForm;
            FormViewSpec spec = (FormViewSpec)ViewSpec;
            Point startpt = new Point(spec.WindowStartX, spec.WindowStartY);
            Size startsize = new Size(spec.WindowStartWidth, spec.WindowStartHeight);
            Rectangle rect = new Rectangle(startpt, startsize);

            Rectangle winRect = this.GetAllBounds();
            // Location counts as valid only when its top-left point lies on a screen; size counts
            // as valid when the whole rectangle is visible on some screen.
            bool locationOk = this.isWindowLocationOk(rect.Location, rect.Size);
            bool sizeOk = this.isWindowSizeOk(rect);

            //Default values when exclusionlist doesnt contain right screen
            List<int> exclusionList = ArrayUtilities.SplitIntListByComma(spec.ScreenExclusionList);
            Screen screen = Screen.PrimaryScreen;

            // When both checks fail and the window was last on the primary screen, the primary
            // working area is used and both are treated as valid.
            if (!locationOk && !sizeOk && spec.IsPrimaryScreen)
            {
                rect = Screen.PrimaryScreen.WorkingArea;
                locationOk = sizeOk = true;
            }

            // Picks the first non-primary screen, or, when an exclusion list exists, the first
            // screen whose index is not listed. For example, with list "0" and two screens, screen
            // 0 is skipped and screen 1 is used.
            if (spec.WindowStartMaximizedInSecondScreen && m_mainForm.WindowState != FormWindowState.Maximized)
            {
                int i = 0;
                foreach (Screen scr in Screen.AllScreens)
                {
                    if ((exclusionList.Count == 0 && !scr.Primary) || (exclusionList.Count != 0 && !exclusionList.Contains(i++)))
                    {
                        screen = scr;
                        rect = scr.WorkingArea;
                        locationOk = sizeOk = true;
                        break;
                    }
                }
            }

            // Percents are applied after any screen substitution above, so they are measured
            // against the chosen rectangle's screen.
            rect = this.getRectFromPercents(rect);
            double opacity = frm.Opacity;
            frm.Opacity = 0; //Set opacity to 0 to hide while doing this
            IScreenManagerComm mgr = this.getScreenManager();
            mgr.RefreshScreens(ViewSpec.CurrentContext); // make sure we have current info about screens

            // get current screen after changes in id list and refresh
            IScreenComm currScreen = mgr.GetScreenFromPoint(new CBTuple<int>(rect.X + 1, rect.Y + 1), ViewSpec.CurrentContext);
            // The screen manager's index is only used when it is still inside Screen.AllScreens;
            // otherwise screen keeps its earlier value.
            if (currScreen != null && currScreen.ScreenIndex < Screen.AllScreens.Length)
            {
                screen = Screen.AllScreens[currScreen.ScreenIndex];
            }
            int scrry = screen.WorkingArea.Height;
            int scrrx = screen.WorkingArea.Width;

            // Fallback margins and size come from the working area. For a 1920x1040 area, the
            // offsets are 96 and 52 and the reduced size is 1728x936.
            int offsetedTop = scrry / 20;
            int offsetedLeft = scrrx / 20;
            int reducedHeight = scrry * 9 / 10;
            int reducedWidth = scrrx * 9 / 10;

            if (spec.WindowStartMaximized == false) // FOR SOME REASON 'MAXIMIZED' FORMS DISPLAY AT TOP-LEFT CORNER REGARDLESS OF SCREEN
            {
                frm.WindowState = FormWindowState.Normal;
                // DesktopBounds is set first. The branches below may then override the location
                // and size separately.
                frm.DesktopBounds = rect;
                if (spec.WindowStartCentered)
                {
                    if (sizeOk)
                    {
                        // The centering is relative to the working area's size and origin, so
                        // the window is centred on its own screen.
                        rect.Location = new Point(screen.WorkingArea.X + (scrrx - rect.Width) / 2, screen.WorkingArea.Y + (scrry - rect.Height) / 2);
                        frm.Location = rect.Location;
                    }
                    else
                    {
                        frm.Location = new Point(screen.WorkingArea.X + offsetedLeft, screen.WorkingArea.Y + offsetedTop);
                    }
                }
                else
                {
                    frm.StartPosition = FormStartPosition.Manual;
                    if (locationOk)
                    {
                        frm.Location = rect.Location;
                    }
                    else
                    {
                        // The fallback point is measured from the desktop origin, not from the
                        // chosen screen's working area.
                        frm.Location = new Point(offsetedLeft, offsetedTop);
                    }
                }

                // 1 scrn > orig size & loc ok; otherwise 9/10 screen
                if (sizeOk)
                {
                    frm.Size = rect.Size;
                    if (frm is ExtendedForm)
                    {
                        ((ExtendedForm)frm).SetDefault(rect.Size);
                    }
                }
                else if (spec.WindowStartCentered == false)
                {
                    // Leaves equal margins on both sides of the window. At location (96,52) on a
                    // 1920x1040 area this gives 1728x936. It is applied only when both sides
                    // exceed 20 and stay smaller than the union of all screens.
                    Size size = new Size(scrrx - 2 * frm.Location.X, scrry - 2 * frm.Location.Y);
                    if (size.Width > 20 && size.Height > 20 && size.Width < winRect.Width && size.Height < winRect.Height)
                    {
                        frm.Size = size;
                        if (frm is ExtendedForm)
                        {
                            ((ExtendedForm)frm).SetDefault(size);
                        }
                    }
                }
                else
                {
                    frm.Size = new Size(reducedWidth, reducedHeight);
                }
                this.updateKnownLocationSize();
            }
            else // go back or maximize/minimize
            {
                // The form is restored, placed at rect and only then maximized, so it maximizes on
                // the screen that contains rect. rect is kept as the bounds to restore later.
                frm.WindowState = FormWindowState.Normal; // allow setting position if changed from outside: might lead to blink on screen
                frm.Location = rect.Location; // second time as required
                frm.Size = rect.Size; // second time as required
                frm.WindowState = FormWindowState.Maximized;
                m_lastKnownRect = rect;
            }
            // Writes the final placement back to the spec while events are still detached.
            this.StoreWindowSize();
            AttachEvents(ControlProxyMethods.Xtra4);
            m_updateCount++;
            // Restores the opacity saved before the window went invisible for placement.
            frm.Opacity = opacity; //Add back old opacity
        }

        /// <summary>
        /// Union of all screen bounds. For a primary screen at 0,0,1920,1080 and a second at
        /// 1920,0,1280,1024, the result is 0,0,3200,1080.
        /// </summary>
        public Rectangle GetAllBounds()
        {
            Rectangle bounds = Screen.PrimaryScreen.Bounds;
            foreach (Screen screen in Screen.AllScreens)
            {
                bounds = Rectangle.Union(bounds, screen.Bounds);
            }
            return bounds;
        }

        /// <summary>
        /// Stores current window location in view spec
        /// </summary>
        public virtual void StoreWindowSize()
        {
            // In the Normal state, the centered and second-screen flags are cleared, so the next
            // UpdateWindowSize places the window at these exact coordinates.
            if (m_mainForm != null && ViewSpec is FormViewSpec)
            {
                Form frm = m_mainForm;
                FormViewSpec spec = (FormViewSpec)ViewSpec;

                if (frm.WindowState == FormWindowState.Maximized)
                {
                    spec.WindowStartMaximized = true;

                    // Sets Size_Location to last recorded position before maximize - not bounded by screen size
                    spec.WindowStartX = m_lastKnownRect.X;
                    spec.WindowStartY = m_lastKnownRect.Y;
                    spec.WindowStartWidth = m_lastKnownRect.Width;
                    spec.WindowStartHeight = m_lastKnownRect.Height;
                }
                else
                {
                    spec.WindowStartMaximized = false;
                    spec.WindowStartMaximizedInSecondScreen = false;
                    spec.WindowStartCentered = false;
                    spec.WindowStartX = frm.Location.X;
                    spec.WindowStartY = frm.Location.Y;
                    spec.WindowStartWidth = frm.Size.Width;
                    spec.WindowStartHeight = frm.Size.Height;
                }
                // The screen id and the primary flag are both taken from the screen that contains
                // the window's center.
                spec.ScreenId = this.getScreenId();
                spec.IsPrimaryScreen = isInPrimaryScreen();
            }
            if (m_mainForm != null)
            {
                this.updateKnownLocationSize();
            }
        }

        public virtual void ForceClose()
        {
            if (m_mainForm is ExtendedForm)
            {
                ((ExtendedForm)m_mainForm).PrepareToClose();
            }
            if (m_mainForm != null)
            {
                m_mainForm.Close();
            }
        }
        #endregion

        #region layout

        /// <summary>
        /// Resumes the layout that constructForm suspended, using the same id.
        /// </summary>
        public override void DoLayout()
        {
            base.DoLayout();
            ControlUtilities.MonitoredResumeLayout(m_mainForm, m_suspendId);
        }

        private bool isWindowLocationOk(Point loc, Size size)
        {
            IScreenManagerComm mgr = this.getScreenManager();
            return (mgr.GetScreenFromPoint(new CBTuple<int>(loc.X, loc.Y), ViewSpec.CurrentContext) != null);
        }

        protected override void setLeftPosition(object control, int left)
        {
            // No - set by initial position style
        }

        protected override void setTopPosition(object control, int top)
        {
            // No - set by initial position style
        }

        /// <summary>
        /// Returns true without touching the form; its size only changes through UpdateWindowSize.
        /// </summary>
        protected override bool setWidth(object control, int width)
        {
            return true; // Do not use the layout system to change size and location
        }

        protected override bool setHeight(object control, int height)
        {
            return true; // Do not use the layout system to change size and location
        }

        private bool isWindowSizeOk(Rectangle rect)
        {
            IScreenManagerComm mgr = this.getScreenManager();
            return mgr.IsVisibleOnAnyScreen(rect);
        }
        /// <summary>
        /// Uses the center of DesktopBounds. For bounds 100,100,800,600 that is (500,400). Returns
        /// false if no screen contains that point.
        /// </summary>
        private bool isInPrimaryScreen()
        {
            Form form = m_mainForm;
            Screen[] screens = Screen.AllScreens;
            Rectangle bounds = form.DesktopBounds;
            Point location = new Point(bounds.Width / 2 + bounds.Left, bounds.Height / 2 + bounds.Top);
            foreach (Screen screen in screens)
            {
                if (screen.Bounds.Contains(location))
                {
                    return screen.Primary;
                }
            }
            return false;
        }

        /// <summary>
        /// Screen id based on DeviceName (if all screens have different devicenames)
        /// </summary>
        /// <returns>String that can be used in VPO as screen distinction</returns>
        private string getScreenId()
        {
            Form form = m_mainForm;
            Screen[] screens = Screen.AllScreens;
            Rectangle bounds = form.DesktopBounds;
            Point location = new Point(bounds.Width / 2 + bounds.Left, bounds.Height / 2 + bounds.Top);
            foreach (Screen screen in screens)
            {
                if (screen.Bounds.Contains(location))
                {
                    return screen.DeviceName.GetSafeNameString();
                }
            }
            return Screen.PrimaryScreen.DeviceName.GetSafeNameString();
        }

        /// <summary>
        /// The screen manager is taken from the session of the spec's current application.
        /// </summary>
        private IScreenManagerComm getScreenManager()
        {
            return ViewSpec.CurrentContext.CurrentApplication.Session.ScreenManager;
        }
        /// <summary>
        /// Asks the screen manager for the group id of the spec's current context.
        /// </summary>
        private string getScreenSetName()
        {
            return ViewSpec.CurrentContext.CurrentApplication.Session.ScreenManager.GetGroupId(ViewSpec.CurrentContext);
        }

        /// <summary>
        /// Passes whether the form is still fully transparent, then places the window. The taskbar
        /// button is only ever switched on here, never off.
        /// </summary>
        public virtual void LayoutIsComplete()
        {
            ExtendedForm form = this.GetExtendedForm();
            if (form != null)
            {
                form.LayoutCompleted(form.Opacity == 0);
                UpdateWindowSize();
                if (((FormViewSpec)ViewSpec).ShowInTaskbar && !form.ShowInTaskbar)
                {
                    form.ShowInTaskbar = ((FormViewSpec)ViewSpec).ShowInTaskbar;
                }
            }
        }

        #endregion

        public object GetActiveForm()
        {
            return m_mainForm;
        }

        /// <summary>
        /// The other form becomes owned by this one before it is shown modally.
        /// </summary>
        public void PrepareForModal(IForm other)
        {
            ((Form)other.GetActiveForm()).Owner = this.GetExtendedForm();
        }

        /// <summary>
        /// Passing null gives this form back its top-level role and taskbar button. Passing another
        /// form brings that form forward, makes this form its owner and hides this form's taskbar
        /// button.
        /// </summary>
        public void AssignTopmost(IForm other)
        {
            if (other == null)
            {
                this.m_topmost = null;
                this.GetExtendedForm().TopLevel = true;
                this.GetExtendedForm().BringToFront();
                this.GetExtendedForm().ShowInTaskbar = true;
            }
            else
            {
                this.m_topmost = other;
                ((Form)other.GetActiveForm()).BringToFront();
                ((Form)other.GetActiveForm()).TopLevel = true;
                ((Form)other.GetActiveForm()).ShowInTaskbar = true;
                ((Form)other.GetActiveForm()).Owner = this.GetExtendedForm();
                this.GetExtendedForm().ShowInTaskbar = false;
            }
        }

        /// <summary>
        /// Only this form's cursor changes; the application-wide cursor is left alone.
        /// </summary>
        public virtual void SetBusy(bool isBusy)
        {
            Form frm = m_mainForm;
            if (isBusy)
            {
                this.UseWaitCursorForSelf = true;

            }
            else
            {
                this.UseWaitCursorForSelf = false;
            }
        }
    }
}

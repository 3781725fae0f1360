using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.UserControls;
using Welvoro.Comm.Gui.Utils;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Specs;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Windows.Forms;
using Welvoro.Comm.Utils;
using System.Linq;
using System;
using System.Drawing;
using Welvoro.Comm.Gui.UtilityControls;
using WeifenLuo.WinFormsUI.Docking;

namespace Welvoro.Comm.Gui.WinProxy
{
    /// <summary>
    /// Class PaginationPanelWinProxy.
    /// Implements the <see cref="Welvoro.Comm.Gui.Extensions.WinFormsProxy" />
    /// Implements the <see cref="Welvoro.Comm.Gui.Interfaces.IPaginationView" />
    /// </summary>
    /// <seealso cref="Welvoro.Comm.Gui.Extensions.WinFormsProxy" />
    /// <seealso cref="Welvoro.Comm.Gui.Interfaces.IPaginationView" />
    public class PaginationPanelWinProxy : WinFormsProxy, IPaginationView
    {
        /// <summary>
        /// The m pagin
        /// </summary>
        private PaginatedListCtrl m_pagin;

        /// <summary>
        /// Determines whether [is pagination panel attached].
        /// </summary>
        private bool m_isPaginationPanelAttached = false;
        /// <summary>
        /// Determines whether [is pagination panel attached].
        /// </summary>
        [Category("DEBUG")]
        [Description("Debugging information.")]
        public bool IsPaginationPanelAttached
        {
            get
            {
                return m_isPaginationPanelAttached;
            }
        }

        /// <summary>
        /// Gets a value indicating whether this instance [can initiate drag and drop].
        /// </summary>
        /// <value><c>true</c> if this instance [can initiate drag and drop]; otherwise, <c>false</c>.</value>
        public override bool CanInitiateDragAndDrop
        {
            get
            {
                return ((PaginationPanelViewSpec)ViewSpec).AllowDragOut;
            }
        }

        /// <summary>
        /// Gets a value indicating whether this instance has selected.
        /// </summary>
        /// <value><c>true</c> if this instance has selected; otherwise, <c>false</c>.</value>
        public override bool HasSelected
        {
            get
            {
                return true;
            }
        }

        /// <summary>
        /// Constructs the controls.
        /// </summary>
        protected override void constructControls()
        {
            PaginatedListCtrl control = new PaginatedListCtrl();

            // Layout stays suspended from here until DoLayout hands the same m_suspendId back to
            // MonitoredResumeLayout, so the id must survive until then.
            m_suspendId = ControlUtilities.MonitoredSuspendLayout(control);

            PaginationPanelViewSpec paginSpec = (PaginationPanelViewSpec)this.ViewSpec;

            // m_control and m_pagin are the same control; the handlers cast m_control while
            // AttachEvents, DetachEvents and DoLayout use m_pagin.
            m_control = m_pagin = control;


            // The key column name is fixed here, before any table reaches the control through
            // SetFromTable.
            control.ColumnKey = "GUID";
            control.AllowMultiSelect = paginSpec.AllowMultiSelect;
            // Dragging on the control follows the same AllowDragOut flag that
            // CanInitiateDragAndDrop reads, so the two always agree.
            control.AllowDragging = paginSpec.AllowDragOut;




            base.constructControls();
        }

        /// <summary>
        /// Attaches the events.
        /// </summary>
        /// <param name="attacher">The attacher.</param>
        public override void AttachEvents(ControlProxyMethods attacher)
        {
            base.AttachEvents(attacher);

            // The attached flag keeps repeated AttachEvents calls from subscribing the handlers
            // twice, which would fire every page, sort and selection event twice.
            if (CanAttach())
            {
                if (!m_isPaginationPanelAttached)
                {
                    m_isActive = true;
                    m_isPaginationPanelAttached = true;

                    // Each handler here needs a matching removal in DetachEvents. A new delegate
                    // for the same method and target compares equal, so the removals there work.
                    m_pagin.OnColumnClick += new ColumnClick(panel_OnColumnClick);
                    m_pagin.OnNextButtonClick += new NextButtonClick(panel_OnNextButtonClick);
                    m_pagin.OnPreviousButtonClick += new PreviousButtonClick(panel_OnPreviousButtonClick);
                    m_pagin.OnSelectedIndexChanged += new SelectedIndexChanged(panel_OnSelectedIndexChanged);
                    m_pagin.OnPaginationCountChanged += new PaginationCountChanged(panel_OnPaginationCountChanged);
                    m_pagin.OnPaginationDragStarted += new PaginationDragStarted(m_pagin_OnPaginationDragStarted);
                    m_pagin.OnPaginationDragEnded += new PaginationDragEnded(m_pagin_OnPaginationDragEnded);
                }



            }
        }

        /// <summary>
        /// Detaches the events.
        /// </summary>
        /// <param name="detacher">The detacher.</param>
        public override void DetachEvents(ControlProxyMethods detacher)
        {
            base.DetachEvents(detacher);

            if (CanDetach())
            {
                // Mirrors AttachEvents: handlers are removed only once, and m_isActive is cleared
                // together with the flag.
                if (m_isPaginationPanelAttached)
                {
                    m_isActive = false;
                    m_isPaginationPanelAttached = false;

                    m_pagin.OnColumnClick -= new ColumnClick(panel_OnColumnClick);
                    m_pagin.OnNextButtonClick -= new NextButtonClick(panel_OnNextButtonClick);
                    m_pagin.OnPreviousButtonClick -= new PreviousButtonClick(panel_OnPreviousButtonClick);
                    m_pagin.OnSelectedIndexChanged -= new SelectedIndexChanged(panel_OnSelectedIndexChanged);
                    m_pagin.OnPaginationCountChanged -= new PaginationCountChanged(panel_OnPaginationCountChanged);
                    m_pagin.OnPaginationDragStarted -= new PaginationDragStarted(m_pagin_OnPaginationDragStarted);
                    m_pagin.OnPaginationDragEnded -= new PaginationDragEnded(m_pagin_OnPaginationDragEnded);
                }

            }
        }


        /// <summary>
        /// Set only by a drag that started in this list, so DragEnded is forwarded once per started
        /// drag and ignored otherwise.
        /// </summary>
        private bool m_interalDragStarted = false;
        void m_pagin_OnPaginationDragEnded(object sender, EventArgs e)
        {
            if (m_interalDragStarted)
            {
                ViewSpec.FireDragEnded(true);
                m_interalDragStarted = false;
            }
        }

        void m_pagin_OnPaginationDragStarted(object sender, EventArgs e)
        {
            // The event data must hold int values under "X" and "Y". A missing key throws
            // KeyNotFoundException, and any other boxed type fails the unboxing cast.
            Dictionary<string, object> eventData = parseEventData(e);

            Point point = new Point((int)eventData["X"], (int)eventData["Y"]);

            ViewSpec.FireDragStarted(point, true);

            // Raised after FireDragStarted returns, so an end event that arrives during that call
            // is not forwarded.
            m_interalDragStarted = true;
        }

        /// <summary>
        /// Maps the control's page-size choice onto NumberItemsPerPage. It fires only on a real
        /// change, so picking the current size again triggers nothing, and unknown values are
        /// ignored.
        /// </summary>
        private void panel_OnPaginationCountChanged(object sender, EventArgs e)
        {
            PaginatedListCtrl panel = (PaginatedListCtrl)m_control;

            PaginationPanelViewSpec viewSpec = (PaginationPanelViewSpec)this.ViewSpec;

            switch (panel.PaginationCountMax)
            {
                case PaginationCountControlValues.Pagination10:
                    if (viewSpec.NumberItemsPerPage != 10)
                    {
                        viewSpec.NumberItemsPerPage = 10;

                        viewSpec.FirePaginationCountChanged(true);
                    }
                    break;
                case PaginationCountControlValues.Pagination25:
                    if (viewSpec.NumberItemsPerPage != 25)
                    {
                        viewSpec.NumberItemsPerPage = 25;

                        viewSpec.FirePaginationCountChanged(true);
                    }
                    break;
                case PaginationCountControlValues.Pagination50:
                    if (viewSpec.NumberItemsPerPage != 50)
                    {
                        viewSpec.NumberItemsPerPage = 50;

                        viewSpec.FirePaginationCountChanged(true);
                    }
                    break;
                case PaginationCountControlValues.Pagination100:
                    if (viewSpec.NumberItemsPerPage != 100)
                    {
                        viewSpec.NumberItemsPerPage = 100;

                        viewSpec.FirePaginationCountChanged(true);
                    }
                    break;
                // "All" is stored as 0 items per page, not as the total count.
                case PaginationCountControlValues.PaginationAll:
                    if (viewSpec.NumberItemsPerPage != 0)
                    {
                        viewSpec.NumberItemsPerPage = 0;

                        viewSpec.FirePaginationCountChanged(true);
                    }
                    break;

                default:
                    break;
            }
        }

        /// <summary>
        /// Initializes the visuals.
        /// </summary>
        protected override void initializeControls()
        {
            base.initializeControls();
        }

        /// <summary>
        /// Handles the OnSelectedIndexChanged event of the panel control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="EventArgs" /> instance containing the event data.</param>
        private void panel_OnSelectedIndexChanged(object sender, EventArgs e)
        {
            // Only the first selected id becomes SelectedId, even with multi-select on. An empty
            // selection gives "" rather than null.
            List<string> ids = ((PaginatedListCtrl)m_control).GetSelectedIds();

            if (ids.Count > 0)
            {
                SelectedId = ids[0];
            }
            else
            {
                SelectedId = "";
            }

            // Fires even when the selection was cleared, so listeners also see deselection.
            ViewSpec.FireSelected(true);
        }

        /// <summary>
        /// Handles the OnPreviousButtonClick event of the panel control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="EventArgs" /> instance containing the event data.</param>
        private void panel_OnPreviousButtonClick(object sender, EventArgs e)
        {
            ((PaginationPanelViewSpec)this.ViewSpec).FirePaginationPrevious(true);
        }

        /// <summary>
        /// Handles the OnNextButtonClick event of the panel control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="EventArgs" /> instance containing the event data.</param>
        private void panel_OnNextButtonClick(object sender, EventArgs e)
        {
            ((PaginationPanelViewSpec)this.ViewSpec).FirePaginationNext(true);
        }

        private void panel_OnColumnClick(object sender, ColumnClickEventArgs e)
        {
            if (m_control is PaginatedListCtrl)
            {
                // Clicks on column 0 never produce a sort request.
                if (e.Column != 0)
                {
                    // The header text is mapped back through the control, so the sort key is the
                    // name GetColumnName returns, not the displayed caption.
                    string column = ((PaginatedListCtrl)m_control).GetColumnName(((ListView)sender).Columns[e.Column].Text);

                    ((PaginationPanelViewSpec)this.ViewSpec).FireSortColumnPressed(column, true);
                }
            }
        }

        /// <summary>
        /// Adds the specified child.
        /// </summary>
        /// <param name="child">The child.</param>
        public override void Add(IControlProxy child)
        {
        }

        /// <summary>
        /// Fills the list from the table.
        /// </summary>
        /// <param name="table">The table.</param>
        /// <param name="hiddenColumns">The hidden columns.</param>
        public void SetFromTable(DataTable table, List<string> hiddenColumns)
        {
            if (m_control is PaginatedListCtrl)
            {
                ((PaginatedListCtrl)m_control).SetFromTable(table, hiddenColumns);
            }
        }

        /// <summary>
        /// Sets the page information.
        /// </summary>
        /// <param name="curPage">The cur page.</param>
        /// <param name="maxRows">The maximum rows.</param>
        /// <param name="totalItems">The total items.</param>
        public void SetPageInfo(int curPage, int maxRows, int totalItems)
        {
            if (m_control is PaginatedListCtrl)
            {
                // With zero items the rows are also cleared after the page info is set, so rows
                // from a previous page do not stay visible.
                if (totalItems == 0)
                {
                    ((PaginatedListCtrl)m_control).SetPageInfo(curPage, maxRows, totalItems);

                    ((PaginatedListCtrl)m_control).ClearTable();
                }
                else
                {
                    ((PaginatedListCtrl)m_control).SetPageInfo(curPage, maxRows, totalItems);
                }
            }
        }

        /// <summary>
        /// Does the layout.
        /// </summary>
        public override void DoLayout()
        {
            // Resumes the layout suspended in constructControls; skipped when no control was
            // built.
            if (m_pagin != null)
            {
                ControlUtilities.MonitoredResumeLayout(m_pagin, m_suspendId);
            }

            base.DoLayout();
        }
    }
}

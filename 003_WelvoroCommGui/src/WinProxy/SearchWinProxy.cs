/*
 * Wraps a SearchBox as a string proxy whose value is the last search the user started, not
 * anything that can be assigned from outside. When the box raises OnSearchInitiated, the text is
 * stored and pushed onto a history stack. The StringViewSpec is then told its value changed, and
 * the spec is activated in its current context. Layout of the box stays suspended from
 * constructControls until DoLayout resumes it with the saved id.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.UserControls;
using Welvoro.Comm.Gui.Utils;
using Welvoro.Comm.Gui.ViewSpecs;
using System.Collections.Generic;
using System.Windows.Forms;

namespace Welvoro.Comm.Gui.WinProxy {
    public class SearchWinProxy : StringWinProxy {
        /// <summary>
        /// Every initiated search is pushed, repeats included, so the newest one is on top.
        /// </summary>
        private Stack<string> m_priorSearches;
        private string m_lastSearch;
        private SearchBox m_search;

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

        /// <summary>
        /// Null until the first search is initiated; assignments are ignored.
        /// </summary>
        public override string Value {
            get {
                return this.m_lastSearch;
            }
            set { /*do nothing, read-only*/
            }
        }

        public SearchWinProxy() {
            this.m_priorSearches = new Stack<string>();
        }

        protected override void constructControls() {
            // The box is created only when no control exists yet, and it is stored as both control
            // and container before base.constructControls runs, so the base works on it.
            if (m_control == null) {
                this.m_search = new SearchBox();
                m_suspendId = ControlUtilities.MonitoredSuspendLayout(m_search);
                this.m_control = this.m_container = this.m_search;
            }

            base.constructControls();
        }

        protected override void initializeControls() {
            this.m_search.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            // This subscription is the only path by which Value changes.
            this.m_search.OnSearchInitiated += new SearchInitiated(this.search_OnSearchInitiated);
        }

        private void search_OnSearchInitiated(string search) {
            this.m_lastSearch = search;
            this.m_priorSearches.Push(search);

            ((StringViewSpec)ViewSpec).FireValueChanged(true);
            ViewSpec.Activate(ViewSpec.CurrentContext, true);
        }

        public override void Reset() {
            SearchViewSpec spec = (SearchViewSpec)ViewSpec;

            ((SearchBox)m_control).ShowLabel = spec.ShowLabel;
            base.Reset();
        }

        public override void Refresh() {
            base.Refresh();
        }

        public override void Add(Interfaces.IControlProxy child) {
            base.Add(child);
        }

        public override void DoLayout() {
            base.DoLayout();
            ControlUtilities.MonitoredResumeLayout(((SearchBox)m_control), m_suspendId);
        }
    }
}

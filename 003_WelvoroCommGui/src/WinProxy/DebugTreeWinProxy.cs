/*
 * Hosts a CommTreeCtrl showing the current application's comm objects and links tree selection to
 * the view spec. Selecting a node writes its guid path into ViewSpec.DataPath and fires a
 * selection, while Refresh re-reads the view's data and selects its first item in the tree. A
 * name-to-context dictionary created in initializeControls is handed to method-argument dialogs
 * before they open, and UpdateCurrentContext fills its "Current" entry.
 */
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Utils;
using System.Windows.Forms;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Specs;
using System.Linq;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Gui.UserControls;
using Welvoro.Comm.Gui.Forms;
using Welvoro.Comm.Atoms;


namespace Welvoro.Comm.Gui.WinProxy
{
    public class DebugTreeWinProxy : WinFormsProxy
    {
        /// <summary>
        /// Created in initializeControls; the accessors below need that to have run first.
        /// </summary>
        Dictionary<string, ICommContext> m_contextList;

        public override bool HasMouseMoveEvents { get { return false; } }
        public override bool CanHaveLabel { get { return false; } } // The label cannot have children so control cannot have label.
        public override bool HasVisible { get { return true; } }
        public override bool HasEnabled { get { return true; } }
        public override bool HasExpanded { get { return false; } }
        public override bool HasChecked { get { return true; } }
        public override bool HasSelected { get { return false; } }
        public override bool HasTextFont { get { return true; } }
        public override bool HasTextColor { get { return true; } }


        CommTreeCtrl m_dtctrl;

        /// <summary>
        /// constructControls
        /// 
        /// Called on the constructor of the WindowProxy/WinFormsProxy 
        /// objects. The purpose of this is to construct the actual 
        /// Winfom Controls which are used in this proxy.
        /// 
        /// </summary>
        protected override void constructControls()
        {
            m_dtctrl = new CommTreeCtrl();
            m_control = m_dtctrl;

            base.constructControls();
        }

        /// <summary>
        /// initializeControls
        /// 
        /// Called after the constructControls function is called. This
        /// does any initialization needed after construction, like setting 
        /// parent-child relationships.
        /// 
        /// </summary>
        protected override void initializeControls()
        {
            m_dtctrl.AutoSize = false;
            // Reads ViewSpec.CurrentContext, so the view spec and its context must be set before
            // initialization.
            m_dtctrl.AppComm = ViewSpec.CurrentContext.CurrentApplication;
            m_dtctrl.SelectComm += ctrl_SelectComm;
            m_dtctrl.PreMethodArgsDialogOpen += ctrl_PreMethodArgsDialogOpen;
            m_contextList = new Dictionary<string, ICommContext>();
            base.initializeControls();
        }

        void ctrl_PreMethodArgsDialogOpen(object sender, MethodArgsPicker obj)
        {
            // Each method-arguments dialog is given this proxy's context map before it opens.
            obj.ContextMap = m_contextList;
        }

        void ctrl_SelectComm(object sender, ICommBase obj)
        {
            // Uses the tree's current selection rather than the event argument, and sets the path
            // before FireSelected so listeners read the new DataPath.
            CommTreeCtrl tree = ((CommTreeCtrl)m_control);
            ViewSpec.DataPath = new GuidPath(tree.GetSelectedComm()).GetPathFromLastGuid();
            ViewSpec.FireSelected(true);
        }

        public void UpdateCurrentContext(ICommContext context)
        {
            // Overwrites any earlier entry, so the map holds one current context at a time.
            m_contextList["Current"] = context;
        }

        public override void Reset()
        {
            base.Reset();
        }

        /// <summary>
        /// Refresh
        /// 
        /// Called when the GUI wants to update the view which is only 
        /// created once.
        /// </summary>
        public override void Refresh()
        {
            base.Refresh();    

            List<ICommBase> data = ViewSpec.GetData(ViewSpec.CurrentContext);
            // Only a container as the first data item triggers a rebuild; empty data or a
            // non-container first item leaves the tree unchanged.
            if (data.Count > 0 && data[0] is IContainerComm)
            {
                ((CommTreeCtrl)m_control).RefreshTree();
                ((CommTreeCtrl)m_control).SetSelectedComm(data[0]);
            }
        }

        public List<string> GetContextList()
        {
            // Returns a new list of the keys, so callers changing it do not touch the map.
            return m_contextList.Keys.ToArray().ToList<string>();
        }

        public ICommContext GetSavedContext(string context)
        {
            // An unknown name throws KeyNotFoundException; getSelectedContext does the same until
            // UpdateCurrentContext has run.
            return m_contextList[context];
        }
        public Dictionary<string, ICommContext> GetSavedContextMap()
        {
            return m_contextList;
        }
        ICommContext getSelectedContext()
        {
            return m_contextList["Current"];
        }

        void saveContext()
        {
            ICommContext context = getSelectedContext();
        }

        #region Layout Functions

        public override void DoLayout()
        {
            base.DoLayout();
        }

        #endregion
    }
}

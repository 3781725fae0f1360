using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Specs;
using System.Collections.Generic;
using System.ComponentModel;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    /// <summary>
    /// Provides a class to display a docked panel of type DockableContributor.
    /// </summary>
    public class DockableDocumentViewSpec : PanelViewSpec, IDockableDocumentViewSpec
    {
        private DockedPosition m_dockedState;
        private DockableAreas m_availableAreas;
        private int m_undockedLeftPosition;
        private int m_undockedTopPosition;
        private int m_undockedWidth;
        private int m_undockedHeight;
        private string m_undockedScreenId;
        private bool m_isAutoHideStrip = false;

        #region IDockableContributor Members
        /// <summary>
        /// Gets or sets the dockedstate.
        /// </summary>
        [StateProperty(Base.FieldTypes.Text)]
        public DockedPosition DockedState
        {
            get { return m_dockedState; }
            set { m_dockedState = value; }
        }
    
        /// <summary>
        /// Gets or sets the availableareas.
        /// </summary>
        [StateProperty(Base.FieldTypes.Text)]
        public DockableAreas AvailableAreas
        {
            get { return m_availableAreas; }
            set { m_availableAreas = value; }
        }
    
        /// <summary>
        /// Gets or sets the undockedleftposition.
        /// </summary>
        [StateProperty(Base.FieldTypes.Integer)]
        public int UndockedLeftPosition
        {
            get { return m_undockedLeftPosition; }
            set { m_undockedLeftPosition = value; }
        }
    
        /// <summary>
        /// Gets or sets the undockedtopposition.
        /// </summary>
        [StateProperty(Base.FieldTypes.Integer)]
        public int UndockedTopPosition
        {
            get { return m_undockedTopPosition; }
            set { m_undockedTopPosition = value; }
        }
    
        /// <summary>
        /// Gets or sets the undockedwidth.
        /// </summary>
        [StateProperty(Base.FieldTypes.Integer)]
        public int UndockedWidth
        {
            get { return m_undockedWidth; }
            set { m_undockedWidth = value; }
        }

        /// <summary>
        /// Gets or sets the undockedheight.
        /// </summary>
        [StateProperty(Base.FieldTypes.Integer)]
        public int UndockedHeight
        {
            get { return m_undockedHeight; }
            set { m_undockedHeight = value; }
        }


        /// <summary>
        /// Gets or sets the undockedscreen Id.
        /// </summary>
        [StateProperty(Base.FieldTypes.Text)]
        public string UndockedScreenId
        {
            get { return m_undockedScreenId; }
            set { m_undockedScreenId = value; }
        }
    
        private DockedPinnedState m_pinnedState;
        /// <summary>
        /// Gets or sets the PinnedState.
        /// </summary>
        [StateProperty(Base.FieldTypes.Text)]
        public DockedPinnedState PinnedState
        {
            get { return m_pinnedState; }
            set { m_pinnedState = value; }
        }

        private bool m_showTabsOnBottom;
        /// <summary>
        /// If true, display tabs control on bottom of the dock.
        /// </summary>
        [StateProperty(Base.FieldTypes.Boolean)]
        public bool ShowTabsOnBottom
        {
            get { return m_showTabsOnBottom; }
            set { m_showTabsOnBottom = value; }
        }

        private int m_dockedLengthFromEdge;
        /// <summary>
        /// Provides for length of the panel from the screen edge when docked.
        /// </summary>
        [StateProperty(Base.FieldTypes.Integer)]
        public int DockedLengthFromEdge
        {
            get { return m_dockedLengthFromEdge; }
            set { m_dockedLengthFromEdge = value; }
        }

        private int m_autoHideStripLengthFromEdge;
        /// <summary>
        /// Provides for the auto hide bar length from edge.
        /// </summary>
        [StateProperty(Base.FieldTypes.Integer)]
        public int AutoHideStripLengthFromEdge
        {
            get { return m_autoHideStripLengthFromEdge; }
            set { m_autoHideStripLengthFromEdge = value; }
        }
        #endregion

        /// <summary>
        /// Provides a constructor.
        /// </summary>
        public DockableDocumentViewSpec()
        {
            Dock = AlignmentTypes.None;

            // Default settings
            m_type = ControlTypes.DockableDocument;
            // Defaults give a document docked on the right, unpinned and minimized, with no
            // dockable areas allowed until state says otherwise.
            m_dockedState = DockedPosition.DockRight;
            m_pinnedState = DockedPinnedState.UnPinnedMinimized;
            m_availableAreas = DockableAreas.None;
            // Floating window defaults: a 500 by 500 window placed 100 pixels from the left and
            // the top.
            m_undockedLeftPosition = 100;
            m_undockedTopPosition = 100;
            m_undockedWidth = 500;
            m_undockedHeight = 500;
            // Docked documents take 400 pixels from the screen edge, and the auto hide strip takes
            // 20.
            m_dockedLengthFromEdge = 400;
            m_showTabsOnBottom = true;

            m_autoHideStripLengthFromEdge = 20;
            // This field is set here, but no shown member reads it.
            m_isAutoHideStrip = true;

            // Sets the base panel width to match the 500 pixel undocked width.
            Width = 500;
        }

        #region DockableContributor Members
        /// <summary>
        /// Publishes FireDockDocument().
        /// </summary>
        /// <param name="fireEvent">Specify true to fire event.</param>
        public virtual void FireDockDocument(bool fireEvent)
        {
            // The current selection and its index are sent only when the proxy has one, so
            // receivers must allow those keys to be missing.
            Dictionary<string, object> extraData = new Dictionary<string, object>();
            if (ControlProxy.HasSelected)
            {
                extraData["Selected"] = ControlProxy.Selected;
                extraData["SelectedIndex"] = ControlProxy.SelectedIndex;
            }
            // DockingDocument carries this GUID; the container's DockDocument handler looks the
            // spec up by this value.
            extraData["DockingDocument"] = GUID;
            // The target is the Editor.DockDocument data item that a DockableContainerViewSpec
            // registers with its own GUID in InitializeSpec.
            string target = buildTarget("Editor.DockDocument", CurrentContext);
            CommandEventArgs arg = new CommandEventArgs("DockDocument", target, CurrentContext, extraData, "", CommandMode.Targeted);
            FireEvent(arg, fireEvent);
        }
    
        /// <summary>
        /// Like FireDockDocument, but it asks the editor to select this document and identifies it
        /// by DataPath rather than GUID.
        /// </summary>
        public virtual void FireSelectDockedDocument(bool fireEvent)
        {
            Dictionary<string, object> extraData = new Dictionary<string, object>();
            if (ControlProxy.HasSelected)
            {
                extraData["Selected"] = ControlProxy.Selected;
                extraData["SelectedIndex"] = ControlProxy.SelectedIndex;
            }
           
            extraData["SelectedDocument"] = DataPath;
            string target = buildTarget("Editor.SelectDocument", CurrentContext);
            CommandEventArgs arg = new CommandEventArgs("SelectDocument", target, CurrentContext, extraData, "", CommandMode.Targeted);
            FireEvent(arg, fireEvent);
        }
        #endregion

        #region NodeViewSpec overrides
        /// <summary>
        /// Provides for refresh of values.
        /// </summary>
        /// <param name="context">the context</param>
        /// <param name="recurse">Specify whether to recurse.</param>
        public override void RefreshValues(ICommContext context, bool recurse)
        {
            base.RefreshValues(context, recurse);
        }

        public override void CloseOut(ICommContext context)
        {
            base.CloseOut(context);            
        }
        #endregion

    }
}

using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using Welvoro.Comm.Base;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Context;




namespace Welvoro.Comm.Gui.ViewSpecs
{
    public class MessageItemViewSpec : StandardFormViewSpec
    {
        #region Public Properties

        [Welvoro.Comm.Base.StateProperty(Welvoro.Comm.Base.FieldTypes.Integer)]
        [System.ComponentModel.Category("NodeViewSpec")]
        [System.ComponentModel.Description("")]
        public virtual int MaxMessagesToDisplay
        {
            get { return m_maxMessagesToDisplay; }
            set
            {
                m_maxMessagesToDisplay = value;
            }
        }

        [Welvoro.Comm.Base.StateProperty(Welvoro.Comm.Base.FieldTypes.Integer)]
        [System.ComponentModel.Category("NodeViewSpec")]
        [System.ComponentModel.Description("")]
        public virtual int CurrentNumberOfMessagesViewed
        {
            get { return m_currentNumberOfMessagesViewed; }
            set
            {
                m_currentNumberOfMessagesViewed = value;
            }
        }

        #endregion Public Properties

        #region Public Constructors

        public MessageItemViewSpec()
        {
            IsResizable = true;
            ShowInTaskbar = true;
            IsModal = false;
            IsTopMost = false;

            m_viewingItems = new List<string>();
            m_labels = new Dictionary<string, List<LabelViewSpec>>();
            m_itemTabMap = new Dictionary<IMessageComm, TabViewSpec>();
            m_htmlView = new Dictionary<string, StringViewSpec>();
            m_itemGuidTabMap = new Dictionary<string, TabViewSpec>();
            m_tabIdTabMap = new Dictionary<string, TabViewSpec>();
            m_tabToitemTabMap = new Dictionary<TabViewSpec, string>();
        }
        #endregion Public Constructors

        #region Public Methods

        public override bool CanAddObject(ICommBase itemComm)
        {
            return (itemComm.Name == "MessageViewScript") || base.CanAddObject(itemComm);
        }

        public virtual bool IsFull(ICommContext context)
        {
            return (CurrentNumberOfMessagesViewed >= MaxMessagesToDisplay);
        }

        #endregion Public Methods

        //-----------------------------------------------------------------------

        #region Protected Methods

        protected override void buildSpec(ICommContext context)
        {
            base.buildSpec(context);

            if (m_tabs == null)
            {
                createTabs(context);
                addNewTab(context);
            }
        }


        public override void FireDialogButtonPressed(string label, bool fireEvent)
        {
            if (label == "Done")
            {
                m_currentNumberOfMessagesViewed = 0;
                m_viewingItems.Clear();
                m_labels.Clear();
                m_itemTabMap.Clear();
                m_htmlView.Clear();
                m_itemGuidTabMap.Clear();
                m_tabIdTabMap.Clear();
                m_tabToitemTabMap.Clear();
                m_tabs.RemoveFromParent();
                m_tabs.PrepareForCloseOut(CurrentContext);
                m_tabs.CloseOut(CurrentContext);
                m_tabs = null;
                ControlProxy = null;
                
                ClearAll();

            }

            
            base.FireDialogButtonPressed(label, fireEvent);
        }

        protected virtual void createTabs(ICommContext context)
        {
            m_tabs = new TabsViewSpec();
            m_tabs.Name = "Messages";
            Add(m_tabs);
            m_tabs.Height = -1;
            m_tabs.Dock = AlignmentTypes.DockFill;
            m_tabs.TabsStyle = TabDisplayStyles.VS2010;
            m_tabs.IsRightToLeft = true;
            m_tabs.UsePreferenceStyle = false;
            m_tabs.UseSimple = false;
        }

        protected IViewSpec addNewTab(ICommContext context)
        {
            TabViewSpec newTab = null;

            if (string.IsNullOrEmpty(m_uninitializedTab))
            {
                if (m_tabs == null)
                {
                    createTabs(context);
                    m_tabs.RedoAll(context, false);
                }
                newTab = new TabViewSpec();
                newTab.Name = "Message";
                newTab.Label = "Message";
                m_tabs.Add(newTab);
                m_labels[newTab.GUID] = new List<LabelViewSpec>();

                GridLayoutViewSpec gl = new GridLayoutViewSpec();
                gl.Name = "TableLayout";
                gl.ReapplyAutosizeOnLayout = true;
                gl.NumCols = 3;
                gl.NumRows = 2;
                newTab.Add(gl);

                ColumnViewSpec col = new ColumnViewSpec();
                col.Name = "Key";
                col.ColumnType = ColumnSizeType.Percent;
                col.ColumnSize = 33.4f;
                gl.Add(col);

                ColumnViewSpec col2 = new ColumnViewSpec();
                col2.Name = "Date";
                col2.ColumnType = ColumnSizeType.Percent;
                col2.ColumnSize = 33.3f;
                col2.DataType = FieldTypes.Date;
                gl.Add(col2);

                ColumnViewSpec col3 = new ColumnViewSpec();
                col3.Name = "Message";
                col3.ColumnType = ColumnSizeType.Percent;
                col3.ColumnSize = 33.3f;
                gl.Add(col3);

                RowViewSpec row1 = new RowViewSpec();
                row1.Name = "Row1";
                row1.RowType = RowSizeType.Absolute;
                row1.RowSize = 30;
                gl.Add(row1);

                RowViewSpec row2 = new RowViewSpec();
                row2.Name = "Row2";
                row2.RowType = RowSizeType.AutoSize;
                row2.RowSize = 100f;
                gl.Add(row2);

                LabelViewSpec typeLabel = new LabelViewSpec();
                typeLabel.Name = "TypeLabel";
                typeLabel.Label = "Type: {0}";
                typeLabel.DataPath = "Key";
                typeLabel.BuddyId = GUID;
                m_labels[newTab.GUID].Add(typeLabel);

                GridCellViewSpec cell = new GridCellViewSpec();
                cell.Name = "CellInfo";
                cell.Row = 0;
                cell.Column = 0;
                typeLabel.Add(cell);
                gl.Add(typeLabel);

                LabelViewSpec dateLabel = new LabelViewSpec();
                dateLabel.Name = "DateLabel";
                dateLabel.Label = "Date: {0}";
                dateLabel.DataPath = "EventDate";
                dateLabel.BuddyId = GUID;
                m_labels[newTab.GUID].Add(dateLabel);

                GridCellViewSpec cell2 = new GridCellViewSpec();
                cell2.Name = "CellInfo";
                cell2.Row = 0;
                cell2.Column = 1;
                dateLabel.Add(cell2);
                gl.Add(dateLabel);

                LabelViewSpec priorityLabel = new LabelViewSpec();
                priorityLabel.Name = "PriorityLabel";
                priorityLabel.Label = "Priority: {0}";
                priorityLabel.DataPath = "Priority";
                priorityLabel.BuddyId = GUID;
                m_labels[newTab.GUID].Add(priorityLabel);

                GridCellViewSpec cell3 = new GridCellViewSpec();
                cell3.Name = "CellInfo";
                cell3.Row = 0;
                cell3.Column = 2;
                priorityLabel.Add(cell3);
                gl.Add(priorityLabel);

                StringViewSpec html = new StringViewSpec() { DisplayAsRich = true };
                html.Name = "DisplayHTML";
                html.Dock = AlignmentTypes.DockFill;
                m_labels[newTab.GUID].Add(priorityLabel);

                GridCellViewSpec cell4 = new GridCellViewSpec();
                cell4.Name = "CellInfo";
                cell4.Row = 1;
                cell4.Column = 0;
                cell4.ColumnSpan = 3;
                html.Add(cell4);
                m_htmlView[newTab.GUID] = html;
                gl.Add(html);

                m_uninitializedTab = newTab.GUID;

                m_tabIdTabMap[newTab.GUID] = newTab;
                m_tabToitemTabMap[newTab] = newTab.GUID;
            }
            return newTab;

        }
        #region BaseMethodOverrides

        /// <summary>
        /// Intialize - Called after 'Build', assumme we are inside transaction and application is not 'building', recurse if told
        /// </summary>
        /// <param name="context"></param>
        /// <param name="recurse"></param>
        public override void InitializeSpec(ICommContext context, bool recurse)
        {
            base.InitializeSpec(context, recurse);
            addScript(context);
        }

        protected void addScript(ICommContext context)
        {
            if(!Contains("MessageViewScript"))
            {
                TemplateComm tc = new TemplateComm();
                tc.Name = "MessageViewScript";
                Add(tc);
            }
        }
        /// <summary>
        /// RefreshValues- Called during create and when data is updated, should trigger pushing state on screen.
        /// </summary>
        /// <param name="context"></param>
        /// <param name="recurse"></param>
        public override void RefreshValues(ICommContext context, bool recurse)
        {
            base.RefreshValues(context, recurse);
            if (Contains("MessageViewScript") && !string.IsNullOrEmpty(BuddyId))
            {
                var msg = SearchManager.Instance.GetGuidById<IMessageComm>(BuddyId, context);
                context.AddObjectItem("CurrentMessage", msg);
                if(!string.IsNullOrEmpty(m_uninitializedTab))
                {
                    var tab = m_uninitializedTab;
                    m_itemTabMap[msg] = m_tabIdTabMap[tab];
                    m_uninitializedTab = "";
                    var id = m_lastMessage = BuddyId;
                    
                    BuddyId = "";
                    m_itemGuidTabMap[id] = m_tabIdTabMap[tab];
                    var guidColStr = MessageHtml.Render((TemplateComm)(object)this["MessageViewScript"], msg, context);
                    m_htmlView[tab].ProxyValue = guidColStr;
                    if (m_labels[tab] != null)
                    {
                        foreach (var l in m_labels[tab])
                        {
                            l.LabelData = (string)msg.GetPropertyOrAtomValue(l.DataPath, true);
                            l.RefreshValues(context, true);
                        }
                    }
                    var messageName = msg.Name;
                    m_tabIdTabMap[tab].Label = messageName;
                    m_tabIdTabMap[tab].Name = messageName;
                    m_tabs.RefreshValues(context, true);
                    m_tabs.PerformLayout(context, true);
                    // The message just given comes to the front, over those shown before.
                    m_tabIdTabMap[tab].Activate(context, false);
                }
            }
            UpdateCurrentTitle(context);
        }

 
        protected override bool activate(ICommContext context)
        {
            if(ControlProxy == null)
            {
                BuildSpec(context, true);
                InitializeSpec(context, true);
                UpdateSpec(context, true);
                Rebuild(context, true);
                InitializeControl(context, true);
                Reset(context, true);
                RefreshValues(context, true);

                base.activate(context);
            }
            else
            {
                var newTab = addNewTab(context);
                newTab.BuildSpec(context, true);
                newTab.InitializeSpec(context, true);
                newTab.UpdateSpec(context, true);
                newTab.Rebuild(context, true);
                newTab.InitializeControl(context, true);
                m_tabs.Reset(context, true);
                RefreshValues(context, true);

                base.activate(context);
            }

            
            m_currentNumberOfMessagesViewed++;
            return true;
        }
        #endregion BaseMethodOverrides

        #endregion Protected Methods

        #region Private Fields

        private Dictionary<string, StringViewSpec> m_htmlView;
        private Dictionary<string, List<LabelViewSpec>> m_labels;
        private TabsViewSpec m_tabs;
        private List<string> m_viewingItems;
        private Dictionary<IMessageComm, TabViewSpec> m_itemTabMap;
        private Dictionary<string, TabViewSpec> m_itemGuidTabMap;
        private Dictionary<string, TabViewSpec> m_tabIdTabMap;
        private Dictionary<TabViewSpec, string> m_tabToitemTabMap;
        private int m_currentNumberOfMessagesViewed;
        private string m_uninitializedTab;
        private string m_lastMessage = "";
        private int m_maxMessagesToDisplay = 10;
        #endregion Private Fields

        #region Private Methods
        #endregion Private Methods
    }


   
}

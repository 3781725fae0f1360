using System;
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Context;




namespace Welvoro.Comm.Gui.ViewSpecs
{
    public class MessageTableViewSpec : TableViewSpec
    {
        #region Public Properties

        [Welvoro.Comm.Base.StateProperty(Welvoro.Comm.Base.FieldTypes.Integer)]
        [System.ComponentModel.Category("MessageTableViewSpec")]
        [System.ComponentModel.Description("If message priority is greater than this, then show in list.")]
        public virtual int PriorityThreashold
        {
            get { return m_priorityThreashold; }
            set
            {
                m_priorityThreashold = value;
            }
        }
        #endregion Public Properties

        #region Public Constructors

        public MessageTableViewSpec() 
        {
            WantType = "IMessageComm";
            HandleAutoContext = true;
        }
        #endregion Public Constructors

        #region Public Methods

        public override List<ICommBase> GetData(ICommContext context)
        {
            List<ICommBase> comms = base.GetData(context);
            List<ICommBase> retval = new List<ICommBase>();
            foreach(IMessageComm msg in comms)
            {
                if(msg.Priority >= PriorityThreashold)
                {
                    retval.Add(msg);
                }
            }
            return retval;
        }
        #endregion Public Methods

        //-----------------------------------------------------------------------

        #region Protected Methods

        protected override void buildSpec(ICommContext context)
        {
            CanSort = true;
            if(string.IsNullOrEmpty(DataPath) || DataPath == "/")
            {
                DataPath = "$(CurrentApplication)/Messages";
            }
            ColumnViewSpec col = new ColumnViewSpec();
            col.Name = "GUID";
            col.Label = "ID";
            col.Visible = false;
            col.ColumnType = ColumnSizeType.AutoSize;
            col.ColumnSize = 0.0f;
            Add(col);


            ColumnViewSpec col2 = new ColumnViewSpec();
            col2.Name = "Key";
            col2.Label = "Type";
            col2.ColumnType = ColumnSizeType.Absolute;
            Add(col2);

            ColumnViewSpec col3 = new ColumnViewSpec();
            col3.Name = "EventDate";
            col3.Label = "Date";
            col3.DataType = FieldTypes.Date;
            col3.ColumnType = ColumnSizeType.Absolute;
            Add(col3);

            m_msgCol = new ColumnViewSpec();
            m_msgCol.Name = "Message";
            m_msgCol.Label = "Message";
            m_msgCol.ColumnType = ColumnSizeType.Absolute;
            m_msgCol.ColumnSize = 100;
            m_msgCol.MaxWidth = 300;
            Add(m_msgCol);
            base.buildSpec(context);
        }

        protected override void initializeSpec(ICommContext context)
        {
            base.initializeSpec(context);
            context.CurrentApplication.GetDataSystem(context).AddDataItem("MessageAdded", "MessageList", GUID, context);
        }
        public override void Rebuild(ICommContext context, bool recurse)
        {
            base.Rebuild(context, recurse);
        }

        protected override void refreshValues(ICommContext context)
        {

            base.refreshValues(context);

        }

        #endregion Protected Methods

        #region Private Fields

        private ColumnViewSpec m_msgCol;
        protected int m_priorityThreashold = 5;
        #endregion Private Fields

        #region Private Methods
        #endregion Private Methods

        #region Public Methods

        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            if (EventHandlingDepth > 5)
                return;
            if (args.CommandName == "DoubleClicked" && sender == this)
            {
                if (!string.IsNullOrEmpty(BuddyId) && !string.IsNullOrEmpty(SelectedId))
                {
                    var msgViewer = SearchManager.Instance.GetGuidById<IViewSpec>(BuddyId, args.Context);
                    if(msgViewer is MessageItemViewSpec && !(msgViewer as MessageItemViewSpec).IsFull(args.Context))
                    {
                        msgViewer.BuddyId = SelectedId;
                        msgViewer.Activate(args.Context, false);
                        msgViewer.RefreshValues(args.Context, true);
                        msgViewer.PerformLayout(args.Context, true);
                    }
                }
            }
            else if (args.CommandName == "MessageAdded")
            {
                IMessageComm msg = PathComm.FindObject((string)args.Data["MessageId"], args.Context) as IMessageComm;
                SelectedId = msg.GUID;
                RefreshValues(args.Context, false);
				if (msg.Priority >= 8)
	            {
					var msgViewer = SearchManager.Instance.GetGuidById<IViewSpec>(BuddyId, args.Context);
		            if(msgViewer is MessageItemViewSpec && !(msgViewer as MessageItemViewSpec).IsFull(args.Context))
		            {
		                msgViewer.BuddyId = msg.GUID;
                        msgViewer.SuspendGuiUpdates(true, args.Context);
		                msgViewer.Activate(args.Context, false);
		                msgViewer.RefreshValues(args.Context, true);
                        msgViewer.ResumeGuiUpdates(true, args.Context);
		                msg.IsRead = true;
                        msgViewer.PerformLayout(args.Context, true);
		            }
				}
            }
			else if(args.CommandName == "ObjectRemoved" && (string)args.Data["RemovedObjectType"] == "MessageComm")
			{
                RefreshValues(args.Context, true);
			}
            else if (HandleAutoContext && args.CommandName == "MouseAction" && sender == this && (MouseActions)args.Data["MouseType"] == MouseActions.RightRelease)
            {
                if (!string.IsNullOrEmpty(DataPath))
                {
                    int mouseX = (int)args.Data["MouseX"];
                    int mouseY = (int)args.Data["MouseY"];
                    List<int> intList = new List<int>();

                    intList.Add(mouseX);
                    intList.Add(mouseY);
                    FireShowObjectTasks(this, SelectedId, new CBPair<double, double>((int)args.Data["ScreenMouseX"], (int)args.Data["ScreenMouseY"]), true);
                }
            }
            else
            {
                base.HandleCommandEvent(sender, args);
            }
        }

        [LaunchableMethod("MessageTable")]
        public void DisplayUnreadErrors(ICommContext context)
        {
            foreach (IMessageComm comm in GetData(context))
            {
                if (comm.Priority >= 8 && comm.IsRead == false && (comm.Key == MessageKey.InternalError || comm.Key == MessageKey.SevereError || comm.Key == MessageKey.Error))
                {
                    var monitorComm = SearchManager.Instance.GetGuidById<IViewSpec>(BuddyId, context);
                    if (monitorComm is MessageItemViewSpec && !(monitorComm as MessageItemViewSpec).IsFull(context))
                    {
                        monitorComm.BuddyId = comm.GUID;
                        monitorComm.Activate(context, false);
                        monitorComm.RefreshValues(context, true);
                        monitorComm.PerformLayout(context, true);
                        comm.IsRead = true;
                    }
                }
            }
        }

        [LaunchableMethod("MessageTable")]
        public void DisplayUnreadMessages(ICommContext context)
        {
            foreach (IMessageComm comm in GetData(context))
            {
                if (comm.Priority >= 8 && comm.IsRead == false)
                {
                    var monitorComm = SearchManager.Instance.GetGuidById<IViewSpec>(BuddyId, context);
                    if (monitorComm is MessageItemViewSpec && !(monitorComm as MessageItemViewSpec).IsFull(context))
                    {
                        monitorComm.BuddyId = comm.GUID;
                        monitorComm.Activate(context, false);
                        monitorComm.RefreshValues(context, true);
                        monitorComm.PerformLayout(context, true);
                        comm.IsRead = true;
                    }
                }
            }
        }

        [LaunchableMethod("MessageTable")]
        public void MarkAllMessagesAsRead(ICommContext context)
        {
            foreach (IMessageComm comm in GetData(context))
            {
                if (comm.IsRead == false)
                {
                    comm.IsRead = true;
                }
                comm.Priority = 0;
            }
            this.RefreshValues(context, true);
            MessageLibrary mlib = context.CurrentApplication.GetMessageLibrary();
            mlib.SaveItems(context);
            mlib.ClearAll();
        }

        [LaunchableMethod("MessageTable")]
        public void DisplayUnreadNotices(ICommContext context)
        {
            foreach (IMessageComm comm in GetData(context))
            {
                if (comm.Priority >= 8 && comm.IsRead == false && comm.Key != MessageKey.InternalError && comm.Key != MessageKey.Journal)
                {
                    var monitorComm = SearchManager.Instance.GetGuidById<IViewSpec>(BuddyId, context);
                    if (monitorComm is MessageItemViewSpec && !(monitorComm as MessageItemViewSpec).IsFull(context))
                    {
                        monitorComm.BuddyId = comm.GUID;
                        monitorComm.Activate(context, false);
                        monitorComm.RefreshValues(context, true);
                        monitorComm.PerformLayout(context, true);
                        comm.IsRead = true;
                    }
                }
            }
        }

        [LaunchableMethod("MessageTable")]
        public void DisplayMessage(IMessageComm item, ICommContext context)
        {
            var monitorComm = SearchManager.Instance.GetGuidById<IViewSpec>(BuddyId, context);
            if(!(monitorComm is MessageItemViewSpec) || (monitorComm as MessageItemViewSpec).CurrentNumberOfMessagesViewed <= (monitorComm as MessageItemViewSpec).MaxMessagesToDisplay )
            {
                monitorComm.BuddyId = item.GUID;
                monitorComm.Activate(context, false);
                monitorComm.RefreshValues(context, true);
                monitorComm.PerformLayout(context, true);
                item.IsRead = true;
            }
            
        }

        #endregion Public Methods

        public override void FireSelected(bool fireEvent)
        {
            base.FireSelected(fireEvent);
        }
    }
}

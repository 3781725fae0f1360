/*
 * A non-modal, topmost message window built as a tab container holding one "Message" tab. Each tab
 * holds a 3×2 grid: three labels bound to Key, EventDate and Priority across the top row, and a
 * rich text view across the second row. The first activation runs the full build pipeline, and
 * buildSpec creates the container and the first tab. Later activations call addNewTab, which
 * builds nothing while a tab's GUID is recorded in m_uninitializedTab. Pressing "Done" clears that
 * GUID and every per-tab dictionary, then closes the container, so the next build starts from
 * scratch.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.ComponentModel;

using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Commands;

using Welvoro.Comm.Graphics.Interfaces;

using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;

using Welvoro.Comm.Specs;





namespace Welvoro.CoolSim.Specs
{
 public class CommandsListViewSpec : StandardFormViewSpec
    {

        /// <summary>
        /// Rich text view of each tab, keyed by the tab's GUID; filled in addNewTab and cleared on
        /// "Done".
        /// </summary>
        private Dictionary<string, StringViewSpec> m_htmlView;
        /// <summary>
        /// Labels registered for each tab, keyed by the tab's GUID; the list is created before any
        /// label is added to it.
        /// </summary>
        private Dictionary<string, List<LabelViewSpec>> m_labels;
        private TabsViewSpec m_tabs;
        private List<string> m_viewingItems;

        private Dictionary<string, TabViewSpec> m_itemGuidTabMap;
        /// <summary>
        /// Tab GUID to tab, with the reverse map below; addNewTab fills both for every tab it
        /// builds.
        /// </summary>
        private Dictionary<string, TabViewSpec> m_tabIdTabMap;
        private Dictionary<TabViewSpec, string> m_tabToitemTabMap;



        private string m_lastMessage = "";

        private int m_currentNumberOfMessagesViewed;
        private int m_maxMessagesToDisplay = 10;
 
        private string m_pathParents;
        private string m_parentsSelectionScript;
        private string m_filterItemScript;

        private string m_columnNames;
        private string m_uninitializedTab;

        private bool m_buildTab;


        private string m_parentSearchPaths;
        private string m_parentSearchFilterScript;

        private string m_itemFilterScript;
        private string m_itemFilterType;


        [Category("Command Listing")]
        [Description(".")]
        [StatePropertyAttribute(FieldTypes.Text)]
        public string ColumnFieldNames
        {
            get { return m_columnNames; }
            set { m_columnNames = value; }
        }

        [StatePropertyAttribute(FieldTypes.Boolean)]
        [Category("Command Listing")]
        [Description(".")]
        public virtual bool ShowBuildTab
        {
            get { return m_buildTab; }
            set { m_buildTab = value; }
        }

        [Category("Command Listing")]
        [Description("")]
        [StatePropertyAttribute(FieldTypes.Text)]
        public virtual string ParentSearchPaths
        {
            get { return m_parentSearchPaths; }
            set { m_parentSearchPaths = value; }
        }

        [Category("Command Listing")]
        [Description("")]
        [StatePropertyAttribute(FieldTypes.Text)]
        public virtual string ParentSearchFilterScript
        {
            get { return m_parentSearchFilterScript; }
            set { m_parentSearchFilterScript = value; }
        }

        [Category("Command Listing")]
        [Description("")]
        [StatePropertyAttribute(FieldTypes.Text)]
        public virtual string ItemFilterScript
        {
            get { return m_itemFilterScript; }
            set { m_itemFilterScript = value; }
        }

        [Category("Command Listing")]
        [Description("")]
        [StatePropertyAttribute(FieldTypes.Text)]
        public virtual string ItemFilterType
        {
            get { return m_itemFilterType; }
            set { m_itemFilterType = value; }
        }

        /// <summary>
        /// The collections are created here rather than lazily, so the Clear calls in the "Done"
        /// handler always have an object to work on.
        /// </summary>
        public CommandsListViewSpec()
        {
            IsResizable = true;
            ShowInTaskbar = true;
            IsModal = false;
            IsTopMost = true;

            m_viewingItems = new List<string>();
            m_labels = new Dictionary<string, List<LabelViewSpec>>();
            m_htmlView = new Dictionary<string, StringViewSpec>();

            m_itemGuidTabMap = new Dictionary<string, TabViewSpec>();
            m_tabIdTabMap = new Dictionary<string, TabViewSpec>();
            m_tabToitemTabMap = new Dictionary<TabViewSpec, string>();


            FormButtonType = StandardFormButtonType.OKOnly;
            FormSizeType = StandardFormSizeType.Medium;
        }


        /// <summary>
        /// Ignores the context and returns a fresh empty list on each call; being virtual, a
        /// subclass can supply real parents.
        /// </summary>
        public virtual List<IContainerComm> GetParentList(ICommContext contexd)
        {
            List<IContainerComm> parents = new List<IContainerComm>();

            return parents;

        }
        
        /// <summary>
        /// The base build runs first so the form itself exists before the tab container is added to
        /// it. The null check keeps repeated builds from adding a second container; once "Done"
        /// sets m_tabs to null, the next build recreates the container and its first tab.
        /// </summary>
        protected override void buildSpec(ICommContext context)
        {


            base.buildSpec(context);


            if (m_tabs == null)
            {
                createTabs(context);
                addNewTab(context);
            }
        }

        /// <summary>
        /// On "Done" all per-tab state is reset before the base handler runs. Clearing
        /// m_uninitializedTab lets addNewTab build again, and nulling m_tabs lets buildSpec and
        /// addNewTab recreate the container.
        /// </summary>
        public override void FireDialogButtonPressed(string label, bool fireEvent)
        {
            if (label == "Done")
            {
               
               
                m_currentNumberOfMessagesViewed = 0;
                m_viewingItems.Clear();
               
                m_labels.Clear();
                m_htmlView.Clear();
                m_itemGuidTabMap.Clear();
                m_tabIdTabMap.Clear();
               m_tabToitemTabMap.Clear();
                m_uninitializedTab = null;

                // PrepareForCloseOut is called before CloseOut, and the field is dropped only
                // after both have run.
                m_tabs.PrepareForCloseOut(CurrentContext);
                m_tabs.CloseOut(CurrentContext);
                m_tabs = null;

            }


          


            base.FireDialogButtonPressed(label, fireEvent);
        }


        /// <summary>
        /// The container takes the form's label as its name and is added as a child of the form
        /// before it is styled.
        /// </summary>
        protected virtual void createTabs(ICommContext context)
        {

            m_tabs = new TabsViewSpec();
            m_tabs.Name = this.Label;
            this.Add(m_tabs);

            m_tabs.Height = -1;
          
            m_tabs.TabsStyle = TabDisplayStyles.Default;
            m_tabs.IsRightToLeft = true;
            m_tabs.UsePreferenceStyle = false;
            m_tabs.UseSimple = false;

            bool buildTab = ShowBuildTab;

        }

        /// <summary>
        /// Returns the tab it built, or null when a tab is already recorded; activate relies on the
        /// null to skip the per-tab setup steps.
        /// </summary>
        protected IViewSpec addNewTab(ICommContext context)
        {



            TabViewSpec spec = null;

            // A tab is built only while m_uninitializedTab is empty. Line 349 sets it to the new
            // tab's GUID, so every later call until "Done" skips the block and returns null.
            if (string.IsNullOrEmpty(m_uninitializedTab))
            {
    
                // The container is missing here when a live window is activated again after
                // "Done". It is recreated and redone before a tab is added to it.
                if (m_tabs == null)
                {
                    createTabs(context);
                    m_tabs.RedoAll(context, false);

                }



                spec = new TabViewSpec();
                spec.Name = "Message";
                spec.Label = "Message";
                m_tabs.Add(spec);

                m_labels[spec.GUID] = new List<LabelViewSpec>();


                // Three percent columns of 33.4 + 33.3 + 33.3 add up to exactly 100, so the grid
                // fills the tab's width with nothing left over.
                GridLayoutViewSpec table = new GridLayoutViewSpec();
                table.Name = "TableLayout";
                table.ReapplyAutosizeOnLayout = true;
                table.NumCols = 3;
                table.NumRows = 2;

                spec.Add(table);


                ColumnViewSpec col = new ColumnViewSpec();
                col.Name = "Key";
                col.ColumnType = ColumnSizeType.Percent;
                col.ColumnSize = 33.4F;
                table.Add(col);

                col = new ColumnViewSpec();
                col.Name = "Date";
                col.ColumnType = ColumnSizeType.Percent;
                col.ColumnSize = 33.3F;
                col.DataType = FieldTypes.Date;            
                table.Add(col);

                col = new ColumnViewSpec();
                col.Name = "Message";
                col.ColumnType = ColumnSizeType.Percent;
                col.ColumnSize = 33.3F;           
                table.Add(col);

                // The header row is fixed at 30 units high, and the 100 percent second row takes
                // whatever height remains for the rich view.
                RowViewSpec row = new RowViewSpec();
                row.Name = "Row1";
                row.RowType = RowSizeType.Absolute;
                row.RowSize = 30;
                table.Add(row);


                row = new RowViewSpec();
                row.Name = "Row2";
                row.RowType = RowSizeType.Percent;
                row.RowSize = 100;
                table.Add(row);

                // Each label carries a text template with {0} and a data path, and its BuddyId is
                // set to this form's GUID. That is the same GUID HandleCommandEvent checks to
                // accept button events.
                LabelViewSpec label = new LabelViewSpec();
                label.Name = "TypeLabel";
                label.Label = "Type: {0}";
                label.DataPath = "Key";
                label.BuddyId = GUID;
                m_labels[spec.GUID].Add(label);

                // The grid cell is added to the label itself, so it decides where the label sits:
                // row 0, column 0. The other two labels use columns 1 and 2.
                GridCellViewSpec cell = new GridCellViewSpec();
                cell.Name = "CellInfo";
                cell.Row = 0;
                cell.Column = 0;
                label.Add(cell);
                table.Add(label);


                label = new LabelViewSpec();
                label.Name = "DateLabel";
                label.Label = "Date: {0}";
                label.DataPath = "EventDate";
                label.BuddyId = GUID;
                m_labels[spec.GUID].Add(label);


                cell = new GridCellViewSpec();
                cell.Name = "CellInfo";
                cell.Row = 0;
                cell.Column = 1;
                label.Add(cell);
                table.Add(label);

                label = new LabelViewSpec();
                label.Name = "PriorityLabel";
                label.Label = "Priority: {0}";
                label.DataPath = "Priority";
                label.BuddyId = GUID;
                m_labels[spec.GUID].Add(label);

                cell = new GridCellViewSpec();
                cell.Name = "CellInfo";
                cell.Row = 0;
                cell.Column = 2;
                label.Add(cell);
                table.Add(label);

            


                StringViewSpec htmlView = new StringViewSpec();
                htmlView.DisplayAsRich = true;
                htmlView.Name = "DisplayHTML";

            
                m_labels[spec.GUID].Add(label);


                // Row 1, column 0 with a span of 3 places the rich view under all three labels,
                // across the full width of the stretching row.
                cell = new GridCellViewSpec();
                cell.Name = "CellInfo";
               
                cell.Row = 1;
                cell.Column = 0;
                cell.ColumnSpan = 3;

                htmlView.Add(cell);

                m_htmlView[spec.GUID] = htmlView;


                table.Add(htmlView);
             
                // Recording the GUID here is what makes later addNewTab calls return null until
                // "Done" clears it.
                m_uninitializedTab = spec.GUID;

                m_tabIdTabMap[spec.GUID] = spec;
                m_tabToitemTabMap[spec] = spec.GUID;
             

            }
   


            return spec;
        }

        public override void InitializeSpec(ICommContext context, bool recurse)
        {
            base.InitializeSpec(context, recurse);


            bool found = Contains("MessageViewScript");
        }

        /// <summary>
        /// The tabs are refreshed and laid out only when this form has a buddy and a tab has been
        /// built. The title is updated on every call, including when both are absent.
        /// </summary>
        public override void RefreshValues(ICommContext context,bool recurse)
        {
            base.RefreshValues(context, recurse);


           

            if (!string.IsNullOrEmpty(BuddyId) && !string.IsNullOrEmpty(m_uninitializedTab))
            {
                    m_tabs.RefreshValues(context, true);
                    m_tabs.PerformLayout(context, true);
            }
            UpdateCurrentTitle(context);


        }

        /// <summary>
        /// With no control yet, the whole form goes through Build, Initialize, Update, Rebuild,
        /// InitializeControl, Reset and RefreshValues, in that order, before the base activation.
        /// buildSpec already creates the first tab, so addNewTab is not called on this path.
        /// </summary>
        protected override bool activate(ICommContext context)
        {
            if (ControlProxy == null)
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
                // The window already exists, so only a newly built tab goes through the build
                // steps up to InitializeControl. Reset and RefreshValues then run on the whole
                // container, whether or not a tab was added.
                IViewSpec tab = addNewTab(context);
                if (tab != null)
                {
                    tab.BuildSpec(context, true);
                    tab.InitializeSpec(context, true);
                    tab.UpdateSpec(context, true);
                    tab.Rebuild(context, true);
                    tab.InitializeControl(context, true);
                }
                m_tabs.Reset(context, true);
                m_tabs.RefreshValues(context, true);

                base.activate(context);
            }


            // Returns true on both paths, whatever the base activation returned.
            return (true);
        }

        protected override void refreshValues(ICommContext context)
        {
            base.refreshValues(context);           
        }


        /// <summary>
        /// Only buttons whose BuddyId matches this form's GUID are examined. A "Pressed" event from
        /// a button named "Retrieve" ends here without reaching the base handler, and every other
        /// event is passed to the base.
        /// </summary>
        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            if (sender is ButtonViewSpec && ((ButtonViewSpec)sender).BuddyId == GUID)
            {
                if (args.CommandName == "Pressed")
                {
                    if (sender.Name == "Retrieve")
                    {
                    }
                    else
                    {
                        base.HandleCommandEvent(sender, args);
                       
                    }
                }
                else
                {
                    base.HandleCommandEvent(sender, args);
                    
                }
            }
            else 
            {
                base.HandleCommandEvent(sender, args);
            }
        }

    }
}

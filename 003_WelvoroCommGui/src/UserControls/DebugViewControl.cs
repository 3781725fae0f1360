/*
 * Provides a debugging panel for a communication object tree. It pairs a tree of objects with a
 * property grid and a set of inspection tabs for events, logs, environment variables, units,
 * controls and files. Picking a node in the tree calls treeComm_OnSelectCommHandler, which stores
 * the object in m_selectedComm and then refreshes the property grid, the current context entry,
 * the fields report and, if its tab is showing, the control analyzer. Switching the main tab
 * rebuilds only the data that the newly shown tab needs, so hidden tabs are not refreshed on every
 * selection. Debug areas, the context map and the event table are state held by this control and
 * filled through its public methods.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.IO;
using System.Text;
using System.Windows.Forms;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Gui.Singletons;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Utils;
using System.ComponentModel;
using System.Xml;

namespace Welvoro.Comm.Gui.UserControls {

    public partial class DebugViewControl : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// Backing field for AppComm; null until a host assigns an application, in which case
        /// UpdateCurrentContext falls back to the application manager's current application.
        /// </summary>
        Containers.IApplicationComm m_selectedApplication = null;
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Containers.IApplicationComm AppComm
        {
            get { return m_selectedApplication; }
            // The order matters: the tree control gets the new application first, and only then is
            // the "Current" context entry recomputed, because UpdateCurrentContext may read
            // AppComm.Session when nothing is selected.
            set { m_selectedApplication = value; this.commTreeCtrl1.AppComm = value; UpdateCurrentContext(); }
        }

 
        /// <summary>
        /// The object last picked in the tree; UpdateCurrentContext, RefreshFieldsPanel and the
        /// control analyzer all read it, so it must be set before they run.
        /// </summary>
        ICommBase m_selectedComm = null;

        /// <summary>
        /// One panel per debug area, in creation order, so a panel's index here equals the id
        /// returned by AddDebugArea.
        /// </summary>
        List<Panel> m_panels;

        /// <summary>
        /// Named contexts; the "Current" key is overwritten by UpdateCurrentContext each time the
        /// selection or application changes.
        /// </summary>
        Dictionary<string, ICommContext> m_contextList;

        /// <summary>
        /// Gate for AddEvent; while false, incoming events are dropped rather than added to the
        /// event table.
        /// </summary>
        bool m_isCapturingEvents = false;

        /// <summary>
        /// Mirrors the tree control's choice about showing state appliers, updated by
        /// commTreeCtrl1_ShowAppliers.
        /// </summary>
        bool m_showAppliersState = true;


        // search objects.
        Dictionary<string, ICommBase> m_searchMap = new Dictionary<string, ICommBase>();
        Dictionary<ICommBase, string> m_searchInfo = new Dictionary<ICommBase, string>();

        bool m_isLayoutComplete;
        /// <summary>
        /// Widest label size measured so far by addControl, used to size the first column of a
        /// label grid; reset whenever a grid gets its column styles.
        /// </summary>
        SizeF m_textSize;
        string m_originalValue;
        XmlDocument m_curUnitsDoc;
        TreeNode m_curSelectedUnitsNode;
        Dictionary<string, Control> m_unitsControls;
        TreeNode m_unitsRootNode;
        List<string> m_curQuantities;
        List<IFileGroupingComm> m_fileGroupings;

        private System.ComponentModel.IContainer components;
        private SplitContainer splitContainer1;
        private SplitContainer splitContainer2;
        private CommTreeCtrl commTreeCtrl1;
        private CommPropertyCtrl commPropertyCtrl1;
        private TabControl m_mainTab;
        private TabPage tabPage1;
        private TabPage m_eventsTab;
        private DataSet m_eventData;
        private DataTable m_eventTable;
        private DataColumn dataColumn1;
        private DataColumn dataColumn2;
        private DataColumn dataColumn3;
        private DataColumn dataColumn4;
        private DataGridView m_eventGrid;
        private TabPage m_logTab;
        private Button m_refreshLogBtn;
        private BindingSource m_bindingSource;
        private DataGridViewTextBoxColumn idColDataGridViewTextBoxColumn;
        private DataGridViewTextBoxColumn eventIdDataGridViewTextBoxColumn;
        private DataGridViewTextBoxColumn eventTimeDataGridViewTextBoxColumn;
        private DataGridViewTextBoxColumn eventDataDataGridViewTextBoxColumn;
        private BindingSource eventDataBindingSource;
        private TabPage m_guiTab;
        private TabControl m_debugAreas;
        private ToolStrip toolStrip1;
        private ToolStripButton newToolStripButton;
        private ToolStripSeparator toolStripSeparator;
        private TabPage tabPage6;
        private TextBox m_pathSearchTxt;
        private Label label1;
        private TabControl m_searchResultTabs;
        private Button m_goBtn;
        private Button m_saveSearchBtn;
        private Button m_deleteBtn;
        private TabPage m_environmentTab;
        private DataSet m_preferenceData;
        private Button m_refreshEnvironment;
        private DataSet m_environmentData;
        private DataGridView m_environmentGrid;
        private DataTable m_prefsTable;
        private DataColumn dataColumn5;
        private DataColumn dataColumn6;
        private DataTable EnvironmentVars;
        private BindingSource m_prefBinding;
        private BindingSource prefsBindingSource;
        private BindingSource environmentBindingSource;
        private BindingSource m_environmentBinding;
        private DataColumn dataColumn7;
        private DataColumn dataColumn8;
        private DataSet m_searchData;
        private DataTable SearchTable;
        private DataColumn dataColumn9;
        private DataColumn dataColumn10;
        private DataColumn dataColumn11;
        private DataColumn dataColumn12;
        private TabPage tabPage9;
        private DataColumn Type;
        private DataGridView m_searchGrid;
        private BindingSource searchTableBindingSource;
        private BindingSource m_searchBinding;
        private DataColumn dataColumn13;
        private DataColumn dataColumn14;
        private RichTextBox m_logTextBox;
        private TabPage m_contextTab;
        private GroupBox groupBox1;
        private Button m_addContextBtn;
        private Label label6;
        private ComboBox m_contextNameCmb;
        private Button m_setCurrentBtn;
        private Button m_applyContext;
        private Button m_removeContextBtn;
        private Label label9;
        private DataColumn dataColumn15;
        private Button m_addEnvironmentVarBtn;
        private TextBox m_envValueTxt;
        private TextBox m_envNameTxt;
        private ComboBox m_envTypeCmb;
        private TextBox m_contextObjectTxt;
        private DataGridView m_contextGrid;
        private BindingSource contextDataBindingSource;
        private DataTable m_contextTable;
        private DataColumn dataColumn16;
        private DataColumn dataColumn17;
        private DataColumn dataColumn18;
        private DataColumn dataColumn19;
        private DataGridViewTextBoxColumn typeDataGridViewTextBoxColumn1;
        private DataGridViewTextBoxColumn nameDataGridViewTextBoxColumn3;
        private DataGridViewTextBoxColumn valueDataGridViewTextBoxColumn2;
        private ToolStripButton cutToolStripButton;
        private ToolStripDropDownButton toolStripDropDownButton1;
        private TabPage m_treeTab;
        private TreeView m_treesTree;
        private Button m_treesRefreshBtn;
        private Button m_clearAllEventsBtn;
        private Button m_startStopEventsBtn;
        private DataGridViewTextBoxColumn nameDataGridViewTextBoxColumn2;
        private DataGridViewTextBoxColumn guidDataGridViewTextBoxColumn;
        private DataGridViewTextBoxColumn typeDataGridViewTextBoxColumn;
        private DataGridViewTextBoxColumn Value;
        private DataGridViewTextBoxColumn numChildrenDataGridViewTextBoxColumn;
        private Button m_addSearchTab;
        private TabPage tabPage7;
        private HtmlView m_fieldsReport;
        private TabPage m_unitsTab;
        private TextBox m_logPathText;
        private RadioButton m_showDebugLog;
        private RadioButton m_showEventLogRadio;
        private RadioButton m_logTxtRadio;
        private RadioButton m_logTableRadio;
        private SplitContainer splitContainer3;
        private TreeView m_unitsTree;
        private Panel m_editUnitItemPanel;
        private SplitContainer splitContainer4;
        private Button m_exportUnitsBtn;
        private Button m_removeUnitItem;
        private TextBox m_unitsText;
        private TableLayoutPanel m_unitsEditTable;
        private TabControl m_editUnitsTabs;
        private TabPage m_unitsTextViewTab;
        private TabPage m_testUnitsTab;
        private TextBox m_unitsTestValue;
        private Button m_unitsTestRunBtn;
        private ComboBox m_unitsTestSelectionCmb;
        private ComboBox m_unitsTestQuantityCmb;
        private TextBox m_unitsTestInput;
        private ComboBox m_unitsTestConvertToCmb;
        private Button m_unitsUseBtn;
        private Label label5;
        private Label label4;
        private Label label3;
        private Label label2;
        private GroupBox m_unitsFilterGroup;
        private TabPage m_fileTab;
        private TableLayoutPanel tableLayoutPanel1;
        private Label label7;
        private Label label8;
        private Label label10;
        private Label label11;
        private Label label12;
        private Button m_refreshFilesBtn;
        private ComboBox m_fileGroupsCmb;
        private Label label13;
        private ComboBox m_filesTempAreasCmb;
        private Label label14;
        private TreeView m_filesTree;
        private TextBox m_filesTempDir;
        private TextBox m_filesSessionDir;
        private TextBox m_filesAppDir;
        private TextBox m_filesWorkingDir;
        private GroupBox groupBox4;
        private Button m_filesFindBtn;
        private TextBox m_filesAddNew;
        private Button m_filesAddTempArea;
        private Button m_filesAddFileBtn;
        private Label label15;
        private Label label16;
        private ComboBox m_filesAddToTempRootArea;
        private ContextMenuStrip m_filesContextMenu;
        private ToolStripMenuItem m_filesMenuOpenFolder;
        private ToolStripMenuItem m_filesMenuOpenItem;
        private Label label17;
        private Label label18;
        private TextBox m_filesNewGroupTxt;
        private TextBox m_filesAddToTempTxt;
        private CheckBox m_filesAddTempAreaUseName;
        private ObjectPickerCtrl m_filesParentObjCtrl;
        private TableLayoutPanel tableLayoutPanel2;
        private Button m_filesSaveGroupBtn;
        private Button m_filesOpenGroupBtn;
        private TextBox m_filesPackageDir;
        private Label label19;
        private ComboBox m_filesGroupTypesCmb;
        private TabPage m_controlTab;
        private ControlAnalyzer m_controlAnalyzer;
        private TableLayoutPanel tableLayoutPanel3;
        private TableLayoutPanel tableLayoutPanel4;
        private TableLayoutPanel tableLayoutPanel5;
        private TableLayoutPanel tableLayoutPanel6;
        private TableLayoutPanel tableLayoutPanel7;
        private TableLayoutPanel tableLayoutPanel8;
        private TableLayoutPanel tableLayoutPanel9;
        private TabPage m_pythonTab;
        private TableLayoutPanel tableLayoutPanel10;
        private ToolStripContainer toolStripContainer1;
        private TabControl m_shellTabs;
        private ToolStrip toolStrip2;
        private ToolStripButton newToolStripButton1;
        private ToolStripButton openToolStripButton;
        private ToolStripButton saveToolStripButton;
        private ToolStripButton printToolStripButton;
        private ToolStripSeparator toolStripSeparator1;
        private ToolStripButton cutToolStripButton1;
        private ToolStripButton copyToolStripButton;
        private ToolStripButton pasteToolStripButton;
        private ToolStripSeparator toolStripSeparator2;
        private ToolStripComboBox m_shellCommands;
        private TabPage m_shellDataTab;
        private TableLayoutPanel tableLayoutPanel11;
        private ToolStripDropDownButton m_shellOptionsMenu;
        private ToolStripSeparator toolStripSeparator3;
        private TabPage m_guiPanel1;
        private TabPage m_guiPanel2;
        private TabPage m_guiDebugTab;
        private TabPage m_guiScriptsTab;
        private ToolStripDropDownButton toolStripDropDownButton2;
        private TableLayoutPanel tableLayoutPanel12;
        private TabPage m_savedSearch;
        private TableLayoutPanel tableLayoutPanel13;
        private HtmlView m_searchHTML;
        private ToolStripMenuItem buildSpecToolStripMenuItem;
        private ToolStripMenuItem initializeSpecToolStripMenuItem;
        private ToolStripMenuItem updateSpecToolStripMenuItem;
        private ToolStripMenuItem rebuildToolStripMenuItem;
        private ToolStripMenuItem initializeControlToolStripMenuItem;
        private ToolStripMenuItem resetToolStripMenuItem;
        private ToolStripMenuItem playToolStripMenuItem;
        private ToolStripMenuItem refreshToolStripMenuItem;
        private ToolStripMenuItem activateToolStripMenuItem;
        private ToolStripMenuItem applyValuesToolStripMenuItem;
        private ToolStripMenuItem toolStripMenuItem1;
        private EditScriptsCtrl editScriptsCtrl1;
        private ExtendedTextBox extendedTextBox1;
        private TextBox textBox1;
        private Button button1;
        private TabPage m_journalTab;
        private TabPage tabPage2;
        private TabPage m_healthTab;
        private TabPage m_shellCmdTab;
        private TabPage m_shellSQLTab;
        private TabPage m_shellProcessTab;
        private DataGridViewTextBoxColumn Target;
        private DataGridViewTextBoxColumn nameDataGridViewTextBoxColumn1;
        private DataGridViewTextBoxColumn Unexpanded;
        private DataGridViewTextBoxColumn valueDataGridViewTextBoxColumn1;
        private Button saveEnvironVarsBtn;
        private Button m_saveFilesListBtn;


        /// <summary>
        /// InitializeComponent has to run first because it creates the tree, grids and tabs that
        /// the following lines wire up and configure.
        /// </summary>
        public DebugViewControl()
        {
            InitializeComponent();
            this.m_panels = new List<Panel>();
            this.m_contextList = new Dictionary<string, ICommContext>();

            // bind the following events to the tree comm control.
            this.commTreeCtrl1.SelectComm += new OnSelectCommHandler(this.treeComm_OnSelectCommHandler);
            this.commTreeCtrl1.SearchWanted += new OnSearchWanted(commTreeCtrl1_SearchWanted);
            this.commTreeCtrl1.ShowAppliers += new OnStateApplierShowChanged(commTreeCtrl1_ShowAppliers);

            this.m_eventGrid.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCellsExceptHeader);
            // The control analyzer is placed in the control tab here and docked to fill it, so it
            // resizes with the tab.
            this.m_controlTab.Controls.Add(this.m_controlAnalyzer);
            this.m_controlAnalyzer.Dock = DockStyle.Fill;

            // Event capture starts off, so AddEvent records nothing until capture is switched on.
            m_isCapturingEvents = false;
            m_isLayoutComplete = true;
        }

        /// <summary>
        /// Only stores the flag; the tree control raises this when its show-appliers setting
        /// changes.
        /// </summary>
        void commTreeCtrl1_ShowAppliers(object sender, bool showAppliers)
        {
            this.m_showAppliersState = showAppliers;
        }

        // occurs when an item is selected in the tree control.  
        // the debug view should refresh all the relevant data.
        public void treeComm_OnSelectCommHandler(object sender, ICommBase obj)
        {
            // The property grid shows the object directly, so edits made there act on the live
            // object.
            this.commPropertyCtrl1.PropertyView.SelectedObject = obj;
            this.m_selectedComm = obj;

            // obj must not be null, since ToString is called on it here.
            this.m_contextObjectTxt.Text = obj.ToString();

            // Context and fields panels read m_selectedComm, so they are refreshed only after it
            // has been assigned above.
            this.UpdateCurrentContext();
            this.RefreshContextPanel();
            this.RefreshFieldsPanel();
            // The analyzer is rebuilt only when its tab is visible; otherwise
            // m_tabControl_SelectedIndexChanged rebuilds it when the tab is opened.
            if (this.m_mainTab.SelectedTab == this.m_controlTab)
                this.m_controlAnalyzer.Rebuild(obj);

            // For objects that carry a GUID, the application spec is told to select that GUID in
            // the session's current context, keeping the spec's selection in step with the tree.
            if (this.AppComm != null && obj is IGuidComm)
            {
                (this.AppComm as IMainApplicationComm).AppSpec.SelectObject((obj as IGuidComm).GUID, (this.AppComm as IMainApplicationComm).Session.CurrentContext);
            }
        }

        /// <summary>
        /// Sets the "Current" entry of the context map from the best available source: the selected
        /// object, else the assigned application's session, else the application manager's current
        /// application session. For example, with nothing selected and AppComm set, the entry
        /// becomes AppComm.Session.CurrentContext.
        /// </summary>
        public void UpdateCurrentContext()
        {
            var comm = m_selectedComm;
            if (comm == null) comm = AppComm != null ?  AppComm.Session : ApplicationManager.Instance.CurrentApplication.Session;
            this.m_contextList["Current"] = comm.CurrentContext;
        }

        /// <summary>
        /// AppComm must be set; the document is added to it and the tree is then rebuilt so the new
        /// document appears as a node.
        /// </summary>
        public void AddDocument(IDocumentComm document)
        {
            AppComm.Add(document);
            commTreeCtrl1.RefreshTree();
        }

        /// <summary>
        /// Replaces the whole log box text rather than appending to it.
        /// </summary>
        public void SetDebugInfo(string text)
        {
            this.m_logTextBox.Text = text;
        }

        /// <summary>
        /// Records one event row only while capture is on. The values follow the table's column
        /// order: a null first cell, then event id, time and data.
        /// </summary>
        public void AddEvent(string eventId, DateTime time, string data)
        {
            if (this.m_isCapturingEvents)
            {
                m_eventData.Tables["EventData"].Rows.Add(new object[] { null, eventId, time, data });
            }
        }

        /// <summary>
        /// Only the tree's root is reset; the context map, debug areas and event rows are left as
        /// they are.
        /// </summary>
        public void Clear()
        {
            commTreeCtrl1.ResetCommRoot();
        }

        /// <summary>
        /// Creates a new tab holding one panel and returns its id. The id is the panel count before
        /// the add, so ids run 0, 1, 2 and the first tab is titled "Area 0". The panel is also
        /// registered in GuiSpecManager's area list, so GUI specs can target it.
        /// </summary>
        public int AddDebugArea()
        {
            TabPage page = new TabPage();
            int debugAreaId = this.m_panels.Count;
            page.Text = String.Format("Area {0}",debugAreaId);
            Panel panel1 = new Panel();
            // Anchored on all four sides so the panel stretches with its tab page.
            panel1.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            panel1.BackColor = Color.AliceBlue;
            this.m_panels.Add(panel1);
            page.Controls.Add(panel1);
            this.m_debugAreas.Controls.Add(page);
            GuiSpecManager.Instance.AreaList.Add(panel1);
            return debugAreaId;
        }

        private void newToolStripButton_Click(object sender, EventArgs e)
        {
            this.AddDebugArea();
        }

        /// <summary>
        /// Refreshes only the tab that was just shown. The environment, units, control analyzer and
        /// files data are each rebuilt here instead of on every selection change.
        /// </summary>
        private void m_tabControl_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (m_mainTab.SelectedTab == this.m_environmentTab)
            {
                RefreshEnvironmentVariables();
            }
            else if (m_mainTab.SelectedTab == this.m_unitsTab)
            {
                this.RebuildUnitsTab();
            }
            else if (this.m_mainTab.SelectedTab == this.m_controlTab)
            {
                this.m_controlAnalyzer.Rebuild(this.m_selectedComm);
            }
            else if (this.m_mainTab.SelectedTab == this.m_fileTab)
            {
                this.refreshFilesTab();
            }
        }

        /// <summary>
        /// Appends one row to a two-column grid, with the label in column 0 and the control in
        /// column 1 of the new last row. Either one may be null, which leaves that cell empty. A
        /// non-null label must be a Label, because it is cast.
        /// </summary>
        void addControl(TableLayoutPanel grid, Control label, Control control)
        {
            // A grid with no column styles is treated as new: it gets a 35-pixel label column and
            // a full-width value column, and the widest-label record is reset.
            if (grid.ColumnStyles.Count == 0)
            {
                grid.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute,35));
                grid.ColumnStyles.Add(new ColumnStyle(SizeType.Percent,100));
                this.m_textSize = new SizeF(0, 0);
            }

            grid.RowCount++;
            if (label != null)
            {
                Label lbl = (Label)label;
                lbl.Dock = DockStyle.Fill;
                // The label column grows to the widest label text plus 5 pixels. For example,
                // labels measuring 60 and then 40 give a 65-pixel column, and it stays at 65
                // because the second label is narrower.
                SizeF sz = lbl.CreateGraphics().MeasureString(lbl.Text, lbl.Font);
                if (this.m_textSize.Width < sz.Width)
                {
                    this.m_textSize = sz;
                    grid.ColumnStyles[0] = new ColumnStyle(SizeType.Absolute, sz.Width + 5f);
                }
                grid.Controls.Add(label, 0, (grid.RowCount - 1));
            }
            if (control != null)
            {
                control.Dock = DockStyle.Fill;
                grid.Controls.Add(control, 1, (grid.RowCount - 1));
            }
        }


        /// <summary>
        /// Builds the HTML report for the selected object. It has a heading by kind, the class
        /// chain, the interfaces, counts, GUID and version, followed by the sorted property table
        /// from printObjectProperties. Layout is suspended while the HTML is rebuilt and resumed at
        /// the end.
        /// </summary>
        public void RefreshFieldsPanel()
        {
            this.m_fieldsReport.SuspendLayout();
            List<Welvoro.Comm.Base.FieldInfoPacket> packets = m_selectedComm.GetAllFieldsAndType();
            StringBuilder builder = new StringBuilder();
            builder.AppendLine("<html>");
            builder.AppendLine("<head>");
            builder.AppendLine("</head>");
            builder.AppendLine("<body>");
            if (m_selectedComm != null)
            {
                // The heading shows a container's path but an atom's or other object's name, each
                // followed by its type in brackets.
                if (m_selectedComm is Welvoro.Comm.Base.IContainerComm)
                {
                    builder.AppendLine("<h3>Container: " + ((Welvoro.Comm.Base.IContainerComm)m_selectedComm).Path + " [" + m_selectedComm.Type.ToString() + "]</h3>");
                }
                else if (m_selectedComm is Welvoro.Comm.Base.IAtomComm)
                {
                    builder.AppendLine("<h3>Atom: " + m_selectedComm.Name + " [" + m_selectedComm.Type.ToString() + "]</h3>");
                }
                else
                {
                    builder.AppendLine("<h3>Object: " + m_selectedComm.Name + " [" + m_selectedComm.Type.ToString() + "]</h3>");
                }

                System.Type curType = m_selectedComm.GetType();
                List<string> interfaces = new List<string>();
                foreach (var item in curType.GetInterfaces())
                {
                    // Interface names ending in "`1" (generic interfaces with one type parameter)
                    // are left out of the list.
                    if (!item.Name.EndsWith("`1"))
                    {
                        interfaces.Add(item.Name);
                    }
                }

                List<string> classes = new List<string>();
                // Walks from the runtime type up through its base classes and stops before Object.
                // For example, a type deriving from a base that derives from Object is listed as
                // "Derived : Base".
                while ((curType != null) && (curType.Name != "Object"))
                {
                    classes.Add(curType.Name);

                    curType = curType.BaseType;
                }
                builder.AppendLine(string.Format("<tt>Class Inheritance: <b>{0}</b></tt><br/>", StringUtilities.JoinByString(classes, " : ")));
                builder.AppendLine(string.Format("<tt>Class Interfaces: <b>{0}</b></tt><br/>", StringUtilities.JoinByString(interfaces, ", ")));
            }

            builder.AppendLine(string.Format("<tt>Number of Properties: <b>{0}</b></tt><br/>", packets.Count));
            // Child count, GUID and version lines are written only for containers; the GUID and
            // version lines also need the object to implement those interfaces.
            if (m_selectedComm is Welvoro.Comm.Base.IContainerComm)
            {
                builder.AppendLine(string.Format("<tt>Number of Children: <b>{0}</b></tt><br/>", ((IContainerComm)m_selectedComm).Count));
                if (m_selectedComm is IGuidComm)
                {
                    builder.AppendLine("<tt>GUID: <b>" + ((IGuidComm)m_selectedComm).GUID + "</b></tt><hr/>");
                }
                if (m_selectedComm is IVersionedComm)
                {
                    if (((IVersionedComm)m_selectedComm).HasVersion)
                    {
                       
                        builder.AppendLine("<tt>Version: <b>" + (((IVersionedComm)m_selectedComm).Version).ToString() + "</b></tt><hr/>");
                    }
                    else
                    {
                        builder.AppendLine(string.Format("<tt>Version: <b>{0}</b></tt><hr/>", "Not Versioned"));
                    }
                }
            }
            builder.AppendLine("</table>");
            printObjectProperties(m_selectedComm, builder, true);



            builder.AppendLine("</body>");
            builder.AppendLine("</html>");
            m_fieldsReport.Html = builder.ToString();
            m_fieldsReport.ResumeLayout(true);
        }


        /// <summary>
        /// Writes one HTML table row per field of obj, sorted by field name, with the columns Name,
        /// Value, Type, Quantity, Is Atom and Version. includeTable controls whether the table's
        /// opening and closing tags are written around the rows, so callers can put the rows inside
        /// a table of their own.
        /// </summary>
        void printObjectProperties(Welvoro.Comm.Base.ICommBase obj, StringBuilder builder, bool includeTable)
        {
            
            if (includeTable)
            {
                builder.AppendLine("<table border=1><tr><th>Name</th><th>Value</th><th>Type</th><th>Quantity</th><th>Is Atom</th><th>Version</th></tr>");
            }
            
            Dictionary<string, object> fieldValues = new Dictionary<string, object>();
            Dictionary<string, string> fieldValueStrings = new Dictionary<string,string>();
            Dictionary<string, FieldTypes> fieldTypes = new Dictionary<string,FieldTypes>();
            List<string> sortedKeys = new List<string>();
            Dictionary<string, FieldInfoPacket> map = new Dictionary<string, FieldInfoPacket>();
            
            List<FieldInfoPacket> pkts = obj.GetAllFieldsAndType();
            // Each packet is indexed by field name. If two packets share a name, the name is
            // listed twice but both rows show the later packet's values.
            foreach (FieldInfoPacket pkt in pkts)
            {
                sortedKeys.Add(pkt.FieldName);
                fieldValueStrings[pkt.FieldName] = pkt.ValueAsString;
                fieldValues[pkt.FieldName] = pkt.Value;
                fieldTypes[pkt.FieldName] = pkt.FieldType;
                map[pkt.FieldName] = pkt;
            }
            
            // Sorting by name puts the rows in alphabetical order rather than in the order the
            // object reports its fields.
            sortedKeys.Sort();
            foreach (string key in sortedKeys)
            {
                FieldInfoPacket pkt = map[key];
                // The value string is XML-escaped first, so markup in a field value shows as text.
                // A space is then added after each "&nbsp;" and newlines become "<br/> ". An empty
                // value becomes a non-breaking space so the table cell still draws.
                string valueStr = String.IsNullOrEmpty(fieldValueStrings[key]) ? "&nbsp; " : StringUtilities.EscapeXML(fieldValueStrings[key]).Replace("&nbsp;", "&nbsp; ").Replace("\n", "<br/> ");
                // An empty quantity becomes a non-breaking space so the cell still draws.
                string quantity = String.IsNullOrEmpty(pkt.Quantity) ? "&nbsp;" : pkt.Quantity;
                // Values longer than 150 characters are cut to their first 150 characters with a
                // bold ellipsis, and the full text is kept in the link's title.
                if (valueStr.Length > 150)
                {
                    valueStr = "<a href=\"\" name=\" + sname + \" title=\"" + valueStr + "\">" + "<u>" + valueStr.Substring(0, 150) + "<b>...</b>" + "</u><a>";
                }
                // For fields with a quantity, the application's preferred display string for that
                // quantity is appended in brackets. This needs the field's value to be a boxed
                // double, because it is cast. Fields without a quantity get their cell text
                // rebuilt from the raw value string, escaped as described above.
                valueStr = String.IsNullOrEmpty(pkt.Quantity) ? String.IsNullOrEmpty(fieldValueStrings[key]) ? "&nbsp; " : StringUtilities.EscapeXML(fieldValueStrings[key]).Replace("&nbsp;", "&nbsp; ").Replace("\n", "<br/> ") : valueStr + " [" + obj.CurrentContext.CurrentMainApplication.GetPreferredDisplayString((double)fieldValues[key], pkt.Quantity, obj.CurrentContext) + "]";
                // The field name is XML-escaped before it goes into the cell; the value cell is
                // already escaped or built above.
                builder.AppendLine(String.Format("<tr><td>{0}</td><td>{1}</td><td>{2}</td><td>{3}</td><td>{4}</td><td>{5}</td></tr>", StringUtilities.EscapeXML(key), valueStr, pkt.FieldType, quantity,pkt.IsAtom ? "Yes" : "No",pkt.Version));
            }
            
            if (includeTable)
            {
                builder.AppendLine("</table>");
            }
        }

        /// <summary>
        /// Clears the environment table and refills it from the process, user and machine scopes,
        /// in that order. The rows hold name, value, unexpanded value and scope. A variable defined
        /// in several scopes appears once for each scope.
        /// </summary>
        public void RefreshEnvironmentVariables()
        {
            DataTable table = m_environmentData.Tables["Environment"];
            table.Clear();
            System.Collections.IDictionary variables = Environment.GetEnvironmentVariables(EnvironmentVariableTarget.Process);
            foreach (System.Collections.DictionaryEntry var in variables)
            {
                // Process variables have no separate unexpanded form here, so the value is written
                // in both the value and the unexpanded columns.
                table.Rows.Add(var.Key, var.Value, var.Value, "Process");
            }
            variables = Environment.GetEnvironmentVariables(EnvironmentVariableTarget.User);
            System.Collections.IDictionary unExpandedVariables = EnvironmentUtilities.GetUnexpandedEnvironmentVariables(EnvironmentVariableTarget.User);
            foreach (System.Collections.DictionaryEntry var in variables)
            {
                // The unexpanded text for user variables comes from EnvironmentUtilities; a name
                // missing from that lookup gets an empty string.
                string unExpanded = unExpandedVariables.Contains(var.Key) ? (string)unExpandedVariables[(string)var.Key] : string.Empty;
                table.Rows.Add(var.Key, var.Value, unExpanded, "User");
            }
            variables = Environment.GetEnvironmentVariables(EnvironmentVariableTarget.Machine);
            unExpandedVariables = EnvironmentUtilities.GetUnexpandedEnvironmentVariables(EnvironmentVariableTarget.Machine);
            foreach (System.Collections.DictionaryEntry var in variables)
            {
                // Machine variables are looked up the same way as user variables, with an empty
                // string when no unexpanded form is found.
                string unExpanded = unExpandedVariables.Contains(var.Key) ? (string)unExpandedVariables[(string)var.Key] : string.Empty;
                table.Rows.Add(var.Key, var.Value, unExpanded, "Machine");
            }
        }

        private void m_refreshEnvironment_Click(object sender, EventArgs e)
        {
            this.RefreshEnvironmentVariables();
        }
    }
}

/*
 * A modal dialog that edits a group's name and start position, selects its length unit, requests
 * rotation, and lists clickable report entries. The controller drives it through
 * HandleCommandEvent: UpdateAndShowDialog fills the fields and then blocks in ShowDialog,
 * ReloadData refreshes only the position, and PopulateReport rebuilds the list. User actions go
 * back as ViewPropertyChanged commands: ApplyData, UpdateUnit, UpdateRotation and EditComponent.
 * Report rows use an underlined font to mark them as links. The selection and click handlers test
 * that font, so it must stay in step with insertHyperLinkItem.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.AtomLists;
using Welvoro.CoolSim.Forms.Models;
using System.Drawing;
using Welvoro.Comm.Gui;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.CoolSim.Forms.Views;
using System.Globalization;

namespace Welvoro.CoolSim.Forms.Views
{
    public class GroupEditorView : ViewBase
    {
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Button applyButton;
        private System.Windows.Forms.NumericUpDown startZNumericUpDown;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.NumericUpDown startYNumericUpDown;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.NumericUpDown startXNumericUpDown;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.ComboBox unitComboBox;
        private System.Windows.Forms.Button closeButton;
        private System.Windows.Forms.TextBox GroupName;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Button m_rotateButton;
        private System.Windows.Forms.TabControl tabControl1;
        private System.Windows.Forms.TabPage tabPage1;
        private System.Windows.Forms.TabPage tabPage2;
        private System.Windows.Forms.GroupBox flowGroupBox;
        /// <summary>
        /// Internal rather than private, so other code in the same assembly can reach the list and
        /// its columns.
        /// </summary>
        internal System.Windows.Forms.ListView reportListView;
        internal System.Windows.Forms.ColumnHeader objName;
        internal System.Windows.Forms.ColumnHeader obType;
        private System.Windows.Forms.Label label;

        public GroupEditorView(ICommContext context) : base(context)
        {
            InitializeComponent();
        }

        /// <summary>
        /// Unknown command names are ignored, so the controller can broadcast commands this view
        /// does not handle.
        /// </summary>
        public override void HandleCommandEvent(IModel sender, CommandEventArgs args)
        {
            switch (args.CommandName)
            {
                case "UpdateAndShowDialog":
                    updateAndShowDialog(args.Data);
                    break;
                case "ReloadData":
                    reloadData(args.Data);
                    break;
                case "PopulateReport":
                    populateReport(args.Data);
                    break;
                default:
                    break;
            }
        }

        private void populateReport(Dictionary<string, object> data)
        {
            // Both checks throw, so a PopulateReport command without a "Data" entry holding a List
            // of GroupEditorReportProperty never clears the current list.
            if (!data.ContainsKey("Data"))
            {
            throw new Exception("No Data found!!");
            }
            var models = data["Data"] as List<GroupEditorReportProperty>;
            if (models == null)
            {
                throw new Exception("Properties or Warnings found to be null!!");
            }
            var allObject = data["AllObject"] as Dictionary<string, bool>;
            populateData(models,allObject);
        }

        /// <summary>
        /// The list is cleared first, so each call replaces the rows rather than adding to them.
        /// </summary>
        private void populateData(List<GroupEditorReportProperty> data, Dictionary<string,bool> allObject)
        {
            reportListView.Items.Clear();
            foreach (var model in data)
            {
                // Each of the seven flags gates exactly one section key, and the key strings must
                // match case as written. Every flag is read on every pass, so allObject must
                // contain all seven keys or the indexer throws KeyNotFoundException.
                if ((allObject["isPDU"] && model.Key == "HDU details") ||
                    (allObject["isBaffle"] && model.Key == "BAFFLE details") ||
                    (allObject["isRack"] && model.Key == "RACK details") ||
                    (allObject["isVelocityIO"] && model.Key == "VelocityIO Details") ||
                    (allObject["isCrac"] && model.Key == "CRAC details") ||
                    (allObject["isTile"] && model.Key == "Tile Details") ||
                    (allObject["isGrill"] && model.Key == "GRILL details"))
                {
                    // Only VIEW_IN_DETAIL entries can appear in an enabled section; any other type
                    // stops the rebuild with ArgumentOutOfRangeException after the earlier rows
                    // were added.
                    switch (model.Type)
                    {
                        case GroupEditorReportProperty.ValueType.VIEW_IN_DETAIL:
                            insertHyperLinkItem(model.Value);
                            break;
                        default:
                        throw new ArgumentOutOfRangeException();
                    }
                }
            }
        }

        /// <summary>
        /// Adds one row whose text is the StringComm's Name. The underlined font is the link marker
        /// that reportListView_ItemSelectionChanged and reportListView_MouseClick check. Any other
        /// ICommBase throws.
        /// </summary>
        private void insertHyperLinkItem(ICommBase value)
        {
            if (value is StringComm dataValue)
            {
                ListViewItem item = new ListViewItem();
                item.Font = new Font(FontFamily.GenericSansSerif, 8.25f, FontStyle.Underline);
                item.ForeColor = Color.Black;
                item.Text = dataValue.Name;
                // An empty sub-item fills the second column so the row has a cell for every column
                // header.
                item.SubItems.Add("");
                reportListView.Items.Add(item);
            }
            else
            {
                throw new Exception();
            }
        }

        private void reloadData(Dictionary<string,object> data)
        {
            // A missing or wrongly typed StartPosition is silently ignored, which leaves the
            // current values in place.
            if (data.ContainsKey("StartPosition")&&data["StartPosition"] is TripletComm)
            {
                var position = data["StartPosition"] as TripletComm;
                loadComponent(position);
            }
        }

        private void loadComponent(TripletComm data)
        {
            // Each coordinate is rounded to four places. A value outside the boxes' -999999 to
            // 999999 range makes the NumericUpDown throw ArgumentOutOfRangeException.
            startXNumericUpDown.Value = Math.Round(Convert.ToDecimal(data.X.Value),4);
            startYNumericUpDown.Value = Math.Round(Convert.ToDecimal(data.Y.Value),4);
            startZNumericUpDown.Value = Math.Round(Convert.ToDecimal(data.Z.Value),4);
            // DecimalPlaces is set after the values, from the unrounded coordinates, so the
            // display width follows the widest of the three inputs.
            setPrecision(data);
        }

        private void updateAndShowDialog(Dictionary<string,object> data)
        {
            // The GroupName entry is not part of this check but is read unconditionally on the
            // next line, so callers must always supply it.
            if (data.ContainsKey("StartPosition")&&data["StartPosition"] is TripletComm && data.ContainsKey("Unit")&&data["Unit"] is string)
            {
                GroupName.Text=data["GroupName"].ToString();
                var startPosition = data["StartPosition"] as TripletComm;
                loadComponent(startPosition); 
                var unit = data["Unit"] as string;
                // Setting SelectedIndex raises unitComboBox_SelectedIndexChanged when the index
                // changes, so an UpdateUnit command can go out before the dialog opens.
                setUnit(unit);
                // Blocks until Apply or Close sets DialogResult and closes the form.
                ShowDialog();
            }
        }

        private void setUnit(string unit)
        {
            // The indices follow the order of unitComboBox's items (m, cm, mm, ft, in, U). Any
            // other string falls back to index 0, the metre entry.
            switch (unit)
            {
                case "m":
                    unitComboBox.SelectedIndex = 0;
                    break;
                case "cm":
                    unitComboBox.SelectedIndex = 1;
                    break;
                case "mm":
                    unitComboBox.SelectedIndex = 2;
                    break;
                case "ft":
                    unitComboBox.SelectedIndex = 3;
                    break;
                case "in":
                    unitComboBox.SelectedIndex = 4;
                    break;
                case "U":
                    unitComboBox.SelectedIndex = 5;
                    break;
                default:
                    unitComboBox.SelectedIndex = 0;
                    break;
            }

        }
        /// <summary>
        /// Counts the digits after the point in each coordinate's invariant-culture text and takes
        /// the largest. For example, X=1.5 gives 1, Y=2.125 gives 3 and Z=3 has no point, so all
        /// three boxes show 3 decimal places.
        /// </summary>
        private void setPrecision(TripletComm val)
        {

            int precision = 0;
            
                double xValue = val.X.Value;
                // The invariant culture guarantees '.' as the separator, so the count does not
                // depend on the user's locale.
                string xString = xValue.ToString(CultureInfo.InvariantCulture);
                if (xString.Contains('.'))
                {
                    var len = xValue.ToString(CultureInfo.InvariantCulture).Split('.')[1].Length;
                    if (precision < len)
                    { precision = len; }
                }
            

            double yValue = val.Y.Value;
            if (yValue.ToString(CultureInfo.InvariantCulture).Contains('.'))
            {
                var len = yValue.ToString(CultureInfo.InvariantCulture).Split('.')[1].Length;
                if (precision < len)
                {
                    precision = len;
                }
            }

            double zValue = val.Z.Value;
            if (zValue.ToString(CultureInfo.InvariantCulture).Contains('.'))
            {
                var len = zValue.ToString(CultureInfo.InvariantCulture).Split('.')[1].Length;
                if (precision < len)
                {
                    precision = len;
                }
            }

            startXNumericUpDown.DecimalPlaces = precision;
            startYNumericUpDown.DecimalPlaces = precision;
            startZNumericUpDown.DecimalPlaces = precision;
        }

        private void applyButton_Click(object sender, EventArgs e)
        {
            // NumericUpDown holds decimals, so each value is converted back to double for
            // TripletComm.
            var pos = new TripletComm(Convert.ToDouble(startXNumericUpDown.Value), Convert.ToDouble(startYNumericUpDown.Value), Convert.ToDouble(startZNumericUpDown.Value));
            // The name is passed through paraAllignedName and written back to the text box before
            // it is sent, so the box shows exactly what was applied.
            GroupName.Text = paraAllignedName(GroupName.Text);
            var name = GroupName.Text;                
            var data = new Dictionary<string, object>(){{"StartPosition",pos },{"GroupName", name} };
            var args = CreateCommandEventArgs("ApplyData", data);
            // ApplyData is raised while the form is still open; only afterwards is DialogResult
            // set to OK and the form closed.
            FireViewPropertyChanged(this, args);
            DialogResult = DialogResult.OK;
            Close();
        }

        private void closeButton_Click(object sender, EventArgs e)
        {
            // Cancel closes the dialog without raising any command, so edits made since it opened
            // are not sent.
            DialogResult = DialogResult.Cancel;
            Close();
        }

        private void unitComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Sends the displayed text, which with DropDownList style is always one of the six
            // unit items.
            var args = CreateCommandEventArgs("UpdateUnit",new Dictionary<string,object>() { { "Unit", unitComboBox.Text } });
            FireViewPropertyChanged(this,args);
        }

        private void textBox1_TextChanged(object sender, EventArgs e)
        {

        }

        private void startYNumericUpDown_ValueChanged(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Each click sends Rotate=true and leaves the dialog open, so repeated clicks send
        /// repeated requests.
        /// </summary>
        private void m_rotateButton_Click(object sender, EventArgs e)
        {
            var data = new Dictionary<string,object>();
            var value = true;
            data.Add("Rotate", value);
            var args = CreateCommandEventArgs("UpdateRotation", data);
            FireViewPropertyChanged(this, args);
        }

        private void reportListView_ItemSelectionChanged1(object sender, EventArgs e)
        {
            var data = new Dictionary<string, object>();
            data.Add("EditComponent", label.Text);
            FireViewPropertyChanged(this, CreateCommandEventArgs("EditComponent", data));
        }

        private void reportListView_ItemSelectionChanged(object sender, ListViewItemSelectionChangedEventArgs e)
        {
            // A non-underlined row is deselected and unfocused as soon as it is picked, so only
            // link rows can stay selected.
            if (e.Item.Font.Style != FontStyle.Underline && e.IsSelected)
            {
                e.Item.Selected = false;
                e.Item.Focused = false;
            }
        }

        private void reportListView_MouseClick(object sender, MouseEventArgs e)
        {
            var selectedItems = reportListView.SelectedItems;
            // With MultiSelect off, a count of exactly one means a link row was selected; clicking
            // empty space leaves nothing selected.
            if (selectedItems.Count == 1)
            {
                var item = selectedItems[0];
                if (item.Font.Style == FontStyle.Underline)
                {
                    var data = new Dictionary<string, object>();
                    // The row text, which is the StringComm's Name, identifies the component to
                    // edit.
                    data.Add("EditComponent", item.Text);
                    FireViewPropertyChanged(this, CreateCommandEventArgs("EditComponent", data));
                }
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds a "Geometry" tab with the unit, location and Rotate controls and a "Parameters"
        /// tab with the report list, plus Name, Apply and Close outside the tabs. The coordinate
        /// boxes start at 3 decimal places until setPrecision changes them.
        /// </summary>
        private void InitializeComponent()
        {
            this.applyButton = new System.Windows.Forms.Button();
            this.startZNumericUpDown = new System.Windows.Forms.NumericUpDown();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.label1 = new System.Windows.Forms.Label();
            this.startYNumericUpDown = new System.Windows.Forms.NumericUpDown();
            this.label2 = new System.Windows.Forms.Label();
            this.startXNumericUpDown = new System.Windows.Forms.NumericUpDown();
            this.label3 = new System.Windows.Forms.Label();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.unitComboBox = new System.Windows.Forms.ComboBox();
            this.closeButton = new System.Windows.Forms.Button();
            this.GroupName = new System.Windows.Forms.TextBox();
            this.label4 = new System.Windows.Forms.Label();
            this.m_rotateButton = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.startZNumericUpDown)).BeginInit();
            this.groupBox1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.startYNumericUpDown)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.startXNumericUpDown)).BeginInit();
            this.groupBox2.SuspendLayout();
            this.SuspendLayout();
            this.label = new System.Windows.Forms.Label();
            this.tabControl1 = new System.Windows.Forms.TabControl();
            this.tabPage1 = new System.Windows.Forms.TabPage();
            this.tabPage2 = new System.Windows.Forms.TabPage();
            this.tabPage1.SuspendLayout();
            this.tabControl1.SuspendLayout();
            this.tabPage2.SuspendLayout();
            this.flowGroupBox = new System.Windows.Forms.GroupBox();
            this.flowGroupBox.SuspendLayout();
            this.reportListView = new System.Windows.Forms.ListView();
            this.objName = new System.Windows.Forms.ColumnHeader();
            this.obType = new System.Windows.Forms.ColumnHeader();
            // 
            // tabControl1
            // 
            this.tabControl1.Controls.Add(this.tabPage1);
            this.tabControl1.Controls.Add(this.tabPage2);
            this.tabControl1.Location = new System.Drawing.Point(12, 40);
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndex = 0;
            this.tabControl1.Size = new System.Drawing.Size(200, 250);
            this.tabControl1.TabIndex = 3;
            // 
            // tabPage1
            // 
            this.tabPage1.Controls.Add(this.groupBox1);
            this.tabPage1.Controls.Add(this.groupBox2);
            this.tabPage1.Controls.Add(this.m_rotateButton);
            this.tabPage1.Location = new System.Drawing.Point(4, 22);
            this.tabPage1.Name = "tabPage1";
            this.tabPage1.Padding = new System.Windows.Forms.Padding(0);
            this.tabPage1.Size = new System.Drawing.Size(200, 235);
            this.tabPage1.TabIndex = 0;
            this.tabPage1.Text = "Geometry";
            this.tabPage1.UseVisualStyleBackColor = true;
            // 
            // tabPage2
            // 
            this.tabPage2.Controls.Add(this.flowGroupBox);
            this.tabPage2.Location = new System.Drawing.Point(4, 22);
            this.tabPage2.Name = "tabPage2";
            this.tabPage2.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage2.Size = new System.Drawing.Size(246, 416);
            this.tabPage2.TabIndex = 1;
            this.tabPage2.Text = "Parameters";
            this.tabPage2.UseVisualStyleBackColor = true;
            // 
            // applyButton
            // 
            this.applyButton.Location = new System.Drawing.Point(32, 290);
            this.applyButton.Name = "applyButton";
            this.applyButton.Size = new System.Drawing.Size(75, 23);
            this.applyButton.TabIndex = 15;
            this.applyButton.Text = "Apply";
            this.applyButton.UseVisualStyleBackColor = true;
            this.applyButton.Click += new System.EventHandler(this.applyButton_Click);
            // 
            // startZNumericUpDown
            // 
            this.startZNumericUpDown.DecimalPlaces = 3;
            this.startZNumericUpDown.Location = new System.Drawing.Point(68, 74);
            this.startZNumericUpDown.Maximum = new decimal(new int[] { 999999, 0, 0, 0 });
            this.startZNumericUpDown.Minimum = new decimal(new int[] { 999999, 0, 0, -2147483648 });
            this.startZNumericUpDown.Name = "startZNumericUpDown";
            this.startZNumericUpDown.Size = new System.Drawing.Size(66, 20);
            this.startZNumericUpDown.TabIndex = 7;
            // Left-aligned: Mono draws no text in a right-aligned NumericUpDown.
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.startZNumericUpDown);
            this.groupBox1.Controls.Add(this.label1);
            this.groupBox1.Controls.Add(this.startYNumericUpDown);
            this.groupBox1.Controls.Add(this.label2);
            this.groupBox1.Controls.Add(this.startXNumericUpDown);
            this.groupBox1.Controls.Add(this.label3);
            this.groupBox1.Location = new System.Drawing.Point(32, 65);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(135, 100);
            this.groupBox1.TabIndex = 13;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Location";
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(7, 20);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(48, 13);
            this.label1.TabIndex = 0;
            this.label1.Text = "Start (X) ";
            // 
            // startYNumericUpDown
            // 
            this.startYNumericUpDown.DecimalPlaces = 3;
            this.startYNumericUpDown.Location = new System.Drawing.Point(68, 44);
            this.startYNumericUpDown.Maximum = new decimal(new int[] { 999999, 0, 0, 0 });
            this.startYNumericUpDown.Minimum = new decimal(new int[] { 999999, 0, 0, -2147483648 });
            this.startYNumericUpDown.Name = "startYNumericUpDown";
            this.startYNumericUpDown.Size = new System.Drawing.Size(66, 20);
            this.startYNumericUpDown.TabIndex = 6;
            this.startYNumericUpDown.ValueChanged += new System.EventHandler(this.startYNumericUpDown_ValueChanged);
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(7, 48);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(42, 13);
            this.label2.TabIndex = 1;
            this.label2.Text = "Start(Y)";
            // 
            // startXNumericUpDown
            // 
            this.startXNumericUpDown.DecimalPlaces = 3;
            this.startXNumericUpDown.Location = new System.Drawing.Point(68, 18);
            this.startXNumericUpDown.Maximum = new decimal(new int[] { 999999, 0, 0, 0 });
            this.startXNumericUpDown.Minimum = new decimal(new int[] { 999999, 0, 0, -2147483648 });
            this.startXNumericUpDown.Name = "startXNumericUpDown";
            this.startXNumericUpDown.Size = new System.Drawing.Size(66, 20);
            this.startXNumericUpDown.TabIndex = 5;
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(7, 76);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(42, 13);
            this.label3.TabIndex = 2;
            this.label3.Text = "Start(Z)";
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.unitComboBox);
            this.groupBox2.Location = new System.Drawing.Point(32, 10);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(135, 53);
            this.groupBox2.TabIndex = 14;
            this.groupBox2.TabStop = false;
            this.groupBox2.Text = "Unit";
            // 
            // unitComboBox
            // 
            this.unitComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.unitComboBox.FormattingEnabled = true;
            this.unitComboBox.Items.AddRange(new object[] {
            "m",
            "cm",
            "mm",
            "ft",
            "in",
            "U"});
            this.unitComboBox.Location = new System.Drawing.Point(21, 19);
            this.unitComboBox.Name = "unitComboBox";
            this.unitComboBox.Size = new System.Drawing.Size(95, 21);
            this.unitComboBox.TabIndex = 3;
            this.unitComboBox.SelectedIndexChanged += new System.EventHandler(this.unitComboBox_SelectedIndexChanged);
            // 
            // flowGroupBox
            // 
            this.flowGroupBox.Controls.Add(this.reportListView);
            this.flowGroupBox.Location = new System.Drawing.Point(12, 7);
            this.flowGroupBox.Name = "flowGroupBox";
            this.flowGroupBox.Size = new System.Drawing.Size(166, 210);
            this.flowGroupBox.TabIndex = 14;
            this.flowGroupBox.TabStop = false;
            this.flowGroupBox.Text = "View Details";
            // 
            // closeButton
            // 
            this.closeButton.Location = new System.Drawing.Point(123, 290);
            this.closeButton.Name = "closeButton";
            this.closeButton.Size = new System.Drawing.Size(75, 23);
            this.closeButton.TabIndex = 16;
            this.closeButton.Text = "Close";
            this.closeButton.UseVisualStyleBackColor = true;
            this.closeButton.Click += new System.EventHandler(this.closeButton_Click);
            // 
            // GroupName
            // 
            this.GroupName.Location = new System.Drawing.Point(68, 6);
            this.GroupName.Name = "GroupName";
            this.GroupName.Size = new System.Drawing.Size(100, 20);
            this.GroupName.TabIndex = 17;
            this.GroupName.TextChanged += new System.EventHandler(this.textBox1_TextChanged);
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Location = new System.Drawing.Point(19, 9);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(35, 13);
            this.label4.TabIndex = 18;
            this.label4.Text = "Name";
            // 
            // m_rotateButton
            // 
            this.m_rotateButton.Location = new System.Drawing.Point(32, 190);
            this.m_rotateButton.Name = "m_rotateButton";
            this.m_rotateButton.Size = new System.Drawing.Size(135, 23);
            this.m_rotateButton.TabIndex = 19;
            this.m_rotateButton.Text = "Rotate";
            this.m_rotateButton.UseVisualStyleBackColor = true;
            this.m_rotateButton.Click += new System.EventHandler(this.m_rotateButton_Click);
            // 
            // GroupEditorView
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            // The title comes before the size: without a control box, Mono sizes a form with no
            // title as having no title bar, and the bar a later title adds took the buttons' room.
            this.Text = "Group Editor";
            this.ClientSize = new System.Drawing.Size(230, 320);
            this.ControlBox = false;
            this.Controls.Add(this.label4);
            this.Controls.Add(this.GroupName);
            this.Controls.Add(this.applyButton);
            this.Controls.Add(this.closeButton);
            // 
            // label
            // 
            this.label.AutoSize = true;
            this.label.Location = new System.Drawing.Point(19, 9);
            this.label.Name = "label";
            this.label.Size = new System.Drawing.Size(35, 13);
            this.label.TabIndex = 18;
            // 
            // reportListView
            // 
            this.reportListView.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.reportListView.BackColor = System.Drawing.SystemColors.InactiveBorder;
            this.reportListView.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.objName,
            this.obType});
            this.reportListView.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.reportListView.GridLines = false;
            this.reportListView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None;
            this.reportListView.Location = new System.Drawing.Point(0, 2);
            this.reportListView.MultiSelect = false;
            this.reportListView.Name = "reportListView";
            this.reportListView.Size = new System.Drawing.Size(166, 206);
            this.reportListView.TabIndex = 5;
            this.reportListView.Text = "View Details";
            this.reportListView.UseCompatibleStateImageBehavior = false;
            this.reportListView.Scrollable = false;
            this.reportListView.View = System.Windows.Forms.View.Details;
            this.reportListView.ItemSelectionChanged += new System.Windows.Forms.ListViewItemSelectionChangedEventHandler(this.reportListView_ItemSelectionChanged);
            this.reportListView.MouseClick += new System.Windows.Forms.MouseEventHandler(this.reportListView_MouseClick);
            // 
            // objName
            // 
            this.objName.Text = "";
            this.objName.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.objName.Width = 166;
            // 
            // obType
            // 
            this.obType.Text = "";
            this.obType.Width = 166;
            this.Controls.Add(this.tabControl1);
            this.tabControl1.ResumeLayout(false);
            this.tabPage1.ResumeLayout(true);
            this.tabPage1.PerformLayout();
            this.tabPage2.ResumeLayout(true);
            this.tabPage2.PerformLayout();
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "GroupEditorView";
            this.ShowInTaskbar = false;
            ((System.ComponentModel.ISupportInitialize)(this.startZNumericUpDown)).EndInit();
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.startYNumericUpDown)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.startXNumericUpDown)).EndInit();
            this.groupBox2.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}

using System;
using System.Windows.Forms;
using Welvoro.Comm.Gui.UtilityControls;

namespace Welvoro.CoolSim.Forms.Views
{
    partial class RoomEditorView
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Designer

        private System.Windows.Forms.ToolTip m_tips;
        private System.Windows.Forms.TableLayoutPanel m_header;
        private System.Windows.Forms.Panel m_body;
        private System.Windows.Forms.TableLayoutPanel m_footer;
        private System.Windows.Forms.FlowLayoutPanel m_dialogBtns;
        private System.Windows.Forms.Label m_problem;
        private System.Windows.Forms.TableLayoutPanel adjacentRoomFields;
        private Welvoro.Comm.Gui.UtilityControls.FlatTabControl tabControl1;
        private System.Windows.Forms.TabPage tabPage1;
        private System.Windows.Forms.FlowLayoutPanel externalFlowRow;
        private System.Windows.Forms.CheckBox isExternalFLow;
        private System.Windows.Forms.TableLayoutPanel roomFloorPanel;
        private System.Windows.Forms.FlowLayoutPanel supplyReturnPanel;
        private System.Windows.Forms.RadioButton nonRaisedFloorCeilingPlenum;
        private System.Windows.Forms.RadioButton roomSupply;
        private System.Windows.Forms.RadioButton raisedFloorCeilingPlenum;
        private System.Windows.Forms.RadioButton roomReturn;
        private System.Windows.Forms.RadioButton nonRaisedFloorRadioButton;
        private System.Windows.Forms.RadioButton raisedFloorRadioButton;
        private System.Windows.Forms.TabPage tabPage2;
        private System.Windows.Forms.TabPage tabPage3;
        private System.Windows.Forms.TabPage tabPage4;
        private System.Windows.Forms.TabPage tabPage5;
        private System.Windows.Forms.Button externalFlowButton;
        private System.Windows.Forms.TextBox tileOffsetZtextBox;
        private System.Windows.Forms.TextBox tileOffsetXTextBox;
        private System.Windows.Forms.TextBox totalHeightTextBox;
        private System.Windows.Forms.TextBox supplyPlenumHeightTextBox;
        private System.Windows.Forms.TextBox roomHeightTextBox;
        private System.Windows.Forms.TextBox ceilingPlenumHeightTextBox;
        private System.Windows.Forms.TextBox dimZtextBox;
        private System.Windows.Forms.TextBox dimXtextBox;
        private System.Windows.Forms.Label tileOffsetZ;
        private System.Windows.Forms.Label tileOffsetX;
        private System.Windows.Forms.Label totalHeight;
        private System.Windows.Forms.Label ceilingPlenumHeight;
        private System.Windows.Forms.Label roomHeight;
        private System.Windows.Forms.Label supplyPlenumHeight;
        private System.Windows.Forms.Label dimensionZ;
        private System.Windows.Forms.Label dimensionX;
        private System.Windows.Forms.TableLayoutPanel densityFields;
        private System.Windows.Forms.TextBox densityTextBox;
        private System.Windows.Forms.TextBox altitudeTextBox;
        private System.Windows.Forms.RadioButton densityRadioButton;
        private System.Windows.Forms.RadioButton altitudeRadioButton;
        private System.Windows.Forms.NumericUpDown numericUpDownZ;
        private System.Windows.Forms.TextBox zAlphaTextBox;
        private System.Windows.Forms.RadioButton numericZRadioButton;
        private System.Windows.Forms.RadioButton alphaZRadioButton;
        private System.Windows.Forms.FlowLayoutPanel zLabelOrderRow;
        private System.Windows.Forms.RadioButton zaxisLabelDecreasing;
        private System.Windows.Forms.RadioButton zaxisLabelIncreasing;
        private System.Windows.Forms.NumericUpDown numericUpDownX;
        private System.Windows.Forms.TextBox xAlphaTextBox;
        private System.Windows.Forms.RadioButton numericXRadioButton;
        private System.Windows.Forms.RadioButton alphaXRadioButton;
        private System.Windows.Forms.FlowLayoutPanel xLabelOrderRow;
        private System.Windows.Forms.RadioButton xaxisLabelDecreasing;
        private System.Windows.Forms.RadioButton xaxisLabelIncreasing;
        private System.Windows.Forms.CheckBox showTilesCheckBox;
        private System.Windows.Forms.TextBox adjacentRoomTemperaturetextBox;
        private System.Windows.Forms.Label wallResistanceLabel;
        private System.Windows.Forms.Label adjacentRoomTemperaturelabel;
        private System.Windows.Forms.CheckBox AllWallsCheckBox;
        private System.Windows.Forms.TextBox wallResisTanceTextBox;
        private System.Windows.Forms.FlowLayoutPanel zLabelStartRow;
        private System.Windows.Forms.FlowLayoutPanel xLabelStartRow;
        private System.Windows.Forms.Button applyButton;
        private System.Windows.Forms.Button cancelButton;
        private System.Windows.Forms.ComboBox tileOffsetZUnitComboBox;
        private System.Windows.Forms.ComboBox tileOffsetXUnitComboBox;
        private System.Windows.Forms.ComboBox totalHeightUnitComboBox;
        private System.Windows.Forms.ComboBox ceilingPlenumHeightUnitComboBox;
        private System.Windows.Forms.ComboBox roomHeightUnitComboBox;
        private System.Windows.Forms.ComboBox supplyPlenumHeightUnitComboBox;
        private System.Windows.Forms.ComboBox dimensionZUnitComboBox;
        private System.Windows.Forms.ComboBox dimensionXUnitComboBox;
        private System.Windows.Forms.Button tileLeakageButton;
        private System.Windows.Forms.Button ceilingLeakageButton;
        private System.Windows.Forms.ComboBox densityComboBox;
        private System.Windows.Forms.ComboBox altitudeComboBox;
        private System.Windows.Forms.ComboBox wallResistanceUnitComboBox;
        private System.Windows.Forms.ComboBox adjacentRoomTempUnitComboBox;
        private System.Windows.Forms.TextBox roomNameTextBox;
        private System.Windows.Forms.Button RenameButton;
        private System.Windows.Forms.RadioButton sixtybysixty;
        private System.Windows.Forms.RadioButton twobytwo;
        private System.Windows.Forms.Button buttonClose;

        private const int ButtonHeight = 28;
        private const int ButtonMinWidth = 76;
        private const int FieldWidth = 116;
        private const int UnitWidth = 104;

        #region component builders

        private Button newButton(string name, string text, EventHandler click)
        {
            Button button = new Button {
                Name = name,
                Text = text,
                AutoSize = true,
                AutoSizeMode = AutoSizeMode.GrowOnly,
                MinimumSize = new System.Drawing.Size(ButtonMinWidth, ButtonHeight),
                Size = new System.Drawing.Size(ButtonMinWidth, ButtonHeight),
                Margin = new Padding(0, 0, 8, 0),
                Padding = new Padding(6, 0, 6, 0),
                UseVisualStyleBackColor = true};
            button.Click += click;
            DaylightTheme.StyleButton(button, false);
            return button;
        }

        // A heading over a group of settings; the first in a tab sits closer to the top.
        private static Label newCaption(string text, bool first = false)
        {
            return new Label {
                Text = text, AutoSize = true, Font = DaylightTheme.Strong, ForeColor = DaylightTheme.Ink,
                Margin = new Padding(0, first ? 2 : 16, 0, 6)};
        }

        private static Label newLabel(string name, string text)
        {
            return new Label { Name = name, Text = text, AutoSize = true };
        }

        private static TextBox newField(string name, EventHandler changed)
        {
            TextBox field = new TextBox { Name = name };
            field.TextChanged += changed;
            return field;
        }

        // A drop-down list of units.
        private static ComboBox newUnits(string name, object[] units, EventHandler changed)
        {
            ComboBox combo = new ComboBox {
                Name = name, DropDownStyle = ComboBoxStyle.DropDownList, FormattingEnabled = true};
            combo.Items.AddRange(units);
            combo.SelectedIndexChanged += changed;
            return combo;
        }

        private static RadioButton newRadio(string name, string text, EventHandler changed)
        {
            RadioButton radio = new RadioButton {
                Name = name, Text = text, AutoSize = true,
                Margin = new Padding(0, 2, 0, 2), UseVisualStyleBackColor = true};
            radio.CheckedChanged += changed;
            return radio;
        }

        private static CheckBox newCheck(string name, string text, EventHandler changed)
        {
            CheckBox check = new CheckBox {
                Name = name, Text = text, AutoSize = true,
                Margin = new Padding(0, 2, 0, 2), UseVisualStyleBackColor = true};
            check.CheckedChanged += changed;
            return check;
        }

        // Side by side, or one above another.
        private static FlowLayoutPanel newRow(string name, FlowDirection direction)
        {
            return new FlowLayoutPanel {
                Name = name, AutoSize = true, AutoSizeMode = AutoSizeMode.GrowAndShrink,
                FlowDirection = direction, WrapContents = false, Margin = new Padding(0)};
        }

        // One full-width column, docked to the top, one row per control.
        private static TableLayoutPanel newStack(string name)
        {
            return new TableLayoutPanel {
                Name = name, AutoSize = true, AutoSizeMode = AutoSizeMode.GrowAndShrink,
                ColumnCount = 1, Dock = DockStyle.Top, Margin = new Padding(0),
                ColumnStyles = { new ColumnStyle(SizeType.Percent, 100f) }};
        }

        // Adds the control as the next row of the stack.
        private static void stackAdd(TableLayoutPanel stack, Control control)
        {
            stack.RowStyles.Add(new RowStyle(SizeType.AutoSize));
            stack.Controls.Add(control, 0, stack.RowCount++);
        }

        // Three columns: label, field and unit.
        private static TableLayoutPanel newFields(string name)
        {
            return new TableLayoutPanel {
                Name = name, AutoSize = true, AutoSizeMode = AutoSizeMode.GrowAndShrink,
                ColumnCount = 3, Dock = DockStyle.Fill, Margin = new Padding(0),
                ColumnStyles = {
                    new ColumnStyle(SizeType.Percent, 100f),
                    new ColumnStyle(SizeType.Absolute, FieldWidth),
                    new ColumnStyle(SizeType.Absolute, UnitWidth)}};
        }

        // unit may be null, when the setting has none.
        private static void fieldsAdd(TableLayoutPanel grid, Control label, Control field, Control unit)
        {
            int row = grid.RowCount++;
            grid.RowStyles.Add(new RowStyle(SizeType.AutoSize));
            label.Anchor = AnchorStyles.Left;
            label.Margin = new Padding(0, 4, 8, 4);
            field.Anchor = AnchorStyles.Left | AnchorStyles.Right;
            field.Margin = new Padding(0, 4, 8, 4);
            grid.Controls.Add(label, 0, row);
            grid.Controls.Add(field, 1, row);
            if (unit != null) {
                unit.Anchor = AnchorStyles.Left | AnchorStyles.Right;
                unit.Margin = new Padding(0, 4, 0, 4);
                grid.Controls.Add(unit, 2, row);
            }
        }

        // A scrolling tab page holding one stack.
        private static TabPage newPage(string name, string text, TableLayoutPanel content)
        {
            return new TabPage {
                Name = name, Text = text, AutoScroll = true,
                Padding = new Padding(12, 8, 12, 8),
                BackColor = DaylightTheme.Surface, UseVisualStyleBackColor = false,
                Controls = { content }};
        }

        // Letters or numbers, and where the labels start.
        private FlowLayoutPanel newLabelStart(string name, RadioButton letters, TextBox letter,
                                              RadioButton numbers, NumericUpDown number)
        {
            letters.Anchor = AnchorStyles.Left;
            letters.Margin = new Padding(0, 2, 4, 2);
            letter.Anchor = AnchorStyles.Left;
            letter.Width = 36;
            letter.MaxLength = 1;
            letter.CharacterCasing = CharacterCasing.Upper;
            letter.Enabled = false;
            letter.Margin = new Padding(0, 2, 20, 2);
            numbers.Anchor = AnchorStyles.Left;
            numbers.Margin = new Padding(0, 2, 4, 2);
            number.Anchor = AnchorStyles.Left;
            number.Width = 64;
            number.Minimum = 1;
            number.Maximum = 999;
            number.Enabled = false;
            number.Margin = new Padding(0, 2, 0, 2);
            FlowLayoutPanel row = newRow(name, FlowDirection.LeftToRight);
            row.Controls.Add(letters);
            row.Controls.Add(letter);
            row.Controls.Add(numbers);
            row.Controls.Add(number);
            return row;
        }

        #endregion

        private void InitializeComponent()
        {
            object[] lengthUnits = new object[] { "m", "cm", "mm", "ft", "in", "U" };

            this.components = new System.ComponentModel.Container();
            m_tips = new ToolTip(components);
            DaylightToolTip.Style(m_tips);
            this.SuspendLayout();

            // The room's name and Rename along the top.
            roomNameTextBox = new TextBox {
                Name = "roomNameTextBox", Font = DaylightTheme.Title, BorderStyle = BorderStyle.FixedSingle,
                Anchor = AnchorStyles.Left | AnchorStyles.Right, Margin = new Padding(0, 0, 8, 0)};
            roomNameTextBox.TextChanged += new EventHandler(roomNameTextBox_TextChanged);
            RenameButton = newButton("RenameButton", "Rename", new EventHandler(RenameButton_Click));
            RenameButton.Anchor = AnchorStyles.Left;
            RenameButton.Margin = new Padding(0);
            m_tips.SetToolTip(RenameButton, "Rename the room (Enter)");

            m_header = new TableLayoutPanel {
                Name = "m_header", Dock = DockStyle.Top, Height = 56,
                Padding = new Padding(16, 12, 16, 12),
                ColumnCount = 2, RowCount = 1, BackColor = DaylightTheme.Surface, TabIndex = 0};
            m_header.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100F));
            m_header.ColumnStyles.Add(new ColumnStyle(SizeType.AutoSize));
            m_header.RowStyles.Add(new RowStyle(SizeType.Percent, 100F));
            m_header.Controls.Add(roomNameTextBox, 0, 0);
            m_header.Controls.Add(RenameButton, 1, 0);
            m_header.Paint += m_header_Paint;

            raisedFloorRadioButton = newRadio("raisedFloorRadioButton", "Through a raised floor",
                                              new EventHandler(raisedFloorRadioButton_CheckedChanged));
            raisedFloorRadioButton.CheckedChanged += new EventHandler(syncReturnChoices);
            nonRaisedFloorRadioButton = newRadio("nonRaisedFloorRadioButton", "Directly into the room",
                                                 new EventHandler(nonRaisedFloorRadioButton_CheckedChanged));
            roomReturn = newRadio("roomReturn", "Directly through the room",
                                  new EventHandler(roomReturn_CheckedChanged));
            roomSupply = newRadio("roomSupply", "Directly through the room",
                                  new EventHandler(roomSupply_CheckedChanged));

            raisedFloorCeilingPlenum = newRadio("raisedFloorCeilingPlenum", "Through a ceiling plenum",
                                                new EventHandler(raisedFloorCeilingPlenum_CheckedChanged));
            nonRaisedFloorCeilingPlenum = newRadio("nonRaisedFloorCeilingPlenum", "Through a ceiling plenum",
                                                   new EventHandler(nonRaisedFloorCeilingPlenum_CheckedChanged));

            supplyReturnPanel = newRow("supplyReturnPanel", FlowDirection.TopDown);
            supplyReturnPanel.Controls.Add(roomReturn);
            supplyReturnPanel.Controls.Add(roomSupply);
            supplyReturnPanel.Controls.Add(raisedFloorCeilingPlenum);
            supplyReturnPanel.Controls.Add(nonRaisedFloorCeilingPlenum);

            roomFloorPanel = newStack("roomFloorPanel");
            roomFloorPanel.Dock = DockStyle.Fill;
            stackAdd(roomFloorPanel, newCaption("Supply air", first: true));
            stackAdd(roomFloorPanel, raisedFloorRadioButton);
            stackAdd(roomFloorPanel, nonRaisedFloorRadioButton);
            stackAdd(roomFloorPanel, newCaption("Return air"));
            stackAdd(roomFloorPanel, supplyReturnPanel);

            isExternalFLow = newCheck("isExternalFLow", "External flow simulation",
                                      new EventHandler(isExternalFLow_CheckedChanged));
            externalFlowButton = newButton("externalFlowButton", "External Flow Settings…",
                                           new EventHandler(externalFlowButton_Click));
            externalFlowButton.Margin = new Padding(0, 6, 0, 0);
            m_tips.SetToolTip(externalFlowButton, "The domain around the building and the wind");
            externalFlowRow = newRow("externalFlowRow", FlowDirection.TopDown);
            externalFlowRow.Controls.Add(isExternalFLow);
            externalFlowRow.Controls.Add(externalFlowButton);

            TableLayoutPanel layoutStack = newStack("layoutStack");
            stackAdd(layoutStack, roomFloorPanel);
            stackAdd(layoutStack, newCaption("External flow"));
            stackAdd(layoutStack, externalFlowRow);
            tabPage1 = newPage("tabPage1", "Layout", layoutStack);

            // The room's own extents, then the plenums'.
            dimensionX = newLabel("dimensionX", "Size along X");
            dimXtextBox = newField("dimXtextBox", new EventHandler(dimXtextBox_TextChanged));
            dimensionXUnitComboBox = newUnits("dimensionXUnitComboBox", lengthUnits,
                                              new EventHandler(dimensionXUnitComboBox_SelectedIndexChanged));
            dimensionZ = newLabel("dimensionZ", "Size along Z");
            dimZtextBox = newField("dimZtextBox", new EventHandler(dimZtextBox_TextChanged));
            dimensionZUnitComboBox = newUnits("dimensionZUnitComboBox", lengthUnits,
                                              new EventHandler(dimensionZUnitComboBox_SelectedIndexChanged));
            roomHeight = newLabel("roomHeight", "Room height");
            roomHeightTextBox = newField("roomHeightTextBox", new EventHandler(roomHeightTextBox_TextChanged));
            roomHeightUnitComboBox = newUnits("roomHeightUnitComboBox", lengthUnits,
                                              new EventHandler(roomHeightUnitComboBox_SelectedIndexChanged));

            TableLayoutPanel roomFields = newFields("roomFields");
            fieldsAdd(roomFields, dimensionX, dimXtextBox, dimensionXUnitComboBox);
            fieldsAdd(roomFields, dimensionZ, dimZtextBox, dimensionZUnitComboBox);
            fieldsAdd(roomFields, roomHeight, roomHeightTextBox, roomHeightUnitComboBox);

            // The total height is shown but cannot be set.
            supplyPlenumHeight = newLabel("supplyPlenumHeight", "Supply plenum height");
            supplyPlenumHeightTextBox = newField("supplyPlenumHeightTextBox",
                                                 new EventHandler(supplyPlenumHeightTextBox_TextChanged));
            supplyPlenumHeightUnitComboBox = newUnits("supplyPlenumHeightUnitComboBox", lengthUnits,
                                                      new EventHandler(comboBox3_SelectedIndexChanged));
            ceilingPlenumHeight = newLabel("ceilingPlenumHeight", "Ceiling plenum height");
            ceilingPlenumHeightTextBox = newField("ceilingPlenumHeightTextBox",
                                                  new EventHandler(ceilingPlenumHeightTextBox_TextChanged));
            ceilingPlenumHeightUnitComboBox = newUnits("ceilingPlenumHeightUnitComboBox", lengthUnits,
                                                       new EventHandler(ceilingPlenumHeightUnitComboBox_SelectedIndexChanged));
            totalHeight = newLabel("totalHeight", "Total height");
            totalHeightTextBox = newField("totalHeightTextBox", new EventHandler(totalHeightTextBox_TextChanged));
            totalHeightTextBox.Enabled = false;
            totalHeightUnitComboBox = newUnits("totalHeightUnitComboBox", lengthUnits,
                                               new EventHandler(totalHeightUnitComboBox_SelectedIndexChanged));
            m_tips.SetToolTip(totalHeightTextBox, "Supply plenum, room and ceiling plenum together");

            TableLayoutPanel plenumFields = newFields("plenumFields");
            fieldsAdd(plenumFields, supplyPlenumHeight, supplyPlenumHeightTextBox, supplyPlenumHeightUnitComboBox);
            fieldsAdd(plenumFields, ceilingPlenumHeight, ceilingPlenumHeightTextBox, ceilingPlenumHeightUnitComboBox);
            fieldsAdd(plenumFields, totalHeight, totalHeightTextBox, totalHeightUnitComboBox);

            TableLayoutPanel geometryStack = newStack("geometryStack");
            stackAdd(geometryStack, newCaption("Room", first: true));
            stackAdd(geometryStack, roomFields);
            stackAdd(geometryStack, newCaption("Plenums"));
            stackAdd(geometryStack, plenumFields);
            tabPage2 = newPage("tabPage2", "Geometry", geometryStack);

            altitudeRadioButton = newRadio("altitudeRadioButton", "Altitude above sea level",
                                           new EventHandler(altitudeRadioButton_CheckedChanged));
            altitudeTextBox = newField("altitudeTextBox", new EventHandler(altitudeTextBox_TextChanged));
            altitudeComboBox = newUnits("altitudeComboBox", lengthUnits,
                                        new EventHandler(altitudeComboBox_SelectedIndexChanged));
            densityRadioButton = newRadio("densityRadioButton", "Density",
                                          new EventHandler(densityRadioButton_CheckedChanged));
            densityTextBox = newField("densityTextBox", new EventHandler(densityTextBox_TextChanged));
            densityComboBox = newUnits("densityComboBox",
                                       new object[] { "kg/m3", "g/cm3", "lbm/ft3", "lbm/gal", "lbm/in3", "grain/ft3" },
                                       new EventHandler(densityComboBox_SelectedIndexChanged));

            densityFields = newFields("densityFields");
            fieldsAdd(densityFields, altitudeRadioButton, altitudeTextBox, altitudeComboBox);
            fieldsAdd(densityFields, densityRadioButton, densityTextBox, densityComboBox);

            tileLeakageButton = newButton("tileLeakageButton", "Tile Leakage…", new EventHandler(tileLeakageButton_Click));
            m_tips.SetToolTip(tileLeakageButton, "Air that escapes between the floor tiles");
            ceilingLeakageButton = newButton("ceilingLeakageButton", "Ceiling Leakage…", new EventHandler(ceilingLeakageButton_Click));
            ceilingLeakageButton.Margin = new Padding(0);
            m_tips.SetToolTip(ceilingLeakageButton, "Air that escapes between the ceiling tiles");
            FlowLayoutPanel leakageRow = newRow("leakageRow", FlowDirection.LeftToRight);
            leakageRow.Controls.Add(tileLeakageButton);
            leakageRow.Controls.Add(ceilingLeakageButton);

            TableLayoutPanel airStack = newStack("airStack");
            stackAdd(airStack, newCaption("Air density", first: true));
            stackAdd(airStack, densityFields);
            stackAdd(airStack, newCaption("Leakage"));
            stackAdd(airStack, leakageRow);
            tabPage3 = newPage("tabPage3", "Air & Leakage", airStack);

            // The two tile sizes, side by side.
            twobytwo = newRadio("twobytwo", "2 ft × 2 ft", new EventHandler(twobytwo_CheckedChanged));
            twobytwo.Margin = new Padding(0, 2, 16, 2);
            sixtybysixty = newRadio("sixtybysixty", "60 cm × 60 cm", new EventHandler(sixtybysixty_CheckedChanged));
            FlowLayoutPanel tileSizeRow = newRow("tileSizeRow", FlowDirection.LeftToRight);
            tileSizeRow.Anchor = AnchorStyles.Left;
            tileSizeRow.Margin = new Padding(0, 4, 0, 4);
            tileSizeRow.Controls.Add(twobytwo);
            tileSizeRow.Controls.Add(sixtybysixty);

            Label tileSize = newLabel("tileSize", "Tile size");
            tileSize.Anchor = AnchorStyles.Left;
            tileSize.Margin = new Padding(0, 4, 8, 4);

            tileOffsetX = newLabel("tileOffsetX", "Grid offset along X");
            tileOffsetXTextBox = newField("tileOffsetXTextBox", new EventHandler(tileOffsetXTextBox_TextChanged));
            tileOffsetXUnitComboBox = newUnits("tileOffsetXUnitComboBox", lengthUnits,
                                               new EventHandler(tileOffsetXUnitComboBox_SelectedIndexChanged));
            tileOffsetZ = newLabel("tileOffsetZ", "Grid offset along Z");
            tileOffsetZtextBox = newField("tileOffsetZtextBox", new EventHandler(tileOffsetZtextBox_TextChanged));
            tileOffsetZUnitComboBox = newUnits("tileOffsetZUnitComboBox", lengthUnits,
                                               new EventHandler(tileOffsetZUnitComboBox_SelectedIndexChanged));
            m_tips.SetToolTip(tileOffsetXTextBox, "Where the first tile edge sits, measured from the room's corner");
            m_tips.SetToolTip(tileOffsetZtextBox, "Where the first tile edge sits, measured from the room's corner");

            TableLayoutPanel tileFields = newFields("tileFields");
            tileFields.RowStyles.Add(new RowStyle(SizeType.AutoSize));
            tileFields.Controls.Add(tileSize, 0, tileFields.RowCount);
            tileFields.Controls.Add(tileSizeRow, 1, tileFields.RowCount);
            tileFields.SetColumnSpan(tileSizeRow, 2);
            tileFields.RowCount++;
            fieldsAdd(tileFields, tileOffsetX, tileOffsetXTextBox, tileOffsetXUnitComboBox);
            fieldsAdd(tileFields, tileOffsetZ, tileOffsetZtextBox, tileOffsetZUnitComboBox);

            showTilesCheckBox = newCheck("showTilesCheckBox", "Show tiles", new EventHandler(showTilesCheckBox_CheckedChanged));
            showTilesCheckBox.Margin = new Padding(0, 6, 0, 2);

            alphaXRadioButton = newRadio("alphaXRadioButton", "Letters from", new EventHandler(alphaXRadioButton_CheckedChanged));
            xAlphaTextBox = newField("xAlphaTextBox", new EventHandler(xAlphaTextBox_TextChanged));
            numericXRadioButton = newRadio("numericXRadioButton", "Numbers from", new EventHandler(numericXRadioButton_CheckedChanged));
            numericUpDownX = new NumericUpDown { Name = "numericUpDownX" };
            numericUpDownX.ValueChanged += new EventHandler(numericUpDownX_ValueChanged);
            xLabelStartRow = newLabelStart("xLabelStartRow", alphaXRadioButton, xAlphaTextBox, numericXRadioButton, numericUpDownX);
            xaxisLabelIncreasing = newRadio("xaxisLabelIncreasing", "Increasing", new EventHandler(xaxisLabelIncreasing_CheckedChanged));
            xaxisLabelIncreasing.Margin = new Padding(0, 2, 16, 2);
            xaxisLabelDecreasing = new RadioButton { Name = "xaxisLabelDecreasing", Text = "Decreasing", AutoSize = true,
                                                     Margin = new Padding(0, 2, 0, 2), UseVisualStyleBackColor = true };
            xLabelOrderRow = newRow("xLabelOrderRow", FlowDirection.LeftToRight);
            xLabelOrderRow.Margin = new Padding(0, 0, 0, 8);
            xLabelOrderRow.Controls.Add(xaxisLabelIncreasing);
            xLabelOrderRow.Controls.Add(xaxisLabelDecreasing);

            alphaZRadioButton = newRadio("alphaZRadioButton", "Letters from", new EventHandler(alphaZRadioButton_CheckedChanged));
            zAlphaTextBox = newField("zAlphaTextBox", new EventHandler(textBox1_TextChanged));
            numericZRadioButton = newRadio("numericZRadioButton", "Numbers from", new EventHandler(numericZRadioButton_CheckedChanged));
            numericUpDownZ = new NumericUpDown { Name = "numericUpDownZ" };
            numericUpDownZ.ValueChanged += new EventHandler(numericUpDownZ_ValueChanged);
            zLabelStartRow = newLabelStart("zLabelStartRow", alphaZRadioButton, zAlphaTextBox, numericZRadioButton, numericUpDownZ);
            zaxisLabelIncreasing = new RadioButton { Name = "zaxisLabelIncreasing", Text = "Increasing", AutoSize = true,
                                                     Margin = new Padding(0, 2, 16, 2), UseVisualStyleBackColor = true };
            zaxisLabelDecreasing = new RadioButton { Name = "zaxisLabelDecreasing", Text = "Decreasing", AutoSize = true,
                                                     Margin = new Padding(0, 2, 0, 2), UseVisualStyleBackColor = true };
            zLabelOrderRow = newRow("zLabelOrderRow", FlowDirection.LeftToRight);
            zLabelOrderRow.Controls.Add(zaxisLabelIncreasing);
            zLabelOrderRow.Controls.Add(zaxisLabelDecreasing);

            // Each axis: where its labels start, and below that their direction.
            TableLayoutPanel labelFields = new TableLayoutPanel {
                Name = "labelFields", AutoSize = true, AutoSizeMode = AutoSizeMode.GrowAndShrink,
                ColumnCount = 2, Dock = DockStyle.Fill, Margin = new Padding(0)};
            labelFields.ColumnStyles.Add(new ColumnStyle(SizeType.AutoSize));
            labelFields.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100F));
            Label alongX = newLabel("alongX", "Along X");
            Label alongZ = newLabel("alongZ", "Along Z");
            foreach (Label label in new Label[] { alongX, alongZ }) {
                label.Anchor = AnchorStyles.Left;
                label.Margin = new Padding(0, 2, 16, 2);
            }
            for (int index = 0; index < 4; index++) {
                labelFields.RowStyles.Add(new RowStyle(SizeType.AutoSize));
            }
            labelFields.RowCount = 4;
            labelFields.Controls.Add(alongX, 0, 0);
            labelFields.Controls.Add(xLabelStartRow, 1, 0);
            labelFields.Controls.Add(xLabelOrderRow, 1, 1);
            labelFields.Controls.Add(alongZ, 0, 2);
            labelFields.Controls.Add(zLabelStartRow, 1, 2);
            labelFields.Controls.Add(zLabelOrderRow, 1, 3);

            TableLayoutPanel tilesStack = newStack("tilesStack");
            stackAdd(tilesStack, newCaption("Tile grid", first: true));
            stackAdd(tilesStack, tileFields);
            stackAdd(tilesStack, showTilesCheckBox);
            stackAdd(tilesStack, newCaption("Tile labels"));
            stackAdd(tilesStack, labelFields);
            tabPage4 = newPage("tabPage4", "Tiles", tilesStack);

            // Whether the walls let heat through to the rooms around, and what those rooms are
            // like. The two settings below are enabled only when it does.
            AllWallsCheckBox = newCheck("AllWallsCheckBox", "Allow heat transfer through the walls",
                                        new EventHandler(AllWallsCheckBox_CheckedChanged));
            AllWallsCheckBox.Margin = new Padding(0, 2, 0, 6);
            wallResistanceLabel = newLabel("wallResistanceLabel", "Wall thermal resistance");
            wallResisTanceTextBox = newField("wallResisTanceTextBox", new EventHandler(wallResisTanceTextBox_TextChanged));
            wallResistanceUnitComboBox = newUnits("wallResistanceUnitComboBox",
                                                  new object[] { "m2-K/W", "h-ft2-F/Btu", "h-ft2-C/kcal" },
                                                  new EventHandler(wallResistanceUnitComboBox_SelectedIndexChanged));
            adjacentRoomTemperaturelabel = newLabel("adjacentRoomTemperaturelabel", "Adjacent room temperature");
            adjacentRoomTemperaturetextBox = newField("adjacentRoomTemperaturetextBox", new EventHandler(textBox2_TextChanged));
            adjacentRoomTempUnitComboBox = newUnits("adjacentRoomTempUnitComboBox", new object[] { "K", "R", "F", "C" },
                                                    new EventHandler(adjacentRoomTempUnitComboBox_SelectedIndexChanged));

            adjacentRoomFields = newFields("adjacentRoomFields");
            adjacentRoomFields.Enabled = false;
            fieldsAdd(adjacentRoomFields, wallResistanceLabel, wallResisTanceTextBox, wallResistanceUnitComboBox);
            fieldsAdd(adjacentRoomFields, adjacentRoomTemperaturelabel, adjacentRoomTemperaturetextBox, adjacentRoomTempUnitComboBox);

            TableLayoutPanel wallsStack = newStack("wallsStack");
            stackAdd(wallsStack, newCaption("Adjacent rooms", first: true));
            stackAdd(wallsStack, AllWallsCheckBox);
            stackAdd(wallsStack, adjacentRoomFields);
            tabPage5 = newPage("tabPage5", "Walls", wallsStack);

            tabControl1 = new Welvoro.Comm.Gui.UtilityControls.FlatTabControl { Name = "tabControl1", Dock = DockStyle.Fill };
            tabControl1.Controls.Add(tabPage1);
            tabControl1.Controls.Add(tabPage2);
            tabControl1.Controls.Add(tabPage3);
            tabControl1.Controls.Add(tabPage4);
            tabControl1.Controls.Add(tabPage5);

            m_body = new Panel {
                Name = "m_body", Dock = DockStyle.Fill,
                Padding = new Padding(12, 8, 12, 12),
                BackColor = DaylightTheme.Surface, TabIndex = 1};
            m_body.Controls.Add(tabControl1);

            // Ok is Apply and closing; Esc is Cancel.
            buttonClose = newButton("buttonClose", "OK", new EventHandler(buttonClose_Click));
            DaylightTheme.SetPrimary(buttonClose, true);
            m_tips.SetToolTip(buttonClose, "OK (Ctrl+Enter)");
            cancelButton = newButton("cancelButton", "Cancel", new EventHandler(cancelButton_Click));
            cancelButton.DialogResult = DialogResult.Cancel;
            m_tips.SetToolTip(cancelButton, "Cancel (Esc)");
            applyButton = newButton("applyButton", "Apply", new EventHandler(applyButton_Click));
            applyButton.Margin = new Padding(0);

            m_dialogBtns = newRow("m_dialogBtns", FlowDirection.LeftToRight);
            m_dialogBtns.Anchor = AnchorStyles.Right;
            m_dialogBtns.Margin = new Padding(12, 0, 0, 0);
            m_dialogBtns.BackColor = DaylightTheme.Ground;
            m_dialogBtns.Controls.Add(buttonClose);
            m_dialogBtns.Controls.Add(cancelButton);
            m_dialogBtns.Controls.Add(applyButton);

            // A value that will not convert is reported here, in the danger colour.
            m_footer = new TableLayoutPanel {
                Name = "m_footer", Dock = DockStyle.Bottom, Height = 53,
                Padding = new Padding(16, 12, 16, 12),
                ColumnCount = 2, RowCount = 1, BackColor = DaylightTheme.Ground, TabIndex = 2};
            m_footer.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100F));
            m_footer.ColumnStyles.Add(new ColumnStyle(SizeType.AutoSize));
            m_footer.RowStyles.Add(new RowStyle(SizeType.Percent, 100F));
            m_problem = new Label {
                Name = "m_problem", Dock = DockStyle.Fill, Margin = new Padding(0),
                TextAlign = System.Drawing.ContentAlignment.MiddleLeft,
                ForeColor = DaylightTheme.Danger};
            m_footer.Controls.Add(m_problem, 0, 0);
            m_footer.Controls.Add(m_dialogBtns, 1, 0);
            m_footer.Paint += m_footer_Paint;

            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.ClientSize = new System.Drawing.Size(480, 480);
            this.MinimumSize = new System.Drawing.Size(480, 420);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.CancelButton = cancelButton;
            this.Name = "RoomEditorView";
            this.Text = "Room Editor";
            this.Font = DaylightTheme.Body;
            this.Controls.Add(m_body);
            this.Controls.Add(m_footer);
            this.Controls.Add(m_header);
            syncReturnChoices(this, EventArgs.Empty);

            // Editing any number field clears the reported problem.
            foreach (var entry in numberFields()) {
                entry.field.TextChanged += (s, args) => m_problem.Text = string.Empty;
            }
            this.ResumeLayout(false);
        }

        #endregion
    }
}

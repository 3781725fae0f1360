/*
 * Edits one velocity inlet or outlet in a Windows Forms dialog: its name, plane, start position,
 * dimensions, flow rate, temperature, pressure and flow direction. The dialog talks to its
 * controller only through named commands. HandleCommandEvent receives a command name with a data
 * dictionary and writes the values into controls. The control event handlers pack the current text
 * and unit selections into dictionaries and send them out through FireViewPropertyChanged.
 * updateAndShowDialog has to run first with the full data set, because it fills the unit combos,
 * the plane and the on-wall items that the later handlers read. Writing a control from controller
 * data raises that control's own change event when the value differs, so many incoming updates go
 * back out as fresh commands.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Welvoro.Comm.Context;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.Comm.Commands;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Base;

namespace Welvoro.CoolSim.Forms.Views
{
  /// <summary>
  /// Extends ViewBase, which supplies Context, CreateCommandEventArgs and FireViewPropertyChanged.
  /// All outgoing traffic is built from those members.
  /// </summary>
  public class VelocityInletOutletEditorView : ViewBase
  {
    #region Fields
    /// <summary>
    /// Holds the designer components. Dispose releases it only when it is not null.
    /// </summary>
    private IContainer components;
    private System.Windows.Forms.TextBox VelocityIONametextbox;
    private System.Windows.Forms.Label inletNameLabel;
    private System.Windows.Forms.Button renameButton;
    private System.Windows.Forms.TabControl tabControl1;
    private System.Windows.Forms.TabPage tabPage1;
    /// <summary>
    /// Parent of the three dimension boxes and their unit combos. setPlane and updateDimensions
    /// disable the box for the axis that is normal to the chosen plane.
    /// </summary>
    private GroupBox VelocittyIODimensionGroupBox;
    private System.Windows.Forms.TabPage tabPage2;
    private System.Windows.Forms.GroupBox OutletGroupBox;
    private System.Windows.Forms.ComboBox pressureUnitcomboBox;
    private System.Windows.Forms.Label pressureTextBoxlabel;
    private System.Windows.Forms.TextBox pressureTextBox;
    private System.Windows.Forms.RadioButton OutletradioButton;
    private System.Windows.Forms.RadioButton InletradioButton;
    private System.Windows.Forms.GroupBox inletGroupBox;
    private System.Windows.Forms.ComboBox airFlowRateUnitComboBox;
    private System.Windows.Forms.TextBox airFlowRatetextBox;
    private System.Windows.Forms.Label airFlowRateLabel;
    /// <summary>
    /// Disabled in the designer and has no TextChanged handler, so its value only ever comes from
    /// the controller and is never echoed back.
    /// </summary>
    private System.Windows.Forms.TextBox velocitytextBox;
    private System.Windows.Forms.Label velocityTextBoxLabel;
    private System.Windows.Forms.GroupBox flowDirectiongroupBox;
    /// <summary>
    /// Ranges over -360 to 360 with a SmallChange of 15, the same span as angle1numericUpDown.
    /// Because the spans match, the value copied between the two always fits.
    /// </summary>
    private System.Windows.Forms.TrackBar rotationAngle1trackBar;
    private System.Windows.Forms.Label rotationAngle1Label;
    private System.Windows.Forms.NumericUpDown angle1numericUpDown;
    private System.Windows.Forms.RadioButton specifyAngleButton;
    private System.Windows.Forms.RadioButton normalToSurfaceradioButton;
    private System.Windows.Forms.ComboBox temperatureUnitcomboBox;
    private System.Windows.Forms.TextBox temperaturetextBox;
    private System.Windows.Forms.Label temperatureTextBoxLabel;
    private System.Windows.Forms.ComboBox velocityUnitComboBox;
    private System.Windows.Forms.TrackBar rotationAngle2trackBar;
    private System.Windows.Forms.NumericUpDown angle2numericUpDown;
    private System.Windows.Forms.Label rotationAngle2Label;
    private System.Windows.Forms.Button OkButton;
    private System.Windows.Forms.Button closeButton;
    private System.Windows.Forms.ComboBox dimensionZUnitComboBox;
    private System.Windows.Forms.ComboBox dimensionYUnitComboBox;
    private System.Windows.Forms.ComboBox dimensionXUnitComboBox;
    private System.Windows.Forms.TextBox dimensionZtextBox;
    private System.Windows.Forms.TextBox dimensionYtextBox;
    private System.Windows.Forms.TextBox dimensionXtextBox;
    private System.Windows.Forms.Label DimensionZlabel;
    private System.Windows.Forms.Label DimensionYlabel;
    private System.Windows.Forms.Label DimensionXlabel;
    /// <summary>
    /// Sits at the same location and size as InsideRoomgroupBox. The radio handlers show exactly
    /// one of the two at a time.
    /// </summary>
    private System.Windows.Forms.GroupBox OnRoomWallgroupBox;
    /// <summary>
    /// Filled by setOnRoomParamters with two items, "0" and the Z extent of the range. The X and Y
    /// combos are filled the same way with their own extents.
    /// </summary>
    private System.Windows.Forms.ComboBox OnRoomWallStartZComboBox;
    private ComboBox OnRoomWallStartYComboBox;
    private ComboBox OnRoomWallStartXComboBox;
    private System.Windows.Forms.ComboBox OnRoomWallStartZUnitcombobox;
    private System.Windows.Forms.ComboBox OnRoomWallStartYUnitcombobox;
    private System.Windows.Forms.ComboBox OnRoomWallStartXUnitcombobox;
    private System.Windows.Forms.TextBox OnRoomWallStartZtextBox;
    private System.Windows.Forms.TextBox OnRoomWallStartYtextBox;
    private System.Windows.Forms.TextBox OnRoomWallStartXtextBox;
    private System.Windows.Forms.Label OnRoomWallStartZlabel;
    private System.Windows.Forms.Label OnRoomWallStartYlabel;
    private System.Windows.Forms.Label OnRoomWallStartXlabel;
    private System.Windows.Forms.GroupBox InsideRoomgroupBox;
    private System.Windows.Forms.ComboBox StartZUnitcomboBox;
    private System.Windows.Forms.ComboBox StartYUnitcomboBox;
    private System.Windows.Forms.ComboBox StartXUnitcomboBox;
    private System.Windows.Forms.TextBox inRoomStartZtextBox;
    private System.Windows.Forms.TextBox inRoomStartYtextBox;
    private System.Windows.Forms.TextBox inRoomStartXtextBox;
    private System.Windows.Forms.Label inRoomStartZlabel;
    private System.Windows.Forms.Label inRoomStartYlabel;
    private System.Windows.Forms.Label inRoomStartXlabel;
    private System.Windows.Forms.RadioButton inRoomWallradioButton;
    private System.Windows.Forms.RadioButton onRoomWallradioButton;
    /// <summary>
    /// Its items are XY, YZ and XZ in that order. The switches in setOnRoomParamtersWrtPlane and
    /// setOnRoomParamters rely on the indices 0, 1 and 2 matching that order.
    /// </summary>
    private System.Windows.Forms.ComboBox planecomboBox;
    private System.Windows.Forms.Label planeComboBoxlabel;
    private System.Windows.Forms.CheckBox reverseFlowDirectionCheckBox;
    private System.Windows.Forms.Label label1;
    /// <summary>
    /// Placed one pixel left of renameButton at the same height. The two buttons swap which one is
    /// on top via BringToFront as the name goes in and out of edit mode.
    /// </summary>
    private System.Windows.Forms.Button AcceptButton;
    #endregion

    #region Constructors
    /// <summary>
    /// Builds the controls first, because the mode check below reads and changes them.
    /// </summary>
    public VelocityInletOutletEditorView(ICommContext context)
      : base(context)
    {
      InitializeComponent();

      // Beta mode exposes the choice between on-wall and in-room placement. Otherwise in-room
      // placement is forced and the choice is hidden.
      if (Context.CurrentApplication.IsRunningInBetaMode(Context))
      {
        onRoomWallradioButton.Visible = true;
        inRoomWallradioButton.Visible = true;
      }
      else
      {
        // Setting Checked fires the radio CheckedChanged handlers during construction. The in-room
        // handler then tries to parse the three start boxes. Only X starts with "0", so the empty
        // Y and Z boxes throw and its catch sends nothing.
        onRoomWallradioButton.Checked = false;
        inRoomWallradioButton.Checked = true;

        onRoomWallradioButton.Visible = false;
        inRoomWallradioButton.Visible = false;
        // Sets the group visibility directly, so the layout is right even if a CheckedChanged
        // handler did not run.
        OnRoomWallgroupBox.Visible = false;
        InsideRoomgroupBox.Visible = true;
      }

    }
    #endregion

    #region IView
    /// <summary>
    /// Dispatches controller commands by name. Unknown names are ignored.
    /// </summary>
    public override void HandleCommandEvent(IModel sender, CommandEventArgs args)
    {
       
      // Each case passes args.Data to one private update method. An unmatched name falls through
      // the switch and does nothing.
      switch (args.CommandName)
      {
        case "UpdateAndShowDialog":
          updateAndShowDialog(args.Data);
          break;
        case "UpdateDimensionXValue":
          updateDimensionXValue(args.Data);
          break;
        case "UpdateDimensionYValue":
          updateDimensionYValue(args.Data);
          break;
        case "UpdateDimensionZValue":
          updateDimensionZValue(args.Data);
          break;
        case "UpdateInRoomStartXValue":
          updateInRoomStartXValue(args.Data);
          break;
        case "UpdateInRoomStartYValue":
          updateInRoomStartYValue(args.Data);
          break;
        case "UpdateInRoomStartZValue":
          updateInRoomStartZValue(args.Data);
          break;
        case "UpdateAirFlowRateValue":
          updateAirFlowRateValue(args.Data);
          break;
        case "UpdateVelocityValue":
          updateVelocityValue(args.Data);
          break;
        case "UpdateTemperatureValue":
          updateTemperatureValue(args.Data);
          break;
        case "UpdatePressureValue":
          updatePressureValue(args.Data);
          break;
        case "UpdateDimensions":
          updateDimensions(args.Data);
          break;
        case "UpdateAirVelocityWrtFlowRate":
          updateAirVelocityWrtFlowRate(args.Data);
          break;
        case "UpdateAirVelocityWrtPressure":
          updateAirVelocityWrtPressure(args.Data);
          break;
        case "UpdateVelocityWrtDimension":
          updateVelocityWrtDimension(args.Data);
          break;
        case "UpdateOnRoomWallStartZ":
          updateOnRoomWallStartZ(args.Data);
          break;
        case "UpdateOnRoomWallStartY":
          updateOnRoomWallStartY(args.Data);
          break;
        case "UpdateOnRoomWallStartX":
          updateOnRoomWallStartX(args.Data);
          break;
        case "UpdateOnRoomWallPosition":
          updateOnRoomWallPosition(args.Data);
          break;
        // The model refuses an empty name.
        case "InValid":
          Welvoro.Comm.Gui.UtilityControls.DaylightMessageBox.Show("Some values aren't valid.\nCheck the entries, then try again.", "CoolSim", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
          break;

      }
    }

    /// <summary>
    /// Rejects the whole payload unless every checked key is present with the expected type. If any
    /// one is missing or mistyped, no control changes and the dialog is not shown.
    /// </summary>
    private void updateAndShowDialog(Dictionary<string, object> data)
    {
      if (data.ContainsKey("VelocityIOName") && data["VelocityIOName"] is String &&
        data.ContainsKey("StartPosition") && data["StartPosition"] is TripletComm &&
        data.ContainsKey("Dimension") && data["Dimension"] is TripletComm &&
        data.ContainsKey("Unit") && data["Unit"] is string && data.ContainsKey("PressureUnit") && data["PressureUnit"] is string &&
        data.ContainsKey("FlowRateUnit") && data["FlowRateUnit"] is string && data.ContainsKey("AirTempUnit") && data["AirTempUnit"] is string &&
        data.ContainsKey("RangeValue") && data["RangeValue"] is CBTriple<double> && data.ContainsKey("Plane") && data["Plane"] is String &&
        data.ContainsKey("PressureData") && data["PressureData"] is double && data.ContainsKey("AirFlowRateData") && data["AirFlowRateData"] is double &&
        data.ContainsKey("AirTempData") && data["AirTempData"] is double && data.ContainsKey("VelocityUnit") && data["VelocityUnit"] is String &&
        data.ContainsKey("VelocityData") && data["VelocityData"] is double && data.ContainsKey("UnitVectorData") && data["UnitVectorData"] is NormalVectorComm &&
        data.ContainsKey("IOStatus") && data["IOStatus"] is bool && data.ContainsKey("OnRoomStatus") && data["OnRoomStatus"] is bool &&
        data.ContainsKey("NormalToSurfaceStatus") && data["NormalToSurfaceStatus"] is bool)
      {
        // Fills the controls in order. Each unit or plane selection and each text write can fire
        // its own change handler, which sends a command back to the controller.
        VelocityIONametextbox.Text = data["VelocityIOName"] as string;

        string plane = data["Plane"] as string;
        // Runs before the on-wall setup, because setOnRoomParamters reads
        // planecomboBox.SelectedIndex to decide which on-wall combo to show.
        setPlane(plane);

        string dimUnit = data["Unit"] as string;
        setLengthUnit(dimUnit);

        string presUnit = data["PressureUnit"] as string;
        setPressureUnit(presUnit);

        double presValue = (double)data["PressureData"];
        pressureTextBox.Text = presValue.ToString();

        // Sets both radio buttons explicitly, so the two always hold opposite states once loading
        // finishes.
        bool OnRoomStatus = (bool)data["OnRoomStatus"];
        onRoomWallradioButton.Checked = OnRoomStatus;
        inRoomWallradioButton.Checked = !(onRoomWallradioButton.Checked);

        // Rebuilds the on-wall combos from the range first, because the index assignment below
        // needs their two items to exist.
        CBTriple<double> range = (CBTriple<double>)data["RangeValue"];
        setOnRoomParamters(range);

        // The index arrives boxed as a double and is unboxed and truncated to an int. All three
        // on-wall combos are given the same index.
        int OnRoomWallStartIndex = (int)(double)data["OnRoomWallStartIndex"];
        OnRoomWallStartZComboBox.SelectedIndex = (int)OnRoomWallStartIndex;
        OnRoomWallStartXComboBox.SelectedIndex = (int)OnRoomWallStartIndex;
        OnRoomWallStartYComboBox.SelectedIndex = (int)OnRoomWallStartIndex;

        // True selects inlet, false selects outlet. The radio handlers then enable the matching
        // group box on the Air Flow tab.
        bool IOStatus = (bool)data["IOStatus"];
        InletradioButton.Checked = IOStatus;
        OutletradioButton.Checked = !(InletradioButton.Checked);

        // True means flow is normal to the surface. The stored angles are loaded below only when
        // it is false.
        bool angleStatus = (bool)data["NormalToSurfaceStatus"];
        normalToSurfaceradioButton.Checked = angleStatus;
        specifyAngleButton.Checked = !(normalToSurfaceradioButton.Checked);

        TripletComm start = data["StartPosition"] as TripletComm;
        inRoomStartXtextBox.Text = start.X.Value.ToString();
        inRoomStartYtextBox.Text = start.Y.Value.ToString();
        inRoomStartZtextBox.Text = start.Z.Value.ToString();

        TripletComm dimension = data["Dimension"] as TripletComm;
        dimensionXtextBox.Text = dimension.X.Value.ToString();
        dimensionYtextBox.Text = dimension.Y.Value.ToString();
        dimensionZtextBox.Text = dimension.Z.Value.ToString();

        string airFlowRateUnit = data["FlowRateUnit"] as string;
        setAirFlowRateUnit(airFlowRateUnit);

        double airFlowRate = (double)data["AirFlowRateData"];
        airFlowRatetextBox.Text = airFlowRate.ToString();

        string airTempUnit = data["AirTempUnit"] as string;
        setTempUnit(airTempUnit);
        double airTemp = (double)data["AirTempData"];
        temperaturetextBox.Text = airTemp.ToString();

        string airVelocityUnit = data["VelocityUnit"] as string;
        setVelocityUnit(airVelocityUnit);
        double airVelocity = (double)data["VelocityData"];
        velocitytextBox.Text = airVelocity.ToString();

        // Angles come from the X and Y of the vector as decimals. They must lie within the
        // NumericUpDown range of -360 to 360, or assigning Value throws.
        if (!angleStatus)
        {
          TripletComm angle = data["UnitVectorData"] as NormalVectorComm;
          angle1numericUpDown.Value = (decimal)angle.X.Value;
          angle2numericUpDown.Value = (decimal)angle.Y.Value;
        }

        // Setting Checked fires reverseFlowDirectionCheckBox_CheckedChanged when the state
        // differs, which sends FlipFlowDirection with the loaded flag.
        bool flipFlow = (bool)data["FlipAirFlowDirection"];
        reverseFlowDirectionCheckBox.Checked = flipFlow;

        // The dialog becomes visible only after every control holds the model's values.
        this.Show();
      }
    }

    /// <summary>
    /// Maps a pressure unit string to its position in the designer's item list: Pa, mmHg, in H2O,
    /// lbf/in2, lbf/ft2. Any unknown string falls back to index 0, Pa.
    /// </summary>
    private void setPressureUnit(string unit)
    {
      switch (unit)
      {
        case "Pa":
          pressureUnitcomboBox.SelectedIndex = 0;
          break;
        case "mmHg":
          pressureUnitcomboBox.SelectedIndex = 1;
          break;
        case "in H2O":
          pressureUnitcomboBox.SelectedIndex = 2;
          break;
        case "lbf/in2":
          pressureUnitcomboBox.SelectedIndex = 3;
          break;
        case "lbf/ft2":
          pressureUnitcomboBox.SelectedIndex = 4;
          break;
        default:
          pressureUnitcomboBox.SelectedIndex = 0;
          break;
      }
    }

    /// <summary>
    /// Maps to the item order m/s, ft/s, ft/min. This switch has no default case, so an unknown
    /// unit leaves the current selection unchanged.
    /// </summary>
    private void setVelocityUnit(string velocityUnit)
    {
      switch (velocityUnit)
      {
        case "m/s":
          velocityUnitComboBox.SelectedIndex = 0;
          break;
        case "ft/s":
          velocityUnitComboBox.SelectedIndex = 1;
          break;
        case "ft/min":
          velocityUnitComboBox.SelectedIndex = 2;
          break;
      }
    }

    /// <summary>
    /// Item order is C, K, F, R. Any unknown string selects index 0, C.
    /// </summary>
    private void setTempUnit(string airTempUnit)
    {
      switch (airTempUnit)
      {
        case "C":
          temperatureUnitcomboBox.SelectedIndex = 0;
          break;
        case "K":
          temperatureUnitcomboBox.SelectedIndex = 1;
          break;
        case "F":
          temperatureUnitcomboBox.SelectedIndex = 2;
          break;
        case "R":
          temperatureUnitcomboBox.SelectedIndex = 3;
          break;
        default:
          temperatureUnitcomboBox.SelectedIndex = 0;
          break;
      }
    }
    /// <summary>
    /// Both "m3/s" and "m3/sec" select index 1, whose item text is "m3/sec". Anything else selects
    /// cfm.
    /// </summary>
    private void setAirFlowRateUnit(string airFlowRateUnit)
    {
      switch (airFlowRateUnit)
      {
        case "cfm":
          airFlowRateUnitComboBox.SelectedIndex = 0;
          break;
        case "m3/s":
        case "m3/sec":
          airFlowRateUnitComboBox.SelectedIndex = 1;
          break;
        default:
          airFlowRateUnitComboBox.SelectedIndex = 0;
          break;
      }
    }

    /// <summary>
    /// Gives all nine length unit combos (on-wall start, in-room start, dimension) the same index,
    /// following the item order m, cm, ft, in, mm, U. Each assignment that changes an index fires
    /// that combo's own SelectedIndexChanged, so one call can send up to nine unit commands. An
    /// unknown unit changes nothing.
    /// </summary>
    private void setLengthUnit(string unit)
    {
      switch (unit)
      {
        case "m":
          OnRoomWallStartXUnitcombobox.SelectedIndex = 0;
          OnRoomWallStartYUnitcombobox.SelectedIndex = 0;
          OnRoomWallStartZUnitcombobox.SelectedIndex = 0;
          StartXUnitcomboBox.SelectedIndex = 0;
          StartYUnitcomboBox.SelectedIndex = 0;
          StartZUnitcomboBox.SelectedIndex = 0;
          dimensionXUnitComboBox.SelectedIndex = 0;
          dimensionYUnitComboBox.SelectedIndex = 0;
          dimensionZUnitComboBox.SelectedIndex = 0;
          break;
        case "cm":
          OnRoomWallStartXUnitcombobox.SelectedIndex = 1;
          OnRoomWallStartYUnitcombobox.SelectedIndex = 1;
          OnRoomWallStartZUnitcombobox.SelectedIndex = 1;
          StartXUnitcomboBox.SelectedIndex = 1;
          StartYUnitcomboBox.SelectedIndex = 1;
          StartZUnitcomboBox.SelectedIndex = 1;
          dimensionXUnitComboBox.SelectedIndex = 1;
          dimensionYUnitComboBox.SelectedIndex = 1;
          dimensionZUnitComboBox.SelectedIndex = 1;
          break;
        case "ft":
          OnRoomWallStartXUnitcombobox.SelectedIndex = 2;
          OnRoomWallStartYUnitcombobox.SelectedIndex = 2;
          OnRoomWallStartZUnitcombobox.SelectedIndex = 2;
          StartXUnitcomboBox.SelectedIndex = 2;
          StartYUnitcomboBox.SelectedIndex = 2;
          StartZUnitcomboBox.SelectedIndex = 2;
          dimensionXUnitComboBox.SelectedIndex = 2;
          dimensionYUnitComboBox.SelectedIndex = 2;
          dimensionZUnitComboBox.SelectedIndex = 2;
          break;
        case "in":
          OnRoomWallStartXUnitcombobox.SelectedIndex = 3;
          OnRoomWallStartYUnitcombobox.SelectedIndex = 3;
          OnRoomWallStartZUnitcombobox.SelectedIndex = 3;
          StartXUnitcomboBox.SelectedIndex = 3;
          StartYUnitcomboBox.SelectedIndex = 3;
          StartZUnitcomboBox.SelectedIndex = 3;
          dimensionXUnitComboBox.SelectedIndex = 3;
          dimensionYUnitComboBox.SelectedIndex = 3;
          dimensionZUnitComboBox.SelectedIndex = 3;
          break;
        case "mm":
          OnRoomWallStartXUnitcombobox.SelectedIndex = 4;
          OnRoomWallStartYUnitcombobox.SelectedIndex = 4;
          OnRoomWallStartZUnitcombobox.SelectedIndex = 4;
          StartXUnitcomboBox.SelectedIndex = 4;
          StartYUnitcomboBox.SelectedIndex = 4;
          StartZUnitcomboBox.SelectedIndex = 4;
          dimensionXUnitComboBox.SelectedIndex = 4;
          dimensionYUnitComboBox.SelectedIndex = 4;
          dimensionZUnitComboBox.SelectedIndex = 4;
          break;
        case "U":
          OnRoomWallStartXUnitcombobox.SelectedIndex = 5;
          OnRoomWallStartYUnitcombobox.SelectedIndex = 5;
          OnRoomWallStartZUnitcombobox.SelectedIndex = 5;
          StartXUnitcomboBox.SelectedIndex = 5;
          StartYUnitcomboBox.SelectedIndex = 5;
          StartZUnitcomboBox.SelectedIndex = 5;
          dimensionXUnitComboBox.SelectedIndex = 5;
          dimensionYUnitComboBox.SelectedIndex = 5;
          dimensionZUnitComboBox.SelectedIndex = 5;
          break;
      }
    }

    /// <summary>
    /// Selects the plane and relabels the two rotation rows. It also disables the dimension box for
    /// the axis that is normal to the plane: XY disables Z, YZ disables X, XZ disables Y. Setting
    /// SelectedIndex here can fire planecomboBox_SelectedIndexChanged, which calls back into this
    /// method. That call assigns the same index, so it does not fire again.
    /// </summary>
    private void setPlane(String plane)
    {
      switch (plane)
      {
        case "XY":
          planecomboBox.SelectedIndex = 0;
          rotationAngle1Label.Text = "Rotation about X-axis";
          rotationAngle2Label.Text = "Rotation about Y-axis";
          dimensionZtextBox.Enabled = false;
          dimensionXtextBox.Enabled = true;
          dimensionYtextBox.Enabled = true;
          break;
        case "YZ":
          planecomboBox.SelectedIndex = 1;
          rotationAngle1Label.Text = "Rotation about Z-axis";
          rotationAngle2Label.Text = "Rotation about Y-axis";
          dimensionXtextBox.Enabled = false;
          dimensionYtextBox.Enabled = true;
          dimensionZtextBox.Enabled = true;
          break;
        case "XZ":
          planecomboBox.SelectedIndex = 2;
          rotationAngle1Label.Text = "Rotation about Z-axis";
          rotationAngle2Label.Text = "Rotation about X-axis";
          dimensionZtextBox.Enabled = true;
          dimensionXtextBox.Enabled = true;
          dimensionYtextBox.Enabled = false;
          break;
      }
    }

    /// <summary>
    /// Sends the newly chosen in-room start X unit text. The Y and Z unit handlers below follow the
    /// same pattern with their own command names and keys.
    /// </summary>
    private void StartXUnitcomboBox_SelectedIndexChanged(object sender, EventArgs e)
    {
      string startXUnit = this.StartXUnitcomboBox.Text;

      var data = new Dictionary<string, object> 
            { { "startXUnit" , startXUnit } };
      var args = CreateCommandEventArgs("UpdateInRoomStartXUnit", data);
      FireViewPropertyChanged(this, args);

    }
    private void StartYUnitcomboBox_SelectedIndexChanged(object sender, EventArgs e)
    {
      string startYUnit = this.StartYUnitcomboBox.Text;

      var data = new Dictionary<string, object> 
            { { "startYUnit" , startYUnit } };
      var args = CreateCommandEventArgs("UpdateInRoomStartYUnit", data);
      FireViewPropertyChanged(this, args);


    }
    private void StartZUnitcomboBox_SelectedIndexChanged(object sender, EventArgs e)
    {
      string startZUnit = this.StartZUnitcomboBox.Text;

      var data = new Dictionary<string, object> 
            { { "startZUnit" , startZUnit } };
      var args = CreateCommandEventArgs("UpdateInRoomStartZUnit", data);
      FireViewPropertyChanged(this, args);
    }
    /// <summary>
    /// Sends only the unit text. The dimension value itself goes out from
    /// dimensionXtextBox_TextChanged.
    /// </summary>
    private void dimensionXUnitComboBox_SelectedIndexChanged(object sender, EventArgs e)
    {
      string dimensionXUnit = dimensionXUnitComboBox.Text;

      var data = new Dictionary<string, object> 
            { { "dimensionXUnit" , dimensionXUnit } };
      var args = CreateCommandEventArgs("UpdatedimensionXUnit", data);
      FireViewPropertyChanged(this, args);
    }
    private void dimensionYUnitComboBox_SelectedIndexChanged(object sender, EventArgs e)
    {
      string dimensionYUnit = dimensionYUnitComboBox.Text;

      var data = new Dictionary<string, object> 
            { { "dimensionYUnit" , dimensionYUnit } };
      var args = CreateCommandEventArgs("UpdatedimensionYUnit", data);
      FireViewPropertyChanged(this, args);
    }
    private void dimensionZUnitComboBox_SelectedIndexChanged(object sender, EventArgs e)
    {
      string dimensionZUnit = dimensionZUnitComboBox.Text;

      var data = new Dictionary<string, object> 
            { { "dimensionZUnit" , dimensionZUnit } };
      var args = CreateCommandEventArgs("UpdatedimensionZUnit", data);
      FireViewPropertyChanged(this, args);
    }
    /// <summary>
    /// Sends the flow rate unit text as shown in the combo, for example "m3/sec".
    /// </summary>
    private void airFlowRateUnitComboBox_SelectedIndexChanged(object sender, EventArgs e)
    {
      string airFlowRateUnit = airFlowRateUnitComboBox.Text;

      var data = new Dictionary<string, object> 
            { { "airFlowRateUnit" , airFlowRateUnit } };
      var args = CreateCommandEventArgs("UpdateAirFlowRateUnit", data);
      FireViewPropertyChanged(this, args);
    }
    private void velocityUnitComboBox_SelectedIndexChanged(object sender, EventArgs e)
    {
      string velocityUnit = velocityUnitComboBox.Text;

      var data = new Dictionary<string, object> 
            { { "velocityUnit" , velocityUnit } };
      var args = CreateCommandEventArgs("UpdateVelocityUnit", data);
      FireViewPropertyChanged(this, args); 
    }
    private void temperatureUnitcomboBox_SelectedIndexChanged(object sender, EventArgs e)
    {
      string temperatureUnit = temperatureUnitcomboBox.Text;

      var data = new Dictionary<string, object> 
            { { "TemperatureUnit" , temperatureUnit } };
      var args = CreateCommandEventArgs("UpdateTemperatureUnit", data);
      FireViewPropertyChanged(this, args);
    }
    private void pressureUnitcomboBox_SelectedIndexChanged(object sender, EventArgs e)
    {
      string pressureUnit = pressureUnitcomboBox.Text;

      var data = new Dictionary<string, object> 
            { { "PressureUnit" , pressureUnit } };
      var args = CreateCommandEventArgs("UpdatePressureUnit", data);
      FireViewPropertyChanged(this, args);
    }
    /// <summary>
    /// Sends the plane together with the three dimension units first, then updates the local labels
    /// and enabled boxes. When the on-wall mode is active, it also asks for fresh wall positions
    /// and re-chooses which on-wall combo is visible.
    /// </summary>
    private void planecomboBox_SelectedIndexChanged(object sender, EventArgs e)
    {
      string plane = planecomboBox.Text;

      string dimXUnit = dimensionXUnitComboBox.Text;
      string dimYUnit = dimensionYUnitComboBox.Text;
      string dimZUnit = dimensionZUnitComboBox.Text;

      var data = new Dictionary<string, object> 
            { { "Plane" , plane }, 
              {"DimXUnit", dimXUnit}, 
              {"DimYUnit", dimYUnit}, 
              {"DimZUnit", dimZUnit} 
            };
      var args = CreateCommandEventArgs("UpdatePlane", data);
      FireViewPropertyChanged(this, args);

      setPlane(plane);

      if (onRoomWallradioButton.Checked)
      {
        setOnRoomParamtersWrtPlane();
      }
    }

    /// <summary>
    /// The index arrives as a double and is truncated. Each of the three combos whose index changes
    /// fires OnRoomWall*ComboBox_SelectedIndexChanged, so this can send UpdateOnRoomWallStartIndex
    /// up to three times.
    /// </summary>
    private void updateOnRoomWallPosition(Dictionary<string, object> data)
    {
      double wallIndex = (double)data["OnWallStartIndex"];
      OnRoomWallStartZComboBox.SelectedIndex = (int)wallIndex;
      OnRoomWallStartYComboBox.SelectedIndex = (int)wallIndex;
      OnRoomWallStartXComboBox.SelectedIndex = (int)wallIndex;
    }
    /// <summary>
    /// Asks the controller for positions with an empty payload, then shows only the combo for the
    /// axis normal to the plane: index 0 (XY) shows Z, 1 (YZ) shows X, 2 (XZ) shows Y. Any other
    /// index leaves visibility unchanged.
    /// </summary>
    private void setOnRoomParamtersWrtPlane()
    {
      var data = new Dictionary<string, object>{};
      var args = CreateCommandEventArgs("UpdatePositions", data);
      FireViewPropertyChanged(this, args);

      switch (planecomboBox.SelectedIndex)
      {
        case 0:
          OnRoomWallStartXComboBox.Visible = false;
          OnRoomWallStartYComboBox.Visible = false;
          OnRoomWallStartZComboBox.Visible = true;
          break;
        case 1:
          OnRoomWallStartXComboBox.Visible = true;
          OnRoomWallStartYComboBox.Visible = false;
          OnRoomWallStartZComboBox.Visible = false;
          break;
        case 2:
          OnRoomWallStartXComboBox.Visible = false;
          OnRoomWallStartYComboBox.Visible = true;
          OnRoomWallStartZComboBox.Visible = false;
          break;
      }
    }
    /// <summary>
    /// Writes the controller's X dimension only when the value is a double. The write fires
    /// dimensionXtextBox_TextChanged, which sends UpdateDimensionXValue back if the text changed.
    /// The Y and Z versions below work the same way.
    /// </summary>
    private void updateDimensionXValue(Dictionary<string, object> data)
    {
      if (data.ContainsKey("UpdatedDimXValue") && data["UpdatedDimXValue"] is double)
      {
        double dimXValue = (double)data["UpdatedDimXValue"];
        dimensionXtextBox.Text = dimXValue.ToString(); ;
      }
    }
    private void updateDimensionYValue(Dictionary<string, object> data)
    {
      if (data.ContainsKey("UpdatedDimYValue") && data["UpdatedDimYValue"] is double)
      {
        double dimYValue = (double)data["UpdatedDimYValue"];
        dimensionYtextBox.Text = dimYValue.ToString(); ;
      }
    }
    private void updateDimensionZValue(Dictionary<string, object> data)
    {
      if (data.ContainsKey("UpdatedDimZValue") && data["UpdatedDimZValue"] is double)
      {
        double dimZValue = (double)data["UpdatedDimZValue"];
        dimensionZtextBox.Text = dimZValue.ToString(); ;
      }
    }
    /// <summary>
    /// Writing the start box fires inRoomStartXtextBox_TextChanged, which reports the value with
    /// its unit back to the controller.
    /// </summary>
    private void updateInRoomStartXValue(Dictionary<string, object> data)
    {
      if (data.ContainsKey("UpdatedInRoomStartXValue") && data["UpdatedInRoomStartXValue"] is double)
      {
        double inRoomStartXValue = (double)data["UpdatedInRoomStartXValue"];
        inRoomStartXtextBox.Text = inRoomStartXValue.ToString();
      }
    }
    private void updateInRoomStartYValue(Dictionary<string, object> data)
    {
      if (data.ContainsKey("UpdatedInRoomStartYValue") && data["UpdatedInRoomStartYValue"] is double)
      {
        double inRoomStartYValue = (double)data["UpdatedInRoomStartYValue"];
        inRoomStartYtextBox.Text = inRoomStartYValue.ToString();
      }
    }
    private void updateInRoomStartZValue(Dictionary<string, object> data)
    {
      if (data.ContainsKey("UpdatedInRoomStartZValue") && data["UpdatedInRoomStartZValue"] is double)
      {
        double inRoomStartZValue = (double)data["UpdatedInRoomStartZValue"];
        inRoomStartZtextBox.Text = inRoomStartZValue.ToString();
      }
    }
    /// <summary>
    /// Writing the flow rate fires airFlowRatetextBox_TextChanged. That handler sends
    /// UpdateAirFlowRate again, unless the value is negative.
    /// </summary>
    private void updateAirFlowRateValue(Dictionary<string, object> data)
    {
      if (data.ContainsKey("UpdatedAirFlowRate") && data["UpdatedAirFlowRate"] is double)
      {
        double value = (double)data["UpdatedAirFlowRate"];
        airFlowRatetextBox.Text = value.ToString();
      }
    }
    /// <summary>
    /// velocitytextBox has no change handler, so this and the other velocity writers below only
    /// display the value.
    /// </summary>
    private void updateVelocityValue(Dictionary<string, object> data)
    {
      if (data.ContainsKey("UpdatedVelocity") && data["UpdatedVelocity"] is double)
      {
        double value = (double)data["UpdatedVelocity"];
        velocitytextBox.Text = value.ToString();
      }
    }
    private void updateTemperatureValue(Dictionary<string, object> data)
    {
      if (data.ContainsKey("UpdatedTemperature") && data["UpdatedTemperature"] is double)
      {
        double value = (double)data["UpdatedTemperature"];
        temperaturetextBox.Text = value.ToString();
      }
    }
    private void updatePressureValue(Dictionary<string, object> data)
    {
      if (data.ContainsKey("UpdatedPressure") && data["UpdatedPressure"] is double)
      {
        double value = (double)data["UpdatedPressure"];
        pressureTextBox.Text = value.ToString();
      }
    }
    /// <summary>
    /// Reads the same key as updateAirVelocityWrtPressure. The two commands differ only in what the
    /// controller recalculated from.
    /// </summary>
    private void updateAirVelocityWrtFlowRate(Dictionary<string, object> data)
    {
      if (data.ContainsKey("UpdatedAirVelocity") && data["UpdatedAirVelocity"] is double)
      {
        double value = (double)data["UpdatedAirVelocity"];
        velocitytextBox.Text = value.ToString();
      }
    }
    private void updateAirVelocityWrtPressure(Dictionary<string, object> data)
    {
      if (data.ContainsKey("UpdatedAirVelocity") && data["UpdatedAirVelocity"] is double)
      {
        double value = (double)data["UpdatedAirVelocity"];
        velocitytextBox.Text = value.ToString();
      }
    }
    private void updateVelocityWrtDimension(Dictionary<string, object> data)
    {
      if (data.ContainsKey("UpdatedVelocity") && data["UpdatedVelocity"] is double)
      {
        double vel = (double)data["UpdatedVelocity"];
        velocitytextBox.Text = vel.ToString();
      }

    }

    private void temperaturetextBox_TextChanged(object sender, EventArgs e)
    {
      if (temperaturetextBox.Text == "")
        return;
      try
      {
        double tempValue = Convert.ToDouble(temperaturetextBox.Text);
        string tempUnit = temperatureUnitcomboBox.Text;
        var data = new Dictionary<string, object>();
        data.Add("TempValue", tempValue);
        data.Add("TempUnit", tempUnit); 
        var args = CreateCommandEventArgs("UpdateTempValue", data);
        FireViewPropertyChanged(this, args);
      }
      catch
      {
      }
    }

    /// <summary>
    /// Sends the X start with the unit currently in StartXUnitcomboBox. Empty or non-numeric text
    /// sends nothing.
    /// </summary>
    private void inRoomStartXtextBox_TextChanged(object sender, EventArgs e)
    {
      if (inRoomStartXtextBox.Text == "")
        return;
      try
      {
        double XValue = Convert.ToDouble(inRoomStartXtextBox.Text);
        string XUnit = StartXUnitcomboBox.Text;
        var data = new Dictionary<string, object>();
        data.Add("InRoomStartXValue", XValue);
        data.Add("InRoomStartXUnit", XUnit);
        var args = CreateCommandEventArgs("UpdateInRoomStartXValue", data);
        FireViewPropertyChanged(this, args);
      }
      catch
      {
      }
    }
    private void inRoomStartYtextBox_TextChanged(object sender, EventArgs e)
    {
      if (inRoomStartYtextBox.Text == "")
        return;
      try
      {
        double YValue = Convert.ToDouble(inRoomStartYtextBox.Text);
        string YUnit = StartYUnitcomboBox.Text;
        var data = new Dictionary<string, object>();
        data.Add("InRoomStartYValue", YValue);
        data.Add("InRoomStartYUnit", YUnit);
        var args = CreateCommandEventArgs("UpdateInRoomStartYValue", data);
        FireViewPropertyChanged(this, args);
      }
      catch
      {
      }
    }
    private void inRoomStartZtextBox_TextChanged(object sender, EventArgs e)
    {
      if (inRoomStartZtextBox.Text == "")
        return;
      try
      {
        double ZValue = Convert.ToDouble(inRoomStartZtextBox.Text);
        string ZUnit = StartZUnitcomboBox.Text;
        var data = new Dictionary<string, object>();
        data.Add("InRoomStartZValue", ZValue);
        data.Add("InRoomStartZUnit", ZUnit);
        var args = CreateCommandEventArgs("UpdateInRoomStartZValue", data);
        FireViewPropertyChanged(this, args);
      }
      catch
      {
      }
    }
    private void dimensionXtextBox_TextChanged(object sender, EventArgs e)
    {
      if (dimensionXtextBox.Text == "")
        return;
      try
      {
        double startXValue = Convert.ToDouble(inRoomStartXtextBox.Text);
        string startXUnit = StartXUnitcomboBox.Text;
        double dimXValue = Convert.ToDouble(dimensionXtextBox.Text);
        string dimXUnit = dimensionXUnitComboBox.Text;
        string velocityUnit = velocityUnitComboBox.Text;
        var data = new Dictionary<string, object>();
        data.Add("DimensionXValue", dimXValue);
        data.Add("DimensionXUnit", dimXUnit);
        data.Add("StartXValue", startXValue);
        data.Add("StartXUnit", startXUnit);
        data.Add("VelocityUnit", velocityUnit);
        var args = CreateCommandEventArgs("UpdateDimensionXValue", data);
        FireViewPropertyChanged(this, args);
      }
      catch
      {
      }
    }
    /// <summary>
    /// Same bundle as the X handler, for the Y axis. An unparsable Y start drops the update.
    /// </summary>
    private void dimensionYtextBox_TextChanged(object sender, EventArgs e)
    {
      if (dimensionYtextBox.Text == "")
        return;
      try
      {
        double startYValue = Convert.ToDouble(inRoomStartYtextBox.Text);
        string startYUnit = StartYUnitcomboBox.Text;
        double dimYValue = Convert.ToDouble(dimensionYtextBox.Text);
        string dimYUnit = dimensionYUnitComboBox.Text;
        string velocityUnit = velocityUnitComboBox.Text;


        var data = new Dictionary<string, object>();
        data.Add("StartYValue", startYValue);
        data.Add("StartYUnit", startYUnit);
        data.Add("DimensionYValue", dimYValue);
        data.Add("DimensionYUnit", dimYUnit);
        data.Add("VelocityUnit", velocityUnit);
        var args = CreateCommandEventArgs("UpdateDimensionYValue", data);
        FireViewPropertyChanged(this, args);
      }
      catch
      {
      }
    }
    private void dimensionZtextBox_TextChanged(object sender, EventArgs e)
    {
      if (dimensionZtextBox.Text == "")
        return;
      try
      {
        double startZValue = Convert.ToDouble(inRoomStartZtextBox.Text);
        string startZUnit = StartZUnitcomboBox.Text;
        double dimZValue = Convert.ToDouble(dimensionZtextBox.Text);
        string dimZUnit = dimensionZUnitComboBox.Text;
        string velocityUnit = velocityUnitComboBox.Text;


        var data = new Dictionary<string, object>();
        data.Add("StartZValue", startZValue);
        data.Add("StartZUnit", startZUnit);
        data.Add("DimensionZValue", dimZValue);
        data.Add("DimensionZUnit", dimZUnit);
        data.Add("VelocityUnit", velocityUnit);
        var args = CreateCommandEventArgs("UpdateDimensionZValue", data);
        FireViewPropertyChanged(this, args);
      }
      catch
      {
      }
    }
    /// <summary>
    /// A negative entry is replaced by its absolute value, and the method returns early. The
    /// replacement fires this handler again, and that second call sends the value. For example,
    /// typing "-5" rewrites the box to "5", and the nested call sends 5. The caret is moved to the
    /// end so typing can continue.
    /// </summary>
    private void airFlowRatetextBox_TextChanged(object sender, EventArgs e)
    {
      if (airFlowRatetextBox.Text == "")
        return;
      try
      {
        double airFlowRateValue = Convert.ToDouble(airFlowRatetextBox.Text);
        if (airFlowRateValue < 0)
        {
          airFlowRatetextBox.Text = (-Convert.ToDouble(airFlowRatetextBox.Text)).ToString();
          airFlowRatetextBox.Focus();
          airFlowRatetextBox.SelectionStart = airFlowRatetextBox.Text.Length;
          return;
        }
        // The unit sent as AirVelocityUnit is taken from velocityUnitComboBox.
        string airFlowRateUnit = airFlowRateUnitComboBox.Text;
        string airTempUnit = velocityUnitComboBox.Text;
        var data = new Dictionary<string, object>();
        data.Add("AirFlowRateValue", airFlowRateValue);
        data.Add("AirFlowRateUnit", airFlowRateUnit);
        data.Add("AirVelocityUnit", airTempUnit);
        var args = CreateCommandEventArgs("UpdateAirFlowRate", data);
        FireViewPropertyChanged(this, args);
      }
      catch
      {
      }
    }
    /// <summary>
    /// Handles negatives the same way as the flow rate: "-20" becomes "20", and the re-fired
    /// handler sends 20. The payload also carries the flow rate and velocity units.
    /// </summary>
    private void pressureTextBox_TextChanged(object sender, EventArgs e)
    {
      if (pressureTextBox.Text == "")
        return;
      try
      {
        double pressureValue = Convert.ToDouble(pressureTextBox.Text);
        if (pressureValue < 0)
        {
          pressureTextBox.Text = (-Convert.ToDouble(pressureTextBox.Text)).ToString();
          pressureTextBox.Focus();
          pressureTextBox.SelectionStart = pressureTextBox.Text.Length;
          return;
        }
        string pressureUnit = pressureUnitcomboBox.Text;
        string airFlowRateUnit = airFlowRateUnitComboBox.Text;
        string airVelocityUnit = velocityUnitComboBox.Text;

        var data = new Dictionary<string, object>();
        data.Add("PressureValue", pressureValue);
        data.Add("PressureUnit", pressureUnit);
        data.Add("AirFlowRateUnit", airFlowRateUnit);
        data.Add("AirVelocityUnit", airVelocityUnit);
        var args = CreateCommandEventArgs("UpdatePressureValue", data);
        FireViewPropertyChanged(this, args);
      }
      catch
      {
      }
    }
    /// <summary>
    /// All three on-wall start combos send the same command and key. Only the selected index (0 or
    /// 1) travels, not the item text.
    /// </summary>
    private void OnRoomWallStartZComboBox_SelectedIndexChanged(object sender, EventArgs e)
    {
      int OnStartIndex = OnRoomWallStartZComboBox.SelectedIndex;
      var data = new Dictionary<string, object>();
      data.Add("OnWallStartIndexChanged", OnStartIndex);
      var args = CreateCommandEventArgs("UpdateOnRoomWallStartIndex", data);
      FireViewPropertyChanged(this, args);
    }
    private void OnRoomWallStartXComboBox_SelectedIndexChanged(object sender, EventArgs e)
    {
      int OnStartIndex = OnRoomWallStartXComboBox.SelectedIndex;
      var data = new Dictionary<string, object>();
      data.Add("OnWallStartIndexChanged", OnStartIndex);
      var args = CreateCommandEventArgs("UpdateOnRoomWallStartIndex", data);
      FireViewPropertyChanged(this, args);
    }
    private void OnRoomWallStartYComboBox_SelectedIndexChanged(object sender, EventArgs e)
    {
      int OnStartIndex = OnRoomWallStartYComboBox.SelectedIndex;
      var data = new Dictionary<string, object>();
      data.Add("OnWallStartIndexChanged", OnStartIndex);
      var args = CreateCommandEventArgs("UpdateOnRoomWallStartIndex", data);
      FireViewPropertyChanged(this, args);
    }
    /// <summary>
    /// Sends the on-wall Z unit text. The Y and X unit handlers below follow the same pattern.
    /// </summary>
    private void OnRoomWallStartZUnitcombobox_SelectedIndexChanged(object sender, EventArgs e)
    {
      string OnStartZunit = OnRoomWallStartZUnitcombobox.Text;
      var data = new Dictionary<string, object>();
      data.Add("OnWallStartZUnit", OnStartZunit);
      var args = CreateCommandEventArgs("UpdateOnRoomWallStartZUnit", data);
      FireViewPropertyChanged(this, args);
    }
    /// <summary>
    /// Only when the stored index is 1 does the second item text get replaced with the new Z value.
    /// Item 0 stays "0".
    /// </summary>
    private void updateOnRoomWallStartZ(Dictionary<string, object> data)
    {
      double OnStartIndex = (double)data["OnWallStartIndex"];
      if (OnStartIndex == 1)
      {
        OnRoomWallStartZComboBox.Items[1] = data["OnWallStartZValue"].ToString();
      }
    }

    private void OnRoomWallStartYUnitcombobox_SelectedIndexChanged(object sender, EventArgs e)
    {
      string OnStartYunit = OnRoomWallStartYUnitcombobox.Text;
      var data = new Dictionary<string, object>();
      data.Add("OnWallStartYUnit", OnStartYunit);
      var args = CreateCommandEventArgs("UpdateOnRoomWallStartYUnit", data);
      FireViewPropertyChanged(this, args);
    }
    private void updateOnRoomWallStartY(Dictionary<string, object> data)
    {
      double OnStartIndex = (double)data["OnWallStartIndex"];
      if (OnStartIndex == 1)
      {
        OnRoomWallStartYComboBox.Items[1] = data["OnWallStartYValue"].ToString();
      }
    }

    private void OnRoomWallStartXUnitcombobox_SelectedIndexChanged(object sender, EventArgs e)
    {
      string OnStartXunit = OnRoomWallStartXUnitcombobox.Text;
      var data = new Dictionary<string, object>();
      data.Add("OnWallStartXUnit", OnStartXunit);
      var args = CreateCommandEventArgs("UpdateOnRoomWallStartXUnit", data);
      FireViewPropertyChanged(this, args);
    }
    private void updateOnRoomWallStartX(Dictionary<string, object> data)
    {
      double OnStartIndex = (double)data["OnWallStartIndex"];
      if (OnStartIndex == 1)
      {
        OnRoomWallStartXComboBox.Items[1] = data["OnWallStartXValue"].ToString();
      }
    }

    /// <summary>
    /// Writes all three dimensions, and each write can echo through its TextChanged handler. It
    /// then re-applies the per-plane enabled state from the plane combo text, leaving the labels
    /// and the selected index alone.
    /// </summary>
    private void updateDimensions(Dictionary<string, object> data)
    {
      if (data.ContainsKey("UpdatedVelocityDimesnions") && data["UpdatedVelocityDimesnions"] is TripletComm)
      {
        TripletComm dimensions = (TripletComm)data["UpdatedVelocityDimesnions"];
        dimensionXtextBox.Text = dimensions.X.Value.ToString();
        dimensionYtextBox.Text = dimensions.Y.Value.ToString();
        dimensionZtextBox.Text = dimensions.Z.Value.ToString();

        string plane = planecomboBox.Text;
        switch (plane)
        {
          case "XY":
            dimensionZtextBox.Enabled = false;
            dimensionXtextBox.Enabled = true;
            dimensionYtextBox.Enabled = true;
            break;
          case "YZ":
            dimensionXtextBox.Enabled = false;
            dimensionYtextBox.Enabled = true;
            dimensionZtextBox.Enabled = true;
            break;
          case "XZ":
            dimensionZtextBox.Enabled = true;
            dimensionXtextBox.Enabled = true;
            dimensionYtextBox.Enabled = false;
            break;
        }
      }
    }

    /// <summary>
    /// Closes without sending anything. Every edit was already sent to the controller when it was
    /// made.
    /// </summary>
    private void closeButton_Click(object sender, EventArgs e)
    {
      this.Close();
    }

    /// <summary>
    /// Behaves exactly like closeButton_Click.
    /// </summary>
    private void ok_Click(object sender, EventArgs e)
    {
      this.Close();
    }


    #endregion

    /// <summary>
    /// Radio buttons raise CheckedChanged on both check and uncheck. This handler sets the same
    /// visibility and sends UpdateIsOnRoomChecked with the current state in both cases.
    /// UpdatePositions is requested only when the button becomes checked.
    /// </summary>
    private void onRoomWallradioButton_CheckedChanged(object sender, EventArgs e)
    {
      OnRoomWallgroupBox.Visible = true;
      InsideRoomgroupBox.Visible = false;

      bool IsOnRoomChecked = onRoomWallradioButton.Checked;
      var data = new Dictionary<string, object>();
      data.Add("IsOnRoomChecked", IsOnRoomChecked);
      var args = CreateCommandEventArgs("UpdateIsOnRoomChecked", data);
      FireViewPropertyChanged(this, args);

      if (IsOnRoomChecked)
      {
        var datas = new Dictionary<string, object>();
        var argss = CreateCommandEventArgs("UpdatePositions", datas);
        FireViewPropertyChanged(this, argss);
      }
    }

    /// <summary>
    /// Sends all three in-room start values with their units only when the button becomes checked.
    /// One empty or non-numeric start box makes the whole send drop silently.
    /// </summary>
    private void inRoomWallradioButton_CheckedChanged(object sender, EventArgs e)
    {
      OnRoomWallgroupBox.Visible = false;
      InsideRoomgroupBox.Visible = true;
      if (inRoomWallradioButton.Checked)
      {
        try
        {
          double startXValue = Convert.ToDouble(inRoomStartXtextBox.Text);
          double startYValue = Convert.ToDouble(inRoomStartYtextBox.Text);
          double startZValue = Convert.ToDouble(inRoomStartZtextBox.Text);
          string startXUnit = StartXUnitcomboBox.Text;
          string startYUnit = StartYUnitcomboBox.Text;
          string startZUnit = StartZUnitcomboBox.Text;

          var data = new Dictionary<string, object>();
          data.Add("InRoomStartX", startXValue);
          data.Add("InRoomStartY", startYValue);
          data.Add("InRoomStartZ", startZValue);
          data.Add("InRoomStartXUnit", startXUnit);
          data.Add("InRoomStartYUnit", startYUnit);
          data.Add("InRoomStartZUnit", startZUnit);
          var args = CreateCommandEventArgs("UpdatePositionsWRTInletOrOutlet", data);
          FireViewPropertyChanged(this, args);


        }
        catch
        {
        }
      }
    }


    /// <summary>
    /// Only toggles which group box is enabled. The model command for the change is sent by
    /// OutletradioButton_CheckedChanged.
    /// </summary>
    private void InletradioButton_CheckedChanged(object sender, EventArgs e)
    {
      OutletGroupBox.Enabled = false;
      inletGroupBox.Enabled = true;
    }

    /// <summary>
    /// Switching in either direction fires this handler, because the outlet button is either
    /// checked or unchecked. So every switch sends exactly one of UpdateInletToOutlet or
    /// UpdateOutletToInlet.
    /// </summary>
    private void OutletradioButton_CheckedChanged(object sender, EventArgs e)
    {
      OutletGroupBox.Enabled = true;
      inletGroupBox.Enabled = false;

      if (OutletradioButton.Checked)
      {
        var data = new Dictionary<string, object>();
        var args = CreateCommandEventArgs("UpdateInletToOutlet", data);
        FireViewPropertyChanged(this, args);
      }
      else
      {
        var data = new Dictionary<string, object>();
        var args = CreateCommandEventArgs("UpdateOutletToInlet", data);
        FireViewPropertyChanged(this, args);
      }
    }

    /// <summary>
    /// Disables the rotation controls on both transitions. The reverse checkbox is enabled only
    /// while normal-to-surface is checked.
    /// </summary>
    private void normalToSurfaceradioButton_CheckedChanged(object sender, EventArgs e)
    {
      flowDirectiongroupBox.Enabled = false;
      if (normalToSurfaceradioButton.Checked)
        reverseFlowDirectionCheckBox.Enabled = true;
      else
        reverseFlowDirectionCheckBox.Enabled = false;
    }

    /// <summary>
    /// Clears the reverse checkbox before sending. If it was checked, that fires FlipFlowDirection
    /// with false. It then sends AlignArrowTowardZ with whether a specified angle is now active.
    /// </summary>
    private void specifyAngleButton_CheckedChanged(object sender, EventArgs e)
    {
      flowDirectiongroupBox.Enabled = true;
      bool specifyAngle = false;
      if (specifyAngleButton.Checked)
      {
        specifyAngle = true;
      }
      reverseFlowDirectionCheckBox.Checked = false;
      if (normalToSurfaceradioButton.Checked)
        reverseFlowDirectionCheckBox.Enabled = true;
      else
        reverseFlowDirectionCheckBox.Enabled = false;

      var data = new Dictionary<string, object>();
      data.Add("SpecifiyAngle", specifyAngle);

      var args = CreateCommandEventArgs("AlignArrowTowardZ", data);
      FireViewPropertyChanged(this, args);
    }

    /// <summary>
    /// Detaches the trackbar's ValueChanged handler while copying the value across, so the copy
    /// does not loop back into this pair of handlers. The handler is re-attached afterwards. Both
    /// controls span -360 to 360.
    /// </summary>
    private void angle1numericUpDown_ValueChanged(object sender, EventArgs e)
    {
      rotationAngle1trackBar.ValueChanged -= rotationAngle1trackBar_ValueChanged;
      rotationAngle1trackBar.Value = Convert.ToInt32(angle1numericUpDown.Value);
      rotationAngle1trackBar.ValueChanged += rotationAngle1trackBar_ValueChanged;
      UpdateAngles();
    }

    /// <summary>
    /// Mirror of angle1numericUpDown_ValueChanged: detaches the numeric handler, copies the
    /// trackbar value across, re-attaches it, then sends the angles.
    /// </summary>
    private void rotationAngle1trackBar_ValueChanged(object sender, EventArgs e)
    {
      angle1numericUpDown.ValueChanged -= angle1numericUpDown_ValueChanged;
      angle1numericUpDown.Value = rotationAngle1trackBar.Value;
      angle1numericUpDown.ValueChanged += angle1numericUpDown_ValueChanged;
      UpdateAngles();
    }

    private void angle2numericUpDown_ValueChanged(object sender, EventArgs e)
    {
      rotationAngle2trackBar.ValueChanged -= rotationAngle2trackBar_ValueChanged;
      rotationAngle2trackBar.Value = Convert.ToInt32(angle2numericUpDown.Value);
      rotationAngle2trackBar.ValueChanged += rotationAngle2trackBar_ValueChanged;
      UpdateAngles();
    }

    private void rotationAngle2trackBar_ValueChanged(object sender, EventArgs e)
    {
      angle2numericUpDown.ValueChanged -= angle2numericUpDown_ValueChanged;
      angle2numericUpDown.Value = rotationAngle2trackBar.Value;
      angle2numericUpDown.ValueChanged += angle2numericUpDown_ValueChanged;
      UpdateAngles();
    }

    /// <summary>
    /// Same sync as rotationAngle1trackBar_ValueChanged, wired to the Scroll event in the designer
    /// so user dragging is picked up.
    /// </summary>
    private void rotationAngle1trackBar_Scroll(object sender, EventArgs e)
    {
      angle1numericUpDown.ValueChanged -= angle1numericUpDown_ValueChanged;
      angle1numericUpDown.Value = rotationAngle1trackBar.Value;
      angle1numericUpDown.ValueChanged += angle1numericUpDown_ValueChanged;
      UpdateAngles();
    }

    private void rotationAngle2trackBar_Scroll(object sender, EventArgs e)
    {
      angle2numericUpDown.ValueChanged -= angle2numericUpDown_ValueChanged;
      angle2numericUpDown.Value = rotationAngle2trackBar.Value;
      angle2numericUpDown.ValueChanged += angle2numericUpDown_ValueChanged;
      UpdateAngles();
    }

    /// <summary>
    /// Reads both trackbars, not the numeric boxes, so it runs after the sync has copied the value.
    /// The two integers go unconverted into the first two components of a NormalVectorComm, with 0
    /// as the third. For example, trackbars at 45 and -30 send (45, -30, 0) as UpdateArrows.
    /// </summary>
    private void UpdateAngles()
    {
      double valueFirstRadians = Convert.ToDouble(rotationAngle1trackBar.Value);
      double valueSecondRadians = Convert.ToDouble(rotationAngle2trackBar.Value);

      var unitVectors = new NormalVectorComm(valueFirstRadians, valueSecondRadians, 0);
      var data = new Dictionary<string, object> 
        { { "UnitVectors" , unitVectors } };
      var args = CreateCommandEventArgs("UpdateArrows", data);
      FireViewPropertyChanged(this, args);
    }

    /// <summary>
    /// Gives each on-wall combo the two choices "0" and that axis's extent from the range: First
    /// for X, Second for Y, Third for Z. It resets the on-wall text boxes to "0", then shows only
    /// the combo for the axis normal to the selected plane.
    /// </summary>
    private void setOnRoomParamters(CBTriple<double> range)
    {
      OnRoomWallStartZComboBox.Items.Clear();
      OnRoomWallStartZComboBox.Items.Add("0");
      OnRoomWallStartZComboBox.Items.Add(range.Third);
      OnRoomWallStartXComboBox.Items.Clear();
      OnRoomWallStartXComboBox.Items.Add("0");
      OnRoomWallStartXComboBox.Items.Add(range.First);
      OnRoomWallStartYComboBox.Items.Clear();
      OnRoomWallStartYComboBox.Items.Add("0");
      OnRoomWallStartYComboBox.Items.Add(range.Second);

      OnRoomWallStartXtextBox.Text = "0";
      OnRoomWallStartYtextBox.Text = "0";
      OnRoomWallStartZtextBox.Text = "0";

      switch (planecomboBox.SelectedIndex)
      {
        case 0:
          OnRoomWallStartXComboBox.Visible = false;
          OnRoomWallStartYComboBox.Visible = false;
          OnRoomWallStartZComboBox.Visible = true;
          break;
        case 1:
          OnRoomWallStartZComboBox.Visible = false;
          OnRoomWallStartYComboBox.Visible = false;
          OnRoomWallStartXComboBox.Visible = true;
          break;
        case 2:
          OnRoomWallStartXComboBox.Visible = false;
          OnRoomWallStartZComboBox.Visible = false;
          OnRoomWallStartYComboBox.Visible = true;
          break;
        default:
          temperatureUnitcomboBox.SelectedIndex = 0;
          break;
      }
    }
    /// <summary>
    /// Unlocks the name box and brings Accept to the front in place of Rename. Nothing is sent
    /// until Accept is clicked.
    /// </summary>
    private void renameButton_Click(object sender, EventArgs e)
    {
      VelocityIONametextbox.Enabled = true;
      renameButton.Enabled = false;
      AcceptButton.Enabled = true;
      AcceptButton.BringToFront();
    }

    /// <summary>
    /// Sends FlipFlowDirection on every change, carrying the new checked state.
    /// </summary>
    private void reverseFlowDirectionCheckBox_CheckedChanged(object sender, EventArgs e)
    {
      if (reverseFlowDirectionCheckBox.Checked)
      {
        var data = new Dictionary<string, object>();
        bool reverseFlowDirection = true;
        data.Add("ReverseFlowDirection", reverseFlowDirection);
        var args = CreateCommandEventArgs("FlipFlowDirection", data);
        FireViewPropertyChanged(this, args);
      }

      if (!reverseFlowDirectionCheckBox.Checked)
      {
        var data = new Dictionary<string, object>();
        bool reverseFlowDirection = false;
        data.Add("ReverseFlowDirection", reverseFlowDirection);
        var args = CreateCommandEventArgs("FlipFlowDirection", data);
        FireViewPropertyChanged(this, args);
      }
    }

    /// <summary>
    /// Locks the name again and swaps the buttons back. It then passes the text through
    /// paraAllignedName, writes the result back into the box and sends that result as UpdateName.
    /// </summary>
    private void AcceptButton_Click(object sender, EventArgs e)
    {
      AcceptButton.Enabled = false;
      VelocityIONametextbox.Enabled = false;
      renameButton.Enabled = true;
      renameButton.BringToFront();

      var data = new Dictionary<string, object>();
      VelocityIONametextbox.Text = paraAllignedName(VelocityIONametextbox.Text);
      data.Add("VelocityIOName", VelocityIONametextbox.Text);
      var args = CreateCommandEventArgs("UpdateName", data);
      FireViewPropertyChanged(this, args);
    }

    /// <summary>
    /// Releases the designer components only on an explicit dispose, then lets the base class
    /// finish its own cleanup.
    /// </summary>
    protected override void
        Dispose(bool disposing)
    {
      if (disposing && (components != null))
      {
        components.Dispose();
      }
      base.Dispose(disposing);
    }


    #region Windows Form Designer generated code

    /// <summary>
    /// Required method for Designer support - do not modify 
    /// the contents of this method with the code editor.
    /// </summary>
    private void
        InitializeComponent()
    {
      this.VelocityIONametextbox = new System.Windows.Forms.TextBox();
      this.inletNameLabel = new System.Windows.Forms.Label();
      this.renameButton = new System.Windows.Forms.Button();
      this.tabControl1 = new System.Windows.Forms.TabControl();
      this.tabPage1 = new System.Windows.Forms.TabPage();
      this.VelocittyIODimensionGroupBox = new System.Windows.Forms.GroupBox();
      this.dimensionZUnitComboBox = new System.Windows.Forms.ComboBox();
      this.dimensionYUnitComboBox = new System.Windows.Forms.ComboBox();
      this.dimensionXUnitComboBox = new System.Windows.Forms.ComboBox();
      this.dimensionZtextBox = new System.Windows.Forms.TextBox();
      this.dimensionYtextBox = new System.Windows.Forms.TextBox();
      this.dimensionXtextBox = new System.Windows.Forms.TextBox();
      this.DimensionZlabel = new System.Windows.Forms.Label();
      this.DimensionYlabel = new System.Windows.Forms.Label();
      this.DimensionXlabel = new System.Windows.Forms.Label();
      this.OnRoomWallgroupBox = new System.Windows.Forms.GroupBox();
      this.OnRoomWallStartZComboBox = new System.Windows.Forms.ComboBox();
      this.OnRoomWallStartYComboBox = new System.Windows.Forms.ComboBox();
      this.OnRoomWallStartXComboBox = new System.Windows.Forms.ComboBox();
      this.OnRoomWallStartZUnitcombobox = new System.Windows.Forms.ComboBox();
      this.OnRoomWallStartYUnitcombobox = new System.Windows.Forms.ComboBox();
      this.OnRoomWallStartXUnitcombobox = new System.Windows.Forms.ComboBox();
      this.OnRoomWallStartZtextBox = new System.Windows.Forms.TextBox();
      this.OnRoomWallStartYtextBox = new System.Windows.Forms.TextBox();
      this.OnRoomWallStartXtextBox = new System.Windows.Forms.TextBox();
      this.OnRoomWallStartZlabel = new System.Windows.Forms.Label();
      this.OnRoomWallStartYlabel = new System.Windows.Forms.Label();
      this.OnRoomWallStartXlabel = new System.Windows.Forms.Label();
      this.InsideRoomgroupBox = new System.Windows.Forms.GroupBox();
      this.StartZUnitcomboBox = new System.Windows.Forms.ComboBox();
      this.StartYUnitcomboBox = new System.Windows.Forms.ComboBox();
      this.StartXUnitcomboBox = new System.Windows.Forms.ComboBox();
      this.inRoomStartZtextBox = new System.Windows.Forms.TextBox();
      this.inRoomStartYtextBox = new System.Windows.Forms.TextBox();
      this.inRoomStartXtextBox = new System.Windows.Forms.TextBox();
      this.inRoomStartZlabel = new System.Windows.Forms.Label();
      this.inRoomStartYlabel = new System.Windows.Forms.Label();
      this.inRoomStartXlabel = new System.Windows.Forms.Label();
      this.inRoomWallradioButton = new System.Windows.Forms.RadioButton();
      this.onRoomWallradioButton = new System.Windows.Forms.RadioButton();
      this.planecomboBox = new System.Windows.Forms.ComboBox();
      this.planeComboBoxlabel = new System.Windows.Forms.Label();
      this.tabPage2 = new System.Windows.Forms.TabPage();
      this.inletGroupBox = new System.Windows.Forms.GroupBox();
      this.reverseFlowDirectionCheckBox = new System.Windows.Forms.CheckBox();
      this.label1 = new System.Windows.Forms.Label();
      this.flowDirectiongroupBox = new System.Windows.Forms.GroupBox();
      this.rotationAngle2trackBar = new System.Windows.Forms.TrackBar();
      this.angle2numericUpDown = new System.Windows.Forms.NumericUpDown();
      this.rotationAngle2Label = new System.Windows.Forms.Label();
      this.rotationAngle1trackBar = new System.Windows.Forms.TrackBar();
      this.rotationAngle1Label = new System.Windows.Forms.Label();
      this.angle1numericUpDown = new System.Windows.Forms.NumericUpDown();
      this.temperatureUnitcomboBox = new System.Windows.Forms.ComboBox();
      this.temperaturetextBox = new System.Windows.Forms.TextBox();
      this.temperatureTextBoxLabel = new System.Windows.Forms.Label();
      this.velocityUnitComboBox = new System.Windows.Forms.ComboBox();
      this.velocitytextBox = new System.Windows.Forms.TextBox();
      this.specifyAngleButton = new System.Windows.Forms.RadioButton();
      this.velocityTextBoxLabel = new System.Windows.Forms.Label();
      this.normalToSurfaceradioButton = new System.Windows.Forms.RadioButton();
      this.airFlowRateUnitComboBox = new System.Windows.Forms.ComboBox();
      this.airFlowRatetextBox = new System.Windows.Forms.TextBox();
      this.airFlowRateLabel = new System.Windows.Forms.Label();
      this.OutletGroupBox = new System.Windows.Forms.GroupBox();
      this.pressureUnitcomboBox = new System.Windows.Forms.ComboBox();
      this.pressureTextBoxlabel = new System.Windows.Forms.Label();
      this.pressureTextBox = new System.Windows.Forms.TextBox();
      this.OutletradioButton = new System.Windows.Forms.RadioButton();
      this.InletradioButton = new System.Windows.Forms.RadioButton();
      this.OkButton = new System.Windows.Forms.Button();
      this.closeButton = new System.Windows.Forms.Button();
      this.AcceptButton = new System.Windows.Forms.Button();
      this.tabControl1.SuspendLayout();
      this.tabPage1.SuspendLayout();
      this.VelocittyIODimensionGroupBox.SuspendLayout();
      this.OnRoomWallgroupBox.SuspendLayout();
      this.InsideRoomgroupBox.SuspendLayout();
      this.tabPage2.SuspendLayout();
      this.inletGroupBox.SuspendLayout();
      this.flowDirectiongroupBox.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.rotationAngle2trackBar)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.angle2numericUpDown)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.rotationAngle1trackBar)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.angle1numericUpDown)).BeginInit();
      this.OutletGroupBox.SuspendLayout();
      this.SuspendLayout();
      // 
      // VelocityIONametextbox
      // 
      this.VelocityIONametextbox.Enabled = false;
      this.VelocityIONametextbox.Location = new System.Drawing.Point(81, 12);
      this.VelocityIONametextbox.Name = "VelocityIONametextbox";
      this.VelocityIONametextbox.Size = new System.Drawing.Size(100, 20);
      this.VelocityIONametextbox.TabIndex = 0;
      this.VelocityIONametextbox.TabStop = false;
      // 
      // inletNameLabel
      // 
      this.inletNameLabel.AutoSize = true;
      this.inletNameLabel.Location = new System.Drawing.Point(9, 16);
      this.inletNameLabel.Name = "inletNameLabel";
      this.inletNameLabel.Size = new System.Drawing.Size(61, 13);
      this.inletNameLabel.TabIndex = 1;
      this.inletNameLabel.Text = "Inlet Name:";
      // 
      // renameButton
      // 
      this.renameButton.BackColor = System.Drawing.SystemColors.ControlLight;
      this.renameButton.Location = new System.Drawing.Point(172, 10);
      this.renameButton.Name = "renameButton";
      this.renameButton.Size = new System.Drawing.Size(75, 23);
      this.renameButton.TabIndex = 2;
      this.renameButton.Text = "Rename";
      this.renameButton.UseVisualStyleBackColor = false;
      this.renameButton.Click += new System.EventHandler(this.renameButton_Click);
      // 
      // tabControl1
      // 
      this.tabControl1.Controls.Add(this.tabPage1);
      this.tabControl1.Controls.Add(this.tabPage2);
      this.tabControl1.Location = new System.Drawing.Point(12, 40);
      this.tabControl1.Name = "tabControl1";
      this.tabControl1.SelectedIndex = 0;
      this.tabControl1.Size = new System.Drawing.Size(254, 442);
      this.tabControl1.TabIndex = 3;
      // 
      // tabPage1
      // 
      this.tabPage1.Controls.Add(this.VelocittyIODimensionGroupBox);
      this.tabPage1.Controls.Add(this.OnRoomWallgroupBox);
      this.tabPage1.Controls.Add(this.InsideRoomgroupBox);
      this.tabPage1.Controls.Add(this.inRoomWallradioButton);
      this.tabPage1.Controls.Add(this.onRoomWallradioButton);
      this.tabPage1.Controls.Add(this.planecomboBox);
      this.tabPage1.Controls.Add(this.planeComboBoxlabel);
      this.tabPage1.Location = new System.Drawing.Point(4, 22);
      this.tabPage1.Name = "tabPage1";
      this.tabPage1.Padding = new System.Windows.Forms.Padding(3);
      this.tabPage1.Size = new System.Drawing.Size(246, 416);
      this.tabPage1.TabIndex = 0;
      this.tabPage1.Text = "General";
      this.tabPage1.UseVisualStyleBackColor = true;
      // 
      // VelocittyIODimensionGroupBox
      // 
      this.VelocittyIODimensionGroupBox.Controls.Add(this.dimensionZUnitComboBox);
      this.VelocittyIODimensionGroupBox.Controls.Add(this.dimensionYUnitComboBox);
      this.VelocittyIODimensionGroupBox.Controls.Add(this.dimensionXUnitComboBox);
      this.VelocittyIODimensionGroupBox.Controls.Add(this.dimensionZtextBox);
      this.VelocittyIODimensionGroupBox.Controls.Add(this.dimensionYtextBox);
      this.VelocittyIODimensionGroupBox.Controls.Add(this.dimensionXtextBox);
      this.VelocittyIODimensionGroupBox.Controls.Add(this.DimensionZlabel);
      this.VelocittyIODimensionGroupBox.Controls.Add(this.DimensionYlabel);
      this.VelocittyIODimensionGroupBox.Controls.Add(this.DimensionXlabel);
      this.VelocittyIODimensionGroupBox.Location = new System.Drawing.Point(6, 249);
      this.VelocittyIODimensionGroupBox.Name = "VelocittyIODimensionGroupBox";
      this.VelocittyIODimensionGroupBox.Size = new System.Drawing.Size(234, 134);
      this.VelocittyIODimensionGroupBox.TabIndex = 6;
      this.VelocittyIODimensionGroupBox.TabStop = false;
      this.VelocittyIODimensionGroupBox.Text = "Dimension";
      // 
      // dimensionZUnitComboBox
      // 
      this.dimensionZUnitComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
      this.dimensionZUnitComboBox.FormattingEnabled = true;
      this.dimensionZUnitComboBox.Items.AddRange(new object[] {
            "m",
            "cm",
            "ft",
            "in",
            "mm",
            "U"});
      this.dimensionZUnitComboBox.Location = new System.Drawing.Point(169, 101);
      this.dimensionZUnitComboBox.Name = "dimensionZUnitComboBox";
      this.dimensionZUnitComboBox.Size = new System.Drawing.Size(49, 21);
      this.dimensionZUnitComboBox.TabIndex = 9;
      this.dimensionZUnitComboBox.SelectedIndexChanged += new System.EventHandler(this.dimensionZUnitComboBox_SelectedIndexChanged);
      // 
      // dimensionYUnitComboBox
      // 
      this.dimensionYUnitComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
      this.dimensionYUnitComboBox.FormattingEnabled = true;
      this.dimensionYUnitComboBox.Items.AddRange(new object[] {
            "m",
            "cm",
            "ft",
            "in",
            "mm",
            "U"});
      this.dimensionYUnitComboBox.Location = new System.Drawing.Point(169, 65);
      this.dimensionYUnitComboBox.Name = "dimensionYUnitComboBox";
      this.dimensionYUnitComboBox.Size = new System.Drawing.Size(49, 21);
      this.dimensionYUnitComboBox.TabIndex = 8;
      this.dimensionYUnitComboBox.SelectedIndexChanged += new System.EventHandler(this.dimensionYUnitComboBox_SelectedIndexChanged);
      // 
      // dimensionXUnitComboBox
      // 
      this.dimensionXUnitComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
      this.dimensionXUnitComboBox.FormattingEnabled = true;
      this.dimensionXUnitComboBox.Items.AddRange(new object[] {
            "m",
            "cm",
            "ft",
            "in",
            "mm",
            "U"});
      this.dimensionXUnitComboBox.Location = new System.Drawing.Point(169, 27);
      this.dimensionXUnitComboBox.Name = "dimensionXUnitComboBox";
      this.dimensionXUnitComboBox.Size = new System.Drawing.Size(49, 21);
      this.dimensionXUnitComboBox.TabIndex = 7;
      this.dimensionXUnitComboBox.SelectedIndexChanged += new System.EventHandler(this.dimensionXUnitComboBox_SelectedIndexChanged);
      // 
      // dimensionZtextBox
      // 
      this.dimensionZtextBox.Location = new System.Drawing.Point(94, 102);
      this.dimensionZtextBox.Name = "dimensionZtextBox";
      this.dimensionZtextBox.Size = new System.Drawing.Size(66, 20);
      this.dimensionZtextBox.TabIndex = 5;
      this.dimensionZtextBox.TextChanged += new System.EventHandler(this.dimensionZtextBox_TextChanged);
      // 
      // dimensionYtextBox
      // 
      this.dimensionYtextBox.Location = new System.Drawing.Point(94, 65);
      this.dimensionYtextBox.Name = "dimensionYtextBox";
      this.dimensionYtextBox.Size = new System.Drawing.Size(66, 20);
      this.dimensionYtextBox.TabIndex = 4;
      this.dimensionYtextBox.TextChanged += new System.EventHandler(this.dimensionYtextBox_TextChanged);
      // 
      // dimensionXtextBox
      // 
      this.dimensionXtextBox.Location = new System.Drawing.Point(93, 27);
      this.dimensionXtextBox.Name = "dimensionXtextBox";
      this.dimensionXtextBox.Size = new System.Drawing.Size(66, 20);
      this.dimensionXtextBox.TabIndex = 3;
      this.dimensionXtextBox.TextChanged += new System.EventHandler(this.dimensionXtextBox_TextChanged);
      // 
      // DimensionZlabel
      // 
      this.DimensionZlabel.AutoSize = true;
      this.DimensionZlabel.Location = new System.Drawing.Point(10, 105);
      this.DimensionZlabel.Name = "DimensionZlabel";
      this.DimensionZlabel.Size = new System.Drawing.Size(66, 13);
      this.DimensionZlabel.TabIndex = 2;
      this.DimensionZlabel.Text = "Dimension Z";
      // 
      // DimensionYlabel
      // 
      this.DimensionYlabel.AutoSize = true;
      this.DimensionYlabel.Location = new System.Drawing.Point(10, 67);
      this.DimensionYlabel.Name = "DimensionYlabel";
      this.DimensionYlabel.Size = new System.Drawing.Size(66, 13);
      this.DimensionYlabel.TabIndex = 1;
      this.DimensionYlabel.Text = "Dimension Y";
      // 
      // DimensionXlabel
      // 
      this.DimensionXlabel.AutoSize = true;
      this.DimensionXlabel.Location = new System.Drawing.Point(10, 30);
      this.DimensionXlabel.Name = "DimensionXlabel";
      this.DimensionXlabel.Size = new System.Drawing.Size(66, 13);
      this.DimensionXlabel.TabIndex = 0;
      this.DimensionXlabel.Text = "Dimension X";
      // 
      // OnRoomWallgroupBox
      // 
      this.OnRoomWallgroupBox.Controls.Add(this.OnRoomWallStartZComboBox);
      this.OnRoomWallgroupBox.Controls.Add(this.OnRoomWallStartYComboBox);
      this.OnRoomWallgroupBox.Controls.Add(this.OnRoomWallStartXComboBox);
      this.OnRoomWallgroupBox.Controls.Add(this.OnRoomWallStartZUnitcombobox);
      this.OnRoomWallgroupBox.Controls.Add(this.OnRoomWallStartYUnitcombobox);
      this.OnRoomWallgroupBox.Controls.Add(this.OnRoomWallStartXUnitcombobox);
      this.OnRoomWallgroupBox.Controls.Add(this.OnRoomWallStartZtextBox);
      this.OnRoomWallgroupBox.Controls.Add(this.OnRoomWallStartYtextBox);
      this.OnRoomWallgroupBox.Controls.Add(this.OnRoomWallStartXtextBox);
      this.OnRoomWallgroupBox.Controls.Add(this.OnRoomWallStartZlabel);
      this.OnRoomWallgroupBox.Controls.Add(this.OnRoomWallStartYlabel);
      this.OnRoomWallgroupBox.Controls.Add(this.OnRoomWallStartXlabel);
      this.OnRoomWallgroupBox.Location = new System.Drawing.Point(6, 98);
      this.OnRoomWallgroupBox.Name = "OnRoomWallgroupBox";
      this.OnRoomWallgroupBox.Size = new System.Drawing.Size(234, 134);
      this.OnRoomWallgroupBox.TabIndex = 5;
      this.OnRoomWallgroupBox.TabStop = false;
      this.OnRoomWallgroupBox.Text = "On Room Walls";
      // 
      // OnRoomWallStartZComboBox
      // 
      this.OnRoomWallStartZComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
      this.OnRoomWallStartZComboBox.FormattingEnabled = true;
      this.OnRoomWallStartZComboBox.Location = new System.Drawing.Point(94, 96);
      this.OnRoomWallStartZComboBox.Name = "OnRoomWallStartZComboBox";
      this.OnRoomWallStartZComboBox.Size = new System.Drawing.Size(65, 21);
      this.OnRoomWallStartZComboBox.TabIndex = 11;
      this.OnRoomWallStartZComboBox.SelectedIndexChanged += new System.EventHandler(this.OnRoomWallStartZComboBox_SelectedIndexChanged);
      // 
      // OnRoomWallStartYComboBox
      // 
      this.OnRoomWallStartYComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
      this.OnRoomWallStartYComboBox.FormattingEnabled = true;
      this.OnRoomWallStartYComboBox.Location = new System.Drawing.Point(94, 56);
      this.OnRoomWallStartYComboBox.Name = "OnRoomWallStartYComboBox";
      this.OnRoomWallStartYComboBox.Size = new System.Drawing.Size(65, 21);
      this.OnRoomWallStartYComboBox.TabIndex = 10;
      this.OnRoomWallStartYComboBox.SelectedIndexChanged += new System.EventHandler(this.OnRoomWallStartYComboBox_SelectedIndexChanged);
      // 
      // OnRoomWallStartXComboBox
      // 
      this.OnRoomWallStartXComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
      this.OnRoomWallStartXComboBox.FormattingEnabled = true;
      this.OnRoomWallStartXComboBox.Location = new System.Drawing.Point(94, 17);
      this.OnRoomWallStartXComboBox.Name = "OnRoomWallStartXComboBox";
      this.OnRoomWallStartXComboBox.Size = new System.Drawing.Size(65, 21);
      this.OnRoomWallStartXComboBox.TabIndex = 9;
      this.OnRoomWallStartXComboBox.TabStop = false;
      this.OnRoomWallStartXComboBox.SelectedIndexChanged += new System.EventHandler(this.OnRoomWallStartXComboBox_SelectedIndexChanged);
      // 
      // OnRoomWallStartZUnitcombobox
      // 
      this.OnRoomWallStartZUnitcombobox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
      this.OnRoomWallStartZUnitcombobox.FormattingEnabled = true;
      this.OnRoomWallStartZUnitcombobox.Items.AddRange(new object[] {
            "m",
            "cm",
            "ft",
            "in",
            "mm",
            "U"});
      this.OnRoomWallStartZUnitcombobox.Location = new System.Drawing.Point(169, 96);
      this.OnRoomWallStartZUnitcombobox.Name = "OnRoomWallStartZUnitcombobox";
      this.OnRoomWallStartZUnitcombobox.Size = new System.Drawing.Size(49, 21);
      this.OnRoomWallStartZUnitcombobox.TabIndex = 8;
      this.OnRoomWallStartZUnitcombobox.SelectedIndexChanged += new System.EventHandler(this.OnRoomWallStartZUnitcombobox_SelectedIndexChanged);
      // 
      // OnRoomWallStartYUnitcombobox
      // 
      this.OnRoomWallStartYUnitcombobox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
      this.OnRoomWallStartYUnitcombobox.FormattingEnabled = true;
      this.OnRoomWallStartYUnitcombobox.Items.AddRange(new object[] {
            "m",
            "cm",
            "ft",
            "in",
            "mm",
            "U"});
      this.OnRoomWallStartYUnitcombobox.Location = new System.Drawing.Point(169, 57);
      this.OnRoomWallStartYUnitcombobox.Name = "OnRoomWallStartYUnitcombobox";
      this.OnRoomWallStartYUnitcombobox.Size = new System.Drawing.Size(49, 21);
      this.OnRoomWallStartYUnitcombobox.TabIndex = 7;
      this.OnRoomWallStartYUnitcombobox.SelectedIndexChanged += new System.EventHandler(this.OnRoomWallStartYUnitcombobox_SelectedIndexChanged);
      // 
      // OnRoomWallStartXUnitcombobox
      // 
      this.OnRoomWallStartXUnitcombobox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
      this.OnRoomWallStartXUnitcombobox.FormattingEnabled = true;
      this.OnRoomWallStartXUnitcombobox.Items.AddRange(new object[] {
            "m",
            "cm",
            "ft",
            "in",
            "mm",
            "U"});
      this.OnRoomWallStartXUnitcombobox.Location = new System.Drawing.Point(169, 17);
      this.OnRoomWallStartXUnitcombobox.Name = "OnRoomWallStartXUnitcombobox";
      this.OnRoomWallStartXUnitcombobox.Size = new System.Drawing.Size(49, 21);
      this.OnRoomWallStartXUnitcombobox.TabIndex = 6;
      this.OnRoomWallStartXUnitcombobox.SelectedIndexChanged += new System.EventHandler(this.OnRoomWallStartXUnitcombobox_SelectedIndexChanged);
      // 
      // OnRoomWallStartZtextBox
      // 
      this.OnRoomWallStartZtextBox.Location = new System.Drawing.Point(94, 96);
      this.OnRoomWallStartZtextBox.Name = "OnRoomWallStartZtextBox";
      this.OnRoomWallStartZtextBox.Size = new System.Drawing.Size(65, 20);
      this.OnRoomWallStartZtextBox.TabIndex = 5;
      // 
      // OnRoomWallStartYtextBox
      // 
      this.OnRoomWallStartYtextBox.Location = new System.Drawing.Point(94, 57);
      this.OnRoomWallStartYtextBox.Name = "OnRoomWallStartYtextBox";
      this.OnRoomWallStartYtextBox.Size = new System.Drawing.Size(65, 20);
      this.OnRoomWallStartYtextBox.TabIndex = 4;
      // 
      // OnRoomWallStartXtextBox
      // 
      this.OnRoomWallStartXtextBox.Location = new System.Drawing.Point(94, 17);
      this.OnRoomWallStartXtextBox.Name = "OnRoomWallStartXtextBox";
      this.OnRoomWallStartXtextBox.Size = new System.Drawing.Size(65, 20);
      this.OnRoomWallStartXtextBox.TabIndex = 3;
      // 
      // OnRoomWallStartZlabel
      // 
      this.OnRoomWallStartZlabel.AutoSize = true;
      this.OnRoomWallStartZlabel.Location = new System.Drawing.Point(10, 98);
      this.OnRoomWallStartZlabel.Name = "OnRoomWallStartZlabel";
      this.OnRoomWallStartZlabel.Size = new System.Drawing.Size(39, 13);
      this.OnRoomWallStartZlabel.TabIndex = 2;
      this.OnRoomWallStartZlabel.Text = "Start Z";
      // 
      // OnRoomWallStartYlabel
      // 
      this.OnRoomWallStartYlabel.AutoSize = true;
      this.OnRoomWallStartYlabel.Location = new System.Drawing.Point(10, 57);
      this.OnRoomWallStartYlabel.Name = "OnRoomWallStartYlabel";
      this.OnRoomWallStartYlabel.Size = new System.Drawing.Size(39, 13);
      this.OnRoomWallStartYlabel.TabIndex = 1;
      this.OnRoomWallStartYlabel.Text = "Start Y";
      // 
      // OnRoomWallStartXlabel
      // 
      this.OnRoomWallStartXlabel.AutoSize = true;
      this.OnRoomWallStartXlabel.Location = new System.Drawing.Point(10, 20);
      this.OnRoomWallStartXlabel.Name = "OnRoomWallStartXlabel";
      this.OnRoomWallStartXlabel.Size = new System.Drawing.Size(39, 13);
      this.OnRoomWallStartXlabel.TabIndex = 0;
      this.OnRoomWallStartXlabel.Text = "Start X";
      // 
      // InsideRoomgroupBox
      // 
      this.InsideRoomgroupBox.Controls.Add(this.StartZUnitcomboBox);
      this.InsideRoomgroupBox.Controls.Add(this.StartYUnitcomboBox);
      this.InsideRoomgroupBox.Controls.Add(this.StartXUnitcomboBox);
      this.InsideRoomgroupBox.Controls.Add(this.inRoomStartZtextBox);
      this.InsideRoomgroupBox.Controls.Add(this.inRoomStartYtextBox);
      this.InsideRoomgroupBox.Controls.Add(this.inRoomStartXtextBox);
      this.InsideRoomgroupBox.Controls.Add(this.inRoomStartZlabel);
      this.InsideRoomgroupBox.Controls.Add(this.inRoomStartYlabel);
      this.InsideRoomgroupBox.Controls.Add(this.inRoomStartXlabel);
      this.InsideRoomgroupBox.Location = new System.Drawing.Point(6, 98);
      this.InsideRoomgroupBox.Name = "InsideRoomgroupBox";
      this.InsideRoomgroupBox.Size = new System.Drawing.Size(234, 134);
      this.InsideRoomgroupBox.TabIndex = 4;
      this.InsideRoomgroupBox.TabStop = false;
      this.InsideRoomgroupBox.Text = "Inside Room";
      // 
      // StartZUnitcomboBox
      // 
      this.StartZUnitcomboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
      this.StartZUnitcomboBox.FormattingEnabled = true;
      this.StartZUnitcomboBox.Items.AddRange(new object[] {
            "m",
            "cm",
            "ft",
            "in",
            "mm",
            "U"});
      this.StartZUnitcomboBox.Location = new System.Drawing.Point(169, 96);
      this.StartZUnitcomboBox.Name = "StartZUnitcomboBox";
      this.StartZUnitcomboBox.Size = new System.Drawing.Size(49, 21);
      this.StartZUnitcomboBox.TabIndex = 8;
      this.StartZUnitcomboBox.SelectedIndexChanged += new System.EventHandler(this.StartZUnitcomboBox_SelectedIndexChanged);
      // 
      // StartYUnitcomboBox
      // 
      this.StartYUnitcomboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
      this.StartYUnitcomboBox.FormattingEnabled = true;
      this.StartYUnitcomboBox.Items.AddRange(new object[] {
            "m",
            "cm",
            "ft",
            "in",
            "mm",
            "U"});
      this.StartYUnitcomboBox.Location = new System.Drawing.Point(169, 57);
      this.StartYUnitcomboBox.Name = "StartYUnitcomboBox";
      this.StartYUnitcomboBox.Size = new System.Drawing.Size(49, 21);
      this.StartYUnitcomboBox.TabIndex = 7;
      this.StartYUnitcomboBox.SelectedIndexChanged += new System.EventHandler(this.StartYUnitcomboBox_SelectedIndexChanged);
      // 
      // StartXUnitcomboBox
      // 
      this.StartXUnitcomboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
      this.StartXUnitcomboBox.FormattingEnabled = true;
      this.StartXUnitcomboBox.Items.AddRange(new object[] {
            "m",
            "cm",
            "ft",
            "in",
            "mm",
            "U"});
      this.StartXUnitcomboBox.Location = new System.Drawing.Point(169, 17);
      this.StartXUnitcomboBox.Name = "StartXUnitcomboBox";
      this.StartXUnitcomboBox.Size = new System.Drawing.Size(49, 21);
      this.StartXUnitcomboBox.TabIndex = 6;
      this.StartXUnitcomboBox.SelectedIndexChanged += new System.EventHandler(this.StartXUnitcomboBox_SelectedIndexChanged);
      // 
      // inRoomStartZtextBox
      // 
      this.inRoomStartZtextBox.Location = new System.Drawing.Point(94, 96);
      this.inRoomStartZtextBox.Name = "inRoomStartZtextBox";
      this.inRoomStartZtextBox.Size = new System.Drawing.Size(65, 20);
      this.inRoomStartZtextBox.TabIndex = 5;
      this.inRoomStartZtextBox.TabStop = false;
      this.inRoomStartZtextBox.TextChanged += new System.EventHandler(this.inRoomStartZtextBox_TextChanged);
      // 
      // inRoomStartYtextBox
      // 
      this.inRoomStartYtextBox.Location = new System.Drawing.Point(94, 57);
      this.inRoomStartYtextBox.Name = "inRoomStartYtextBox";
      this.inRoomStartYtextBox.Size = new System.Drawing.Size(65, 20);
      this.inRoomStartYtextBox.TabIndex = 4;
      this.inRoomStartYtextBox.TabStop = false;
      this.inRoomStartYtextBox.TextChanged += new System.EventHandler(this.inRoomStartYtextBox_TextChanged);
      // 
      // inRoomStartXtextBox
      // 
      this.inRoomStartXtextBox.Location = new System.Drawing.Point(94, 17);
      this.inRoomStartXtextBox.Name = "inRoomStartXtextBox";
      this.inRoomStartXtextBox.Size = new System.Drawing.Size(65, 20);
      this.inRoomStartXtextBox.TabIndex = 3;
      this.inRoomStartXtextBox.TabStop = false;
      this.inRoomStartXtextBox.Text = "0";
      this.inRoomStartXtextBox.TextChanged += new System.EventHandler(this.inRoomStartXtextBox_TextChanged);
      // 
      // inRoomStartZlabel
      // 
      this.inRoomStartZlabel.AutoSize = true;
      this.inRoomStartZlabel.Location = new System.Drawing.Point(10, 98);
      this.inRoomStartZlabel.Name = "inRoomStartZlabel";
      this.inRoomStartZlabel.Size = new System.Drawing.Size(39, 13);
      this.inRoomStartZlabel.TabIndex = 2;
      this.inRoomStartZlabel.Text = "Start Z";
      // 
      // inRoomStartYlabel
      // 
      this.inRoomStartYlabel.AutoSize = true;
      this.inRoomStartYlabel.Location = new System.Drawing.Point(10, 57);
      this.inRoomStartYlabel.Name = "inRoomStartYlabel";
      this.inRoomStartYlabel.Size = new System.Drawing.Size(39, 13);
      this.inRoomStartYlabel.TabIndex = 1;
      this.inRoomStartYlabel.Text = "Start Y";
      // 
      // inRoomStartXlabel
      // 
      this.inRoomStartXlabel.AutoSize = true;
      this.inRoomStartXlabel.Location = new System.Drawing.Point(10, 20);
      this.inRoomStartXlabel.Name = "inRoomStartXlabel";
      this.inRoomStartXlabel.Size = new System.Drawing.Size(39, 13);
      this.inRoomStartXlabel.TabIndex = 0;
      this.inRoomStartXlabel.Text = "Start X";
      // 
      // inRoomWallradioButton
      // 
      this.inRoomWallradioButton.AutoSize = true;
      this.inRoomWallradioButton.Location = new System.Drawing.Point(136, 54);
      this.inRoomWallradioButton.Name = "inRoomWallradioButton";
      this.inRoomWallradioButton.Size = new System.Drawing.Size(65, 17);
      this.inRoomWallradioButton.TabIndex = 3;
      this.inRoomWallradioButton.TabStop = true;
      this.inRoomWallradioButton.Text = "In Room";
      this.inRoomWallradioButton.UseVisualStyleBackColor = true;
      this.inRoomWallradioButton.CheckedChanged += new System.EventHandler(this.inRoomWallradioButton_CheckedChanged);
      // 
      // onRoomWallradioButton
      // 
      this.onRoomWallradioButton.AutoSize = true;
      this.onRoomWallradioButton.Location = new System.Drawing.Point(6, 54);
      this.onRoomWallradioButton.Name = "onRoomWallradioButton";
      this.onRoomWallradioButton.Size = new System.Drawing.Size(99, 17);
      this.onRoomWallradioButton.TabIndex = 2;
      this.onRoomWallradioButton.TabStop = true;
      this.onRoomWallradioButton.Text = "On Room Walls";
      this.onRoomWallradioButton.UseVisualStyleBackColor = true;
      this.onRoomWallradioButton.CheckedChanged += new System.EventHandler(this.onRoomWallradioButton_CheckedChanged);
      // 
      // planecomboBox
      // 
      this.planecomboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
      this.planecomboBox.FormattingEnabled = true;
      this.planecomboBox.Items.AddRange(new object[] {
            "XY",
            "YZ",
            "XZ"});
      this.planecomboBox.Location = new System.Drawing.Point(118, 12);
      this.planecomboBox.Name = "planecomboBox";
      this.planecomboBox.Size = new System.Drawing.Size(106, 21);
      this.planecomboBox.TabIndex = 1;
      this.planecomboBox.SelectedIndexChanged += new System.EventHandler(this.planecomboBox_SelectedIndexChanged);
      // 
      // planeComboBoxlabel
      // 
      this.planeComboBoxlabel.AutoSize = true;
      this.planeComboBoxlabel.Location = new System.Drawing.Point(13, 16);
      this.planeComboBoxlabel.Name = "planeComboBoxlabel";
      this.planeComboBoxlabel.Size = new System.Drawing.Size(34, 13);
      this.planeComboBoxlabel.TabIndex = 0;
      this.planeComboBoxlabel.Text = "Plane";
      // 
      // tabPage2
      // 
      this.tabPage2.Controls.Add(this.inletGroupBox);
      this.tabPage2.Controls.Add(this.OutletGroupBox);
      this.tabPage2.Controls.Add(this.OutletradioButton);
      this.tabPage2.Controls.Add(this.InletradioButton);
      this.tabPage2.Location = new System.Drawing.Point(4, 22);
      this.tabPage2.Name = "tabPage2";
      this.tabPage2.Padding = new System.Windows.Forms.Padding(3);
      this.tabPage2.Size = new System.Drawing.Size(246, 416);
      this.tabPage2.TabIndex = 1;
      this.tabPage2.Text = "Air Flow";
      this.tabPage2.UseVisualStyleBackColor = true;
      // 
      // inletGroupBox
      // 
      this.inletGroupBox.Controls.Add(this.reverseFlowDirectionCheckBox);
      this.inletGroupBox.Controls.Add(this.label1);
      this.inletGroupBox.Controls.Add(this.flowDirectiongroupBox);
      this.inletGroupBox.Controls.Add(this.temperatureUnitcomboBox);
      this.inletGroupBox.Controls.Add(this.temperaturetextBox);
      this.inletGroupBox.Controls.Add(this.temperatureTextBoxLabel);
      this.inletGroupBox.Controls.Add(this.velocityUnitComboBox);
      this.inletGroupBox.Controls.Add(this.velocitytextBox);
      this.inletGroupBox.Controls.Add(this.specifyAngleButton);
      this.inletGroupBox.Controls.Add(this.velocityTextBoxLabel);
      this.inletGroupBox.Controls.Add(this.normalToSurfaceradioButton);
      this.inletGroupBox.Controls.Add(this.airFlowRateUnitComboBox);
      this.inletGroupBox.Controls.Add(this.airFlowRatetextBox);
      this.inletGroupBox.Controls.Add(this.airFlowRateLabel);
      this.inletGroupBox.Location = new System.Drawing.Point(6, 88);
      this.inletGroupBox.Name = "inletGroupBox";
      this.inletGroupBox.Size = new System.Drawing.Size(228, 322);
      this.inletGroupBox.TabIndex = 3;
      this.inletGroupBox.TabStop = false;
      this.inletGroupBox.Text = "Inlet";
      // 
      // reverseFlowDirectionCheckBox
      // 
      this.reverseFlowDirectionCheckBox.AutoSize = true;
      this.reverseFlowDirectionCheckBox.Location = new System.Drawing.Point(7, 299);
      this.reverseFlowDirectionCheckBox.Name = "reverseFlowDirectionCheckBox";
      this.reverseFlowDirectionCheckBox.Size = new System.Drawing.Size(136, 17);
      this.reverseFlowDirectionCheckBox.TabIndex = 12;
      this.reverseFlowDirectionCheckBox.Text = "Reverse Flow Direction";
      this.reverseFlowDirectionCheckBox.UseVisualStyleBackColor = true;
      this.reverseFlowDirectionCheckBox.CheckedChanged += new System.EventHandler(this.reverseFlowDirectionCheckBox_CheckedChanged);
      // 
      // label1
      // 
      this.label1.AutoSize = true;
      this.label1.Location = new System.Drawing.Point(7, 96);
      this.label1.Name = "label1";
      this.label1.Size = new System.Drawing.Size(74, 13);
      this.label1.TabIndex = 11;
      this.label1.Text = "Flow Direction";
      // 
      // flowDirectiongroupBox
      // 
      this.flowDirectiongroupBox.Controls.Add(this.rotationAngle2trackBar);
      this.flowDirectiongroupBox.Controls.Add(this.angle2numericUpDown);
      this.flowDirectiongroupBox.Controls.Add(this.rotationAngle2Label);
      this.flowDirectiongroupBox.Controls.Add(this.rotationAngle1trackBar);
      this.flowDirectiongroupBox.Controls.Add(this.rotationAngle1Label);
      this.flowDirectiongroupBox.Controls.Add(this.angle1numericUpDown);
      this.flowDirectiongroupBox.Location = new System.Drawing.Point(7, 126);
      this.flowDirectiongroupBox.Name = "flowDirectiongroupBox";
      this.flowDirectiongroupBox.Size = new System.Drawing.Size(214, 173);
      this.flowDirectiongroupBox.TabIndex = 10;
      this.flowDirectiongroupBox.TabStop = false;
      this.flowDirectiongroupBox.Text = "Rotation";
      // 
      // rotationAngle2trackBar
      // 
      this.rotationAngle2trackBar.Location = new System.Drawing.Point(15, 122);
      this.rotationAngle2trackBar.Maximum = 360;
      this.rotationAngle2trackBar.Minimum = -360;
      this.rotationAngle2trackBar.Name = "rotationAngle2trackBar";
      this.rotationAngle2trackBar.Size = new System.Drawing.Size(194, 45);
      this.rotationAngle2trackBar.SmallChange = 15;
      this.rotationAngle2trackBar.TabIndex = 7;
      this.rotationAngle2trackBar.Scroll += new System.EventHandler(this.rotationAngle2trackBar_Scroll);
      // 
      // angle2numericUpDown
      // 
      this.angle2numericUpDown.Increment = new decimal(new int[] {
            15,
            0,
            0,
            0});
      this.angle2numericUpDown.Location = new System.Drawing.Point(121, 96);
      this.angle2numericUpDown.Maximum = new decimal(new int[] {
            360,
            0,
            0,
            0});
      this.angle2numericUpDown.Minimum = new decimal(new int[] {
            360,
            0,
            0,
            -2147483648});
      this.angle2numericUpDown.Name = "angle2numericUpDown";
      this.angle2numericUpDown.Size = new System.Drawing.Size(81, 20);
      this.angle2numericUpDown.TabIndex = 6;
      this.angle2numericUpDown.ValueChanged += new System.EventHandler(this.angle2numericUpDown_ValueChanged);
      // 
      // rotationAngle2Label
      // 
      this.rotationAngle2Label.AutoSize = true;
      this.rotationAngle2Label.Location = new System.Drawing.Point(6, 98);
      this.rotationAngle2Label.Name = "rotationAngle2Label";
      this.rotationAngle2Label.Size = new System.Drawing.Size(35, 13);
      this.rotationAngle2Label.TabIndex = 5;
      this.rotationAngle2Label.Text = "label1";
      // 
      // rotationAngle1trackBar
      // 
      this.rotationAngle1trackBar.Location = new System.Drawing.Point(8, 45);
      this.rotationAngle1trackBar.Maximum = 360;
      this.rotationAngle1trackBar.Minimum = -360;
      this.rotationAngle1trackBar.Name = "rotationAngle1trackBar";
      this.rotationAngle1trackBar.Size = new System.Drawing.Size(194, 45);
      this.rotationAngle1trackBar.SmallChange = 15;
      this.rotationAngle1trackBar.TabIndex = 4;
      this.rotationAngle1trackBar.Scroll += new System.EventHandler(this.rotationAngle1trackBar_Scroll);
      // 
      // rotationAngle1Label
      // 
      this.rotationAngle1Label.AutoSize = true;
      this.rotationAngle1Label.Location = new System.Drawing.Point(6, 21);
      this.rotationAngle1Label.Name = "rotationAngle1Label";
      this.rotationAngle1Label.Size = new System.Drawing.Size(35, 13);
      this.rotationAngle1Label.TabIndex = 3;
      this.rotationAngle1Label.Text = "label1";
      // 
      // angle1numericUpDown
      // 
      this.angle1numericUpDown.Increment = new decimal(new int[] {
            15,
            0,
            0,
            0});
      this.angle1numericUpDown.Location = new System.Drawing.Point(121, 19);
      this.angle1numericUpDown.Maximum = new decimal(new int[] {
            360,
            0,
            0,
            0});
      this.angle1numericUpDown.Minimum = new decimal(new int[] {
            360,
            0,
            0,
            -2147483648});
      this.angle1numericUpDown.Name = "angle1numericUpDown";
      this.angle1numericUpDown.Size = new System.Drawing.Size(81, 20);
      this.angle1numericUpDown.TabIndex = 2;
      this.angle1numericUpDown.ValueChanged += new System.EventHandler(this.angle1numericUpDown_ValueChanged);
      // 
      // temperatureUnitcomboBox
      // 
      this.temperatureUnitcomboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
      this.temperatureUnitcomboBox.FormattingEnabled = true;
      this.temperatureUnitcomboBox.Items.AddRange(new object[] {
            "C",
            "K",
            "F",
            "R"});
      this.temperatureUnitcomboBox.Location = new System.Drawing.Point(162, 73);
      this.temperatureUnitcomboBox.Name = "temperatureUnitcomboBox";
      this.temperatureUnitcomboBox.Size = new System.Drawing.Size(62, 21);
      this.temperatureUnitcomboBox.TabIndex = 9;
      this.temperatureUnitcomboBox.SelectedIndexChanged += new System.EventHandler(this.temperatureUnitcomboBox_SelectedIndexChanged);
      // 
      // temperaturetextBox
      // 
      this.temperaturetextBox.Location = new System.Drawing.Point(80, 73);
      this.temperaturetextBox.Name = "temperaturetextBox";
      this.temperaturetextBox.Size = new System.Drawing.Size(76, 20);
      this.temperaturetextBox.TabIndex = 8;
      this.temperaturetextBox.TextChanged += new System.EventHandler(this.temperaturetextBox_TextChanged);
      // 
      // temperatureTextBoxLabel
      // 
      this.temperatureTextBoxLabel.AutoSize = true;
      this.temperatureTextBoxLabel.Location = new System.Drawing.Point(7, 75);
      this.temperatureTextBoxLabel.Name = "temperatureTextBoxLabel";
      this.temperatureTextBoxLabel.Size = new System.Drawing.Size(67, 13);
      this.temperatureTextBoxLabel.TabIndex = 7;
      this.temperatureTextBoxLabel.Text = "Temperature";
      // 
      // velocityUnitComboBox
      // 
      this.velocityUnitComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
      this.velocityUnitComboBox.FormattingEnabled = true;
      this.velocityUnitComboBox.Items.AddRange(new object[] {
            "m/s",
            "ft/s",
            "ft/min"});
      this.velocityUnitComboBox.Location = new System.Drawing.Point(162, 42);
      this.velocityUnitComboBox.Name = "velocityUnitComboBox";
      this.velocityUnitComboBox.Size = new System.Drawing.Size(62, 21);
      this.velocityUnitComboBox.TabIndex = 6;
      this.velocityUnitComboBox.SelectedIndexChanged += new System.EventHandler(this.velocityUnitComboBox_SelectedIndexChanged);
      // 
      // velocitytextBox
      // 
      this.velocitytextBox.Enabled = false;
      this.velocitytextBox.Location = new System.Drawing.Point(80, 42);
      this.velocitytextBox.Name = "velocitytextBox";
      this.velocitytextBox.Size = new System.Drawing.Size(76, 20);
      this.velocitytextBox.TabIndex = 5;
      // 
      // specifyAngleButton
      // 
      this.specifyAngleButton.AutoSize = true;
      this.specifyAngleButton.Location = new System.Drawing.Point(132, 111);
      this.specifyAngleButton.Name = "specifyAngleButton";
      this.specifyAngleButton.Size = new System.Drawing.Size(90, 17);
      this.specifyAngleButton.TabIndex = 1;
      this.specifyAngleButton.TabStop = true;
      this.specifyAngleButton.Text = "Specify Angle";
      this.specifyAngleButton.UseVisualStyleBackColor = true;
      this.specifyAngleButton.CheckedChanged += new System.EventHandler(this.specifyAngleButton_CheckedChanged);
      // 
      // velocityTextBoxLabel
      // 
      this.velocityTextBoxLabel.AutoSize = true;
      this.velocityTextBoxLabel.Location = new System.Drawing.Point(7, 45);
      this.velocityTextBoxLabel.Name = "velocityTextBoxLabel";
      this.velocityTextBoxLabel.Size = new System.Drawing.Size(44, 13);
      this.velocityTextBoxLabel.TabIndex = 4;
      this.velocityTextBoxLabel.Text = "Velocity";
      // 
      // normalToSurfaceradioButton
      // 
      this.normalToSurfaceradioButton.AutoSize = true;
      this.normalToSurfaceradioButton.Location = new System.Drawing.Point(7, 111);
      this.normalToSurfaceradioButton.Name = "normalToSurfaceradioButton";
      this.normalToSurfaceradioButton.Size = new System.Drawing.Size(110, 17);
      this.normalToSurfaceradioButton.TabIndex = 0;
      this.normalToSurfaceradioButton.TabStop = true;
      this.normalToSurfaceradioButton.Text = "Normal to Surface";
      this.normalToSurfaceradioButton.UseVisualStyleBackColor = true;
      this.normalToSurfaceradioButton.CheckedChanged += new System.EventHandler(this.normalToSurfaceradioButton_CheckedChanged);
      // 
      // airFlowRateUnitComboBox
      // 
      this.airFlowRateUnitComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
      this.airFlowRateUnitComboBox.FormattingEnabled = true;
      this.airFlowRateUnitComboBox.Items.AddRange(new object[] {
            "cfm",
            "m3/sec"});
      this.airFlowRateUnitComboBox.Location = new System.Drawing.Point(162, 16);
      this.airFlowRateUnitComboBox.Name = "airFlowRateUnitComboBox";
      this.airFlowRateUnitComboBox.Size = new System.Drawing.Size(62, 21);
      this.airFlowRateUnitComboBox.TabIndex = 3;
      this.airFlowRateUnitComboBox.SelectedIndexChanged += new System.EventHandler(this.airFlowRateUnitComboBox_SelectedIndexChanged);
      // 
      // airFlowRatetextBox
      // 
      this.airFlowRatetextBox.Location = new System.Drawing.Point(80, 16);
      this.airFlowRatetextBox.Name = "airFlowRatetextBox";
      this.airFlowRatetextBox.Size = new System.Drawing.Size(76, 20);
      this.airFlowRatetextBox.TabIndex = 1;
      this.airFlowRatetextBox.TextChanged += new System.EventHandler(this.airFlowRatetextBox_TextChanged);
      // 
      // airFlowRateLabel
      // 
      this.airFlowRateLabel.AutoSize = true;
      this.airFlowRateLabel.Location = new System.Drawing.Point(7, 19);
      this.airFlowRateLabel.Name = "airFlowRateLabel";
      this.airFlowRateLabel.Size = new System.Drawing.Size(55, 13);
      this.airFlowRateLabel.TabIndex = 0;
      this.airFlowRateLabel.Text = "Flow Rate";
      // 
      // OutletGroupBox
      // 
      this.OutletGroupBox.Controls.Add(this.pressureUnitcomboBox);
      this.OutletGroupBox.Controls.Add(this.pressureTextBoxlabel);
      this.OutletGroupBox.Controls.Add(this.pressureTextBox);
      this.OutletGroupBox.Location = new System.Drawing.Point(6, 29);
      this.OutletGroupBox.Name = "OutletGroupBox";
      this.OutletGroupBox.Size = new System.Drawing.Size(228, 53);
      this.OutletGroupBox.TabIndex = 2;
      this.OutletGroupBox.TabStop = false;
      this.OutletGroupBox.Enabled = false;
      this.OutletGroupBox.Text = "Outlet";
      // 
      // pressureUnitcomboBox
      // 
      this.pressureUnitcomboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
      this.pressureUnitcomboBox.FormattingEnabled = true;
      this.pressureUnitcomboBox.Items.AddRange(new object[] {
            "Pa",
            "mmHg",
            "in H2O",
            "lbf/in2",
            "lbf/ft2"});
      this.pressureUnitcomboBox.Location = new System.Drawing.Point(163, 19);
      this.pressureUnitcomboBox.Name = "pressureUnitcomboBox";
      this.pressureUnitcomboBox.Size = new System.Drawing.Size(62, 21);
      this.pressureUnitcomboBox.TabIndex = 2;
      this.pressureUnitcomboBox.SelectedIndexChanged += new System.EventHandler(this.pressureUnitcomboBox_SelectedIndexChanged);
      // 
      // pressureTextBoxlabel
      // 
      this.pressureTextBoxlabel.AutoSize = true;
      this.pressureTextBoxlabel.Location = new System.Drawing.Point(7, 22);
      this.pressureTextBoxlabel.Name = "pressureTextBoxlabel";
      this.pressureTextBoxlabel.Size = new System.Drawing.Size(48, 13);
      this.pressureTextBoxlabel.TabIndex = 1;
      this.pressureTextBoxlabel.Text = "Pressure";
      // 
      // pressureTextBox
      // 
      this.pressureTextBox.Location = new System.Drawing.Point(80, 19);
      this.pressureTextBox.Name = "pressureTextBox";
      this.pressureTextBox.Size = new System.Drawing.Size(77, 20);
      this.pressureTextBox.TabIndex = 0;
      this.pressureTextBox.TextChanged += new System.EventHandler(this.pressureTextBox_TextChanged);
      // 
      // OutletradioButton
      // 
      this.OutletradioButton.AutoSize = true;
      this.OutletradioButton.Location = new System.Drawing.Point(119, 6);
      this.OutletradioButton.Name = "OutletradioButton";
      this.OutletradioButton.Size = new System.Drawing.Size(107, 17);
      this.OutletradioButton.TabIndex = 1;
      this.OutletradioButton.Text = "Outlet from Room";
      this.OutletradioButton.UseVisualStyleBackColor = true;
      this.OutletradioButton.CheckedChanged += new System.EventHandler(this.OutletradioButton_CheckedChanged);
      // 
      // InletradioButton
      // 
      this.InletradioButton.AutoSize = true;
      this.InletradioButton.Checked = true;
      this.InletradioButton.Location = new System.Drawing.Point(6, 6);
      this.InletradioButton.Name = "InletradioButton";
      this.InletradioButton.Size = new System.Drawing.Size(88, 17);
      this.InletradioButton.TabIndex = 0;
      this.InletradioButton.TabStop = true;
      this.InletradioButton.Text = "Inlet to Room";
      this.InletradioButton.UseVisualStyleBackColor = true;
      this.InletradioButton.CheckedChanged += new System.EventHandler(this.InletradioButton_CheckedChanged);
      // 
      // OkButton
      // 
      this.OkButton.BackColor = System.Drawing.SystemColors.ControlLight;
      this.OkButton.Location = new System.Drawing.Point(104, 488);
      this.OkButton.Name = "OkButton";
      this.OkButton.Size = new System.Drawing.Size(75, 23);
      this.OkButton.TabIndex = 4;
      this.OkButton.Text = "OK";
      this.OkButton.UseVisualStyleBackColor = false;
      this.OkButton.Click += new System.EventHandler(this.ok_Click);
      // 
      // closeButton
      // 
      this.closeButton.BackColor = System.Drawing.SystemColors.ControlLight;
      this.closeButton.Location = new System.Drawing.Point(185, 488);
      this.closeButton.Name = "closeButton";
      this.closeButton.Size = new System.Drawing.Size(75, 23);
      this.closeButton.TabIndex = 5;
      this.closeButton.Text = "Close";
      this.closeButton.UseVisualStyleBackColor = false;
      this.closeButton.Click += new System.EventHandler(this.closeButton_Click);
      // 
      // AcceptButton
      // 
      this.AcceptButton.BackColor = System.Drawing.SystemColors.ControlLight;
      this.AcceptButton.Enabled = false;
      this.AcceptButton.Location = new System.Drawing.Point(171, 10);
      this.AcceptButton.Name = "AcceptButton";
      this.AcceptButton.Size = new System.Drawing.Size(75, 23);
      this.AcceptButton.TabIndex = 1;
      this.AcceptButton.Text = "Accept";
      this.AcceptButton.UseVisualStyleBackColor = false;
      this.AcceptButton.Click += new System.EventHandler(this.AcceptButton_Click);
      // 
      // VelocityInletOutletEditorView
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.ClientSize = new System.Drawing.Size(271, 518);
      this.ControlBox = false;
      this.Controls.Add(this.renameButton);
      this.Controls.Add(this.AcceptButton);
      this.Controls.Add(this.closeButton);
      this.Controls.Add(this.OkButton);
      this.Controls.Add(this.tabControl1);
      this.Controls.Add(this.inletNameLabel);
      this.Controls.Add(this.VelocityIONametextbox);
      this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
      this.Name = "VelocityInletOutletEditorView";
      this.Text = "Velocity Inlet/Outlet Editor";
      this.tabControl1.ResumeLayout(false);
      this.tabPage1.ResumeLayout(false);
      this.tabPage1.PerformLayout();
      this.VelocittyIODimensionGroupBox.ResumeLayout(false);
      this.VelocittyIODimensionGroupBox.PerformLayout();
      this.OnRoomWallgroupBox.ResumeLayout(false);
      this.OnRoomWallgroupBox.PerformLayout();
      this.InsideRoomgroupBox.ResumeLayout(false);
      this.InsideRoomgroupBox.PerformLayout();
      this.tabPage2.ResumeLayout(false);
      this.tabPage2.PerformLayout();
      this.inletGroupBox.ResumeLayout(false);
      this.inletGroupBox.PerformLayout();
      this.flowDirectiongroupBox.ResumeLayout(false);
      this.flowDirectiongroupBox.PerformLayout();
      ((System.ComponentModel.ISupportInitialize)(this.rotationAngle2trackBar)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.angle2numericUpDown)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.rotationAngle1trackBar)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.angle1numericUpDown)).EndInit();
      this.OutletGroupBox.ResumeLayout(false);
      this.OutletGroupBox.PerformLayout();
      this.ResumeLayout(false);
      this.PerformLayout();

    }
    #endregion

    
  }
}

/*
 * A sensor editor window lets the user set a sensor's name and its start position on three axes,
 * and trades named commands with its controller through ViewBase. Commands coming in through
 * HandleCommandEvent fill the fields and show the form, reload them, or swap in a new value and
 * range after a unit change. User edits go out through FireViewPropertyChanged as UpdatePosition,
 * UpdateStartXUnit/Y/Z, UpdateName and ReloadData. On each axis a track bar counting hundredths, a
 * text box and a unit combo stay in step: scrolling writes the text, and a text change moves the
 * bar and posts the whole position with all three units. The track bar ranges come from the room
 * when the form is built, and are later replaced by ranges the controller sends back.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Welvoro.Comm.Context;
using Welvoro.Comm.Commands;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.CoolSim.Comms;
using Welvoro.Comm.AtomLists;

namespace Welvoro.CoolSim.Forms.Views
{
    public partial class SensorEditorNewView : ViewBase
    {
        /// <summary>
        /// Room of the current document, read in the constructor to size the track bars.
        /// </summary>
        Room m_room;
        public SensorEditorNewView(ICommContext context)
            : base(context)
        {
            // Must run first, because it creates the track bars that the lines below configure.
            InitializeComponent();

            // Assumes the context's root document is a CoolSimDoc; any other type makes the cast
            // throw.
            CoolSimDoc doc = (CoolSimDoc)context.CurrentRootDocument;
            m_room = doc.GetRoom();
            // Track bars hold integers, so positions are stored in hundredths: a room 4.2 wide
            // gives an X maximum of 420.
            StartXtrackBar.Maximum = (int)(m_room.Size.X.Value * 100);
            // Y can reach up into the return plenum, so its top is room height plus that plenum:
            // 3.0 + 0.6 gives 360.
            StartYtrackBar.Maximum = (int)((m_room.Size.Y.Value + m_room.ReturnPlenumHeight.Value) * 100);
            StartZtrackBar.Maximum = (int)(m_room.Size.Z.Value * 100);
            StartXtrackBar.Minimum = 0;
            // Y can also go below the floor by the supply plenum height: 0.4 gives a minimum of
            // -40.
            StartYtrackBar.Minimum = -(int)(m_room.SupplyPlenumHeight.Value * 100);
            StartZtrackBar.Minimum = 0;
        }


        /// <summary>
        /// Routes each command by its name; names not listed here are ignored.
        /// </summary>
        public override void HandleCommandEvent(IModel sender, CommandEventArgs args)
        {
            switch (args.CommandName)
            {
                case "UpdateAndShowDialog":
                    // Fills the fields from the model and makes the form visible.
                    updateAndShowDialog(args.Data);
                    break;
                case "UpdateStartXValue":
                    updateStartXValue(args.Data);
                    break;
                case "UpdateStartYValue":
                    updateStartYValue(args.Data);
                    break;
                case "UpdateStartZValue":
                    updateStartZValue(args.Data);
                    break;
                case "ReloadData":
                    // Answer to the ReloadData request sent by the OK button.
                    reloadData(args.Data);
                    break;
                // The model refuses an empty name.
                case "InValid":
                    Welvoro.Comm.Gui.UtilityControls.DaylightMessageBox.Show("Some values aren't valid.\nCheck the entries, then try again.", "CoolSim", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    break;
            }
        }
        /// <summary>
        /// Expects the keys StartPosition, SensorName and Unit; a missing key or a StartPosition
        /// that is not a TripletComm makes this throw.
        /// </summary>
        private void updateAndShowDialog(Dictionary<string, object> data)
        {
            TripletComm pos = data["StartPosition"] as TripletComm;
            SensorNameTextBox.Text = data["SensorName"].ToString();
            string strUnit = data["Unit"] as string;
            // Units are set before the text boxes, so by the time the text changes post
            // UpdatePosition, the unit combos already hold the new unit.
            setUnit(strUnit);
            StartXtextBox.Text = pos.X.Value.ToString();
            StartYtextBox.Text = pos.Y.Value.ToString();
            StartZtextBox.Text = pos.Z.Value.ToString();
            // Show rather than ShowDialog, so the form stays modeless and this call returns at
            // once.
            Show();
        }
        /// <summary>
        /// Applies one unit to all three axes. Each index matches the item order in the combos (m,
        /// cm, ft, in, mm, U). An unknown unit leaves the selections as they were. Changing a
        /// selection raises SelectedIndexChanged, which sends that axis's unit command.
        /// </summary>
        private void setUnit(string unit)
        {
            switch (unit)
            {
                case "m":
                    StartXUnitcomboBox.SelectedIndex = 0;
                    StartYUnitcomboBox.SelectedIndex = 0;
                    StartZUnitcomboBox.SelectedIndex = 0;
                    break;
                case "cm":
                    StartXUnitcomboBox.SelectedIndex = 1;
                    StartYUnitcomboBox.SelectedIndex = 1;
                    StartZUnitcomboBox.SelectedIndex = 1;
                    break;
                case "ft":
                    StartXUnitcomboBox.SelectedIndex = 2;
                    StartYUnitcomboBox.SelectedIndex = 2;
                    StartZUnitcomboBox.SelectedIndex = 2;
                    break;
                case "in":
                    StartXUnitcomboBox.SelectedIndex = 3;
                    StartYUnitcomboBox.SelectedIndex = 3;
                    StartZUnitcomboBox.SelectedIndex = 3;
                    break;
                case "mm":
                    StartXUnitcomboBox.SelectedIndex = 4;
                    StartYUnitcomboBox.SelectedIndex = 4;
                    StartZUnitcomboBox.SelectedIndex = 4;
                    break;
                case "U":
                    StartXUnitcomboBox.SelectedIndex = 5;
                    StartYUnitcomboBox.SelectedIndex = 5;
                    StartZUnitcomboBox.SelectedIndex = 5;
                    break;
            }
        }
        #region input UI event handler
        private void CloseButton_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Turns the hundredths back into a position, so 250 becomes 2.5. Writing the text raises
        /// TextChanged, and that handler posts the new position.
        /// </summary>
        private void StartXtrackBar_Scroll(object sender, EventArgs e)
        {
            double trackerValue = StartXtrackBar.Value;
            trackerValue /= 100.0;
            StartXtextBox.Text = trackerValue.ToString();
        }

        private void StartYtrackBar_Scroll(object sender, EventArgs e)
        {
            double trackerValue = StartYtrackBar.Value;
            trackerValue /= 100.0;
            StartYtextBox.Text = trackerValue.ToString();
        }

        private void StartZtrackBar_Scroll(object sender, EventArgs e)
        {
            double trackerValue = StartZtrackBar.Value;
            trackerValue /= 100.0;
            StartZtextBox.Text = trackerValue.ToString();
        }

        /// <summary>
        /// Parses the text, moves the track bar and, once all three boxes hold text, posts
        /// UpdatePosition with the full position and each axis's unit.
        /// </summary>
        private void StartXtextBox_TextChanged(object sender, EventArgs e)
        {
            try
            {
                // Empty or non-numeric text throws here, and the catch below drops the edit
                // without sending anything.
                double value = Convert.ToDouble(StartXtextBox.Text);
                value *= 100.0;
                // Over the maximum, the text is replaced by the maximum. Assigning Text raises
                // TextChanged again, and that nested call moves the bar and posts the clamped
                // value.
                if (value > StartXtrackBar.Maximum)
                {
                    double val = StartXtrackBar.Maximum;
                    val /= 100.0;
                    StartXtextBox.Text = val.ToString();
                }
                else
                    StartXtrackBar.Value = (int)value;

                // Keeps the caret at the end after text is assigned in code. Because scrolling
                // also reaches this handler, dragging a track bar moves the focus to its text box.
                StartXtextBox.Focus();
                StartXtextBox.SelectionStart = StartXtextBox.Text.Length;

                // Each box is parsed again here, and the other two must parse as well, or the
                // catch silently drops the position.
                if (StartXtextBox.Text != "" && StartYtextBox.Text != "" && StartZtextBox.Text != "")
                {
                    double X = Convert.ToDouble(StartXtextBox.Text);
                    double Y = Convert.ToDouble(StartYtextBox.Text);
                    double Z = Convert.ToDouble(StartZtextBox.Text);
                    String XUnit = StartXUnitcomboBox.Text;
                    String YUnit = StartYUnitcomboBox.Text;
                    String ZUnit = StartZUnitcomboBox.Text;
                    TripletComm position = new TripletComm(X, Y, Z);
                    Dictionary<String, Object> data = new Dictionary<string, object>();
                    data.Add("Position", position);
                    data.Add("SensorStartXUnit", XUnit);
                    data.Add("SensorStartYUnit", YUnit);
                    data.Add("SensorStartZUnit", ZUnit);
                    CommandEventArgs changeXYZ = CreateCommandEventArgs("UpdatePosition", data);
                    FireViewPropertyChanged(this, changeXYZ);
                }
            }
            catch
            {
                return;
            }
        }

        /// <summary>
        /// Y copy of the X handler. Its track bar can go negative down to the supply plenum, so
        /// values such as -0.3 are accepted when they are in range.
        /// </summary>
        private void StartYtextBox_TextChanged(object sender, EventArgs e)
        {
            try
            {
                double value = Convert.ToDouble(StartYtextBox.Text);
                value *= 100.0;
                if (value > StartYtrackBar.Maximum)
                {
                    double val = StartYtrackBar.Maximum;
                    val /= 100.0;
                    StartYtextBox.Text = val.ToString();
                }
                else
                    StartYtrackBar.Value = (int)value;

                StartYtextBox.Focus();
                StartYtextBox.SelectionStart = StartYtextBox.Text.Length;
                if (StartXtextBox.Text != "" && StartYtextBox.Text != "" && StartZtextBox.Text != "")
                {
                    double X = Convert.ToDouble(StartXtextBox.Text);
                    double Y = Convert.ToDouble(StartYtextBox.Text);
                    double Z = Convert.ToDouble(StartZtextBox.Text);
                    String XUnit = StartXUnitcomboBox.Text;
                    String YUnit = StartYUnitcomboBox.Text;
                    String ZUnit = StartZUnitcomboBox.Text;
                    TripletComm position = new TripletComm(X, Y, Z);
                    Dictionary<String, Object> data = new Dictionary<string, object>();
                    data.Add("Position", position);
                    data.Add("SensorStartXUnit", XUnit);
                    data.Add("SensorStartYUnit", YUnit);
                    data.Add("SensorStartZUnit", ZUnit);
                    CommandEventArgs changeXYZ = CreateCommandEventArgs("UpdatePosition", data);
                    FireViewPropertyChanged(this, changeXYZ);
                }
            }
            catch
            {
                return;
            }
        }

        /// <summary>
        /// Z copy of the X handler, with the same clamping and posting.
        /// </summary>
        private void StartZtextBox_TextChanged(object sender, EventArgs e)
        {
            try
            {
                double value = Convert.ToDouble(StartZtextBox.Text);
                value *= 100.0;
                if (value > StartZtrackBar.Maximum)
                {
                    double val = StartZtrackBar.Maximum;
                    val /= 100.0;
                    StartZtextBox.Text = val.ToString();
                }
                else
                    StartZtrackBar.Value = (int)value;
                StartZtextBox.Focus();
                StartZtextBox.SelectionStart = StartZtextBox.Text.Length;

                if (StartXtextBox.Text != "" && StartYtextBox.Text != "" && StartZtextBox.Text != "")
                {
                    double X = Convert.ToDouble(StartXtextBox.Text);
                    double Y = Convert.ToDouble(StartYtextBox.Text);
                    double Z = Convert.ToDouble(StartZtextBox.Text);
                    String XUnit = StartXUnitcomboBox.Text;
                    String YUnit = StartYUnitcomboBox.Text;
                    String ZUnit = StartZUnitcomboBox.Text;
                    TripletComm position = new TripletComm(X, Y, Z);
                    Dictionary<String, Object> data = new Dictionary<string, object>();
                    data.Add("Position", position);
                    data.Add("SensorStartXUnit", XUnit);
                    data.Add("SensorStartYUnit", YUnit);
                    data.Add("SensorStartZUnit", ZUnit);
                    CommandEventArgs changeXYZ = CreateCommandEventArgs("UpdatePosition", data);
                    FireViewPropertyChanged(this, changeXYZ);
                }
            }
            catch
            {
                return;
            }
        }
        /// <summary>
        /// Sends only the newly chosen X unit. The new value and range come back through the
        /// UpdateStartXValue command.
        /// </summary>
        private void StartXUnitcomboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            String unit = StartXUnitcomboBox.Text;
            Dictionary<String, Object> data = new Dictionary<string, object>();
            data.Add("StartXUnit", unit);
            CommandEventArgs changeXUnit = CreateCommandEventArgs("UpdateStartXUnit", data);
            FireViewPropertyChanged(this, changeXUnit);
        }
        /// <summary>
        /// Sets the range before the text, so the converted value is checked against the new
        /// maximum and not the old one. Writing the text then runs the TextChanged path, which
        /// posts UpdatePosition.
        /// </summary>
        private void updateStartXValue(Dictionary<string, object> data)
        {
            if (data["UpdatedStartXValue"] == "" || data["UpdatedStartXTrackBarRange"] == "")
                return;
            try
            {
                // The range arrives as a position, so it is scaled to hundredths the same way as
                // in the constructor.
                StartXtrackBar.Maximum = (int)(Convert.ToDouble(data["UpdatedStartXTrackBarRange"]) * 100.0);
                StartXtextBox.Text = Convert.ToDouble(data["UpdatedStartXValue"]).ToString();
            }
            catch
            {
                return;
            }
        }

        private void StartYUnitcomboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            String unit = StartYUnitcomboBox.Text;
            Dictionary<String, Object> data = new Dictionary<string, object>();
            data.Add("StartYUnit", unit);
            CommandEventArgs changeYUnit = CreateCommandEventArgs("UpdateStartYUnit", data);
            FireViewPropertyChanged(this, changeYUnit);
        }
        private void updateStartYValue(Dictionary<string, object> data)
        {
            if (data["UpdatedStartYValue"] == "" || data["UpdatedStartYTrackBarRange"] == "")
                return;
            try
            {
                // Y also takes a lower range, negated and scaled the same way as the supply plenum
                // height in the constructor, so a lower range of 0.4 gives -40.
                StartYtrackBar.Minimum = -(int)(Convert.ToDouble(data["UpdatedStartYTrackBarLowerRange"]) * 100.0);
                StartYtrackBar.Maximum = (int)(Convert.ToDouble(data["UpdatedStartYTrackBarRange"]) * 100.0);
                StartYtextBox.Text = Convert.ToDouble(data["UpdatedStartYValue"]).ToString();
            }
            catch
            {
                return;
            }
        }

        private void StartZUnitcomboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            String unit = StartZUnitcomboBox.Text;
            Dictionary<String, Object> data = new Dictionary<string, object>();
            data.Add("StartZUnit", unit);
            CommandEventArgs changeZUnit = CreateCommandEventArgs("UpdateStartZUnit", data);
            FireViewPropertyChanged(this, changeZUnit);
        }
        /// <summary>
        /// Z version of updateStartXValue: the range is set first, then the value, which goes
        /// through TextChanged.
        /// </summary>
        private void updateStartZValue(Dictionary<string, object> data)
        {
            if (data["UpdatedStartZValue"] == "" || data["UpdatedStartZTrackBarRange"] == "")
                return;
            try
            {
                StartZtrackBar.Maximum = (int)(Convert.ToDouble(data["UpdatedStartZTrackBarRange"]) * 100.0);
                StartZtextBox.Text = Convert.ToDouble(data["UpdatedStartZValue"]).ToString();
            }
            catch
            {
                return;
            }
        }

        /// <summary>
        /// The name is passed through paraAllignedName and written back into the box, so the user
        /// sees exactly the name that is sent with UpdateName.
        /// </summary>
        private void RenameButton_Click(object sender, EventArgs e)
        {
            Dictionary<string, object> data = new Dictionary<string, object>();
            SensorNameTextBox.Text = paraAllignedName(SensorNameTextBox.Text);
            data.Add("SensorName", SensorNameTextBox.Text);
            CommandEventArgs renameFan = CreateCommandEventArgs("UpdateName", data);
            FireViewPropertyChanged(this, renameFan);
        }

        /// <summary>
        /// Sends only the three current units as ReloadData. It does not close the form. The answer
        /// comes back through the ReloadData command and is handled by reloadData.
        /// </summary>
        private void OKbutton_Click(object sender, EventArgs e)
        {
            String XUnit = StartXUnitcomboBox.Text;
            String YUnit = StartYUnitcomboBox.Text;
            String ZUnit = StartZUnitcomboBox.Text;
            Dictionary<String, Object> data = new Dictionary<string, object>();
            data.Add("SensorStartXUnit", XUnit);
            data.Add("SensorStartYUnit", YUnit);
            data.Add("SensorStartZUnit", ZUnit);
            CommandEventArgs renameFan = CreateCommandEventArgs("ReloadData", data);
            FireViewPropertyChanged(this, renameFan);
        }
        /// <summary>
        /// Reads CurrentPosition and SensorName. Each text assignment raises TextChanged, so the
        /// reloaded position is clamped and posted back the same way as a typed edit, while the
        /// units are left unchanged.
        /// </summary>
        private void reloadData(Dictionary<string, object> data)
        {
            TripletComm pos = data["CurrentPosition"] as TripletComm;
            SensorNameTextBox.Text = data["SensorName"].ToString();
            StartXtextBox.Text = pos.X.Value.ToString();
            StartYtextBox.Text = pos.Y.Value.ToString();
            StartZtextBox.Text = pos.Z.Value.ToString();
        }
        #endregion


    }
}

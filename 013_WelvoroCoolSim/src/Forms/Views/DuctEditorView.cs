/*
 * Lets the user edit one object's center position, size, length direction, name, unit, lock state
 * and connection state, and reports each edit outward as a named command. A controller sends
 * "UpdateAndShow" or "ReloadData" with a ViewData. loadComponents copies that data into the
 * controls, mapping the object's axis onto one length slider and two cross-section sliders, and
 * attaches the slider, direction and rename handlers only after that. Each user edit then goes
 * through a fire method, which packs the current control values into a dictionary and raises
 * FireViewPropertyChanged. The view does not change the object itself, and enable states are
 * recomputed only when new ViewData arrives.
 */
#region "using"
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using static Welvoro.CoolSim.Extensions.DuctSystemManager;
using Welvoro.Graphics.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.AtomLists;
using Welvoro.CoolSim.Forms.UserControls;
using Welvoro.Comm.Base;
using Welvoro.Comm.Extensions;
#endregion

namespace Welvoro.CoolSim.Forms.Views
{
    /// <summary>
    /// Inbound commands arrive in HandleCommandEvent and outbound ones leave through
    /// FireViewPropertyChanged; m_viewData is the state both directions share.
    /// </summary>
    public class DuctEditorView : ViewBase 
    {
        /// <summary>
        /// Holds the last ViewData received. loadComponents reads all of it, and fireSDSizeChanged
        /// reads its Axis to reverse the slider mapping, so it must be set before the slider
        /// handlers are attached; loadComponents ensures this by connecting them last.
        /// </summary>
        private ViewData m_viewData;
        /// <summary>
        /// Each fire method writes the outgoing command name here just before building its
        /// CommandEventArgs.
        /// </summary>
        private string m_CurrentCommand = "";

        public DuctEditorView(ICommContext context) : base(context)
        {
            // The sliders start with the designer's 0 to 100 ranges until the first ReloadData or
            // UpdateAndShow supplies real data.
            InitializeComponent();
        }

        #region HandleCommand
        /// <summary>
        /// Only "UpdateAndShow" and "ReloadData" are handled; any other command name is ignored.
        /// args.Data must hold a "ViewData" entry. Any
        /// exception, including a failed cast, goes to the application's "Messages" library instead
        /// of reaching the sender.
        /// </summary>
        public override void HandleCommandEvent(Forms.Controllers.IModel sender, CommandEventArgs args)
        {
            try
            {
                // Names are matched as exact, case-sensitive strings, and both handled commands
                // need the ViewData entry in args.Data.
                switch (args.CommandName)
                {
                    case "UpdateAndShow":
                        updateAndShow(args.Data);
                        break;
                    case "ReloadData":
                        reloadData(args.Data);
                        break;
                }
            }
            catch (Exception ex)
            {
                ((MessageLibrary)((CoolSimApplication)args.Context.CurrentApplication)["Messages"]).
                    AddException(ex, args.Context);
            }
        }
        #endregion
        /// <summary>
        /// Performs the same load as reloadData, followed by Show(). reloadData already wraps its
        /// own failures, so a load error reaches HandleCommandEvent with the "Invalid Input Data."
        /// prefix twice, and Show() is skipped, leaving the form hidden.
        /// </summary>
        private void updateAndShow(Dictionary<string, object> data)
        {
            try
            {
                // A value of the wrong type becomes null through as; the failure then surfaces at
                // the first m_viewData access in loadComponents, not here.
                m_viewData = data["ViewData"] as ViewData;
                reloadData(data);
                Show();
            }
            catch (Exception ex)
            {
                // The new exception carries only the inner message text; the original exception is
                // not attached as InnerException.
                throw new Exception(@"Invalid Input Data." + "\n" + ex.Message);
            }
        }
        /// <summary>
        /// Refreshes the controls without changing the form's visibility. A missing "ViewData" key
        /// raises KeyNotFoundException, and that or any failure inside loadComponents comes out as
        /// a plain Exception with the prefixed message.
        /// </summary>
        private void reloadData(Dictionary<string, object> data)
        {
            try
            {
                m_viewData = data["ViewData"] as ViewData;
                loadComponents();
            }
            catch (Exception ex)
            {
                throw new Exception(@"Invalid Input Data." + "\n" + ex.Message);
            }

        }

        #region Events
        #region Connect_Disconnect
        /// <summary>
        /// Attaches the handlers that turn slider, direction-combo and rename edits into commands.
        /// This method and disconnectComponents must list the same handlers. A handler added here
        /// but not removed there would send commands while loadComponents fills the controls.
        /// Calling this twice without a disconnect in between attaches each delegate twice, so
        /// every edit would be sent twice.
        /// </summary>
        private void connectComponents()
        {
            center1SDSlider.OnValueChanged += center1SDSlider_OnValueChanged;
            center2SDSlider.OnValueChanged += center2SDSlider_OnValueChanged;
            dimension1SDSlider.OnValueChanged += dimension1SDSlider_OnValueChanged;
            dimension2SDSlider.OnValueChanged += dimension2SDSlider_OnValueChanged;
            lengthSDSlider.OnValueChanged += lengthSDSlider_OnValueChanged;
            sdCBDirection.SelectedIndexChanged += sdCBDirection_SelectedIndexChanged;
            renamingControl.OnValueChanged += renamingControl_OnValueChanged;
        }

        /// <summary>
        /// Removing a delegate that isn't attached does nothing, so the first loadComponents call,
        /// made before anything was connected, behaves like later ones.
        /// </summary>
        private void disconnectComponents()
        {
            center1SDSlider.OnValueChanged -= center1SDSlider_OnValueChanged;
            center2SDSlider.OnValueChanged -= center2SDSlider_OnValueChanged;
            dimension1SDSlider.OnValueChanged -= dimension1SDSlider_OnValueChanged;
            dimension2SDSlider.OnValueChanged -= dimension2SDSlider_OnValueChanged;
            lengthSDSlider.OnValueChanged -= lengthSDSlider_OnValueChanged;
            sdCBDirection.SelectedIndexChanged -= sdCBDirection_SelectedIndexChanged;
            renamingControl.OnValueChanged -= renamingControl_OnValueChanged;
        }
        #endregion

        /// <summary>
        /// Copies m_viewData into the controls while the outgoing handlers are detached. The
        /// checkboxes need no detaching because they report through Click, which setting Checked in
        /// code doesn't raise. comboSDPreferedUnit is wired in InitializeComponent and is not
        /// detached, so setting its Text here can raise SelectedIndexChanged and send UpdateUnit.
        /// </summary>
        private void loadComponents()
        {
            disconnectComponents();

            // The combo is a DropDownList with the items m, cm, mm, ft, in and U; setting Text
            // selects the item with that text.
            comboSDPreferedUnit.Text = m_viewData.Unit;

            checkBoxLock.Checked = m_viewData.LockState;
            checkBoxConnectedDuct.Enabled = m_viewData.CanConnect;
            checkBoxConnectedDuct.Checked = m_viewData.ConnectedState;
            // Update Connection can only be clicked while the object is marked as connected.
            buttonUpdateConnection.Enabled = m_viewData.ConnectedState;

            // The length slider always shows the size along the object's own axis, while the
            // center and dimension sliders show the other two world axes in X, Y, Z order. For
            // Axis.Y, center1 and dimension1 show X, center2 and dimension2 show Z, and length
            // shows size Y. Any other Axis value leaves the sliders, labels and direction text as
            // they were.
            switch (m_viewData.Axis)
            {
                case Axis.X:
                case Axis.NEG_X:

                    center1SDSlider.Label = @"Center Y :";
                    center2SDSlider.Label = @"Center Z :";
                    dimension1SDSlider.Label = @"Dimension Y :";
                    dimension2SDSlider.Label = @"Dimension Z :";

                    // Visible limits and allowed limits for the centers come from separate
                    // ViewData fields, so the allowed range can differ from the visible scale.
                    center1SDSlider.VisibleMinimum = m_viewData.MinMovementLimit.Y.Value;
                    center2SDSlider.VisibleMinimum = m_viewData.MinMovementLimit.Z.Value;
                    center1SDSlider.VisibleMaximum = m_viewData.MaxMovementLimit.Y.Value;
                    center2SDSlider.VisibleMaximum = m_viewData.MaxMovementLimit.Z.Value;

                    center1SDSlider.AllowedMinimum = m_viewData.AllowedMinMovementLimit.Y.Value;
                    center2SDSlider.AllowedMinimum = m_viewData.AllowedMinMovementLimit.Z.Value;
                    center1SDSlider.AllowedMaximum = m_viewData.AllowedMaxMovementLimit.Y.Value;
                    center2SDSlider.AllowedMaximum = m_viewData.AllowedMaxMovementLimit.Z.Value;

                    // Values are set only after both limit pairs are in place, so SetValue works
                    // against this object's ranges rather than the previous ones.
                    center1SDSlider.SetValue(m_viewData.CurrentPosition.Y.Value);
                    center2SDSlider.SetValue(m_viewData.CurrentPosition.Z.Value);

                    lengthSDSlider.VisibleMinimum = m_viewData.MinimumSize.X.Value;
                    dimension1SDSlider.VisibleMinimum = m_viewData.MinimumSize.Y.Value;
                    dimension2SDSlider.VisibleMinimum = m_viewData.MinimumSize.Z.Value;

                    lengthSDSlider.VisibleMaximum = m_viewData.MaximumSize.X.Value;
                    dimension1SDSlider.VisibleMaximum = m_viewData.MaximumSize.Y.Value;
                    dimension2SDSlider.VisibleMaximum = m_viewData.MaximumSize.Z.Value;

                    // The size sliders have no separate allowed range; their allowed limits are
                    // copied from the visible ones just set.
                    lengthSDSlider.AllowedMinimum = lengthSDSlider.VisibleMinimum;
                    dimension1SDSlider.AllowedMinimum = dimension1SDSlider.VisibleMinimum;
                    dimension2SDSlider.AllowedMinimum = dimension2SDSlider.VisibleMinimum;

                    lengthSDSlider.AllowedMaximum = lengthSDSlider.VisibleMaximum;
                    dimension1SDSlider.AllowedMaximum = dimension1SDSlider.VisibleMaximum;
                    dimension2SDSlider.AllowedMaximum = dimension2SDSlider.VisibleMaximum;

                    lengthSDSlider.SetValue(m_viewData.CurrentSize.X.Value);
                    dimension1SDSlider.SetValue(m_viewData.CurrentSize.Y.Value);
                    dimension2SDSlider.SetValue(m_viewData.CurrentSize.Z.Value);

                    // Only the sign of the axis reaches the direction combo, as Positive or
                    // Negative; the combo itself is hidden in InitializeComponent.
                    sdCBDirection.Text = m_viewData.Axis == Axis.X ? "Positive" : "Negative";
                    break;
                case Axis.Y:
                case Axis.NEG_Y:

                    center1SDSlider.Label = @"Center X :";
                    center2SDSlider.Label = @"Center Z :";
                    dimension1SDSlider.Label = @"Dimension X :";
                    dimension2SDSlider.Label = @"Dimension Z :";

                    center1SDSlider.VisibleMinimum = m_viewData.MinMovementLimit.X.Value;
                    center2SDSlider.VisibleMinimum = m_viewData.MinMovementLimit.Z.Value;
                    center1SDSlider.VisibleMaximum = m_viewData.MaxMovementLimit.X.Value;
                    center2SDSlider.VisibleMaximum = m_viewData.MaxMovementLimit.Z.Value;

                    center1SDSlider.AllowedMinimum = m_viewData.AllowedMinMovementLimit.X.Value;
                    center2SDSlider.AllowedMinimum = m_viewData.AllowedMinMovementLimit.Z.Value;
                    center1SDSlider.AllowedMaximum = m_viewData.AllowedMaxMovementLimit.X.Value;
                    center2SDSlider.AllowedMaximum = m_viewData.AllowedMaxMovementLimit.Z.Value;

                    center1SDSlider.SetValue(m_viewData.CurrentPosition.X.Value);
                    center2SDSlider.SetValue(m_viewData.CurrentPosition.Z.Value);

                    dimension1SDSlider.VisibleMinimum = m_viewData.MinimumSize.X.Value;
                    lengthSDSlider.VisibleMinimum = m_viewData.MinimumSize.Y.Value;
                    dimension2SDSlider.VisibleMinimum = m_viewData.MinimumSize.Z.Value;

                    dimension1SDSlider.VisibleMaximum = m_viewData.MaximumSize.X.Value;
                    lengthSDSlider.VisibleMaximum = m_viewData.MaximumSize.Y.Value;
                    dimension2SDSlider.VisibleMaximum = m_viewData.MaximumSize.Z.Value;

                    lengthSDSlider.AllowedMinimum = lengthSDSlider.VisibleMinimum;
                    dimension1SDSlider.AllowedMinimum = dimension1SDSlider.VisibleMinimum;
                    dimension2SDSlider.AllowedMinimum = dimension2SDSlider.VisibleMinimum;

                    lengthSDSlider.AllowedMaximum = lengthSDSlider.VisibleMaximum;
                    dimension1SDSlider.AllowedMaximum = dimension1SDSlider.VisibleMaximum;
                    dimension2SDSlider.AllowedMaximum = dimension2SDSlider.VisibleMaximum;

                    dimension1SDSlider.SetValue(m_viewData.CurrentSize.X.Value);
                    lengthSDSlider.SetValue(m_viewData.CurrentSize.Y.Value);
                    dimension2SDSlider.SetValue(m_viewData.CurrentSize.Z.Value);

                    sdCBDirection.Text = m_viewData.Axis == Axis.Y ? "Positive" : "Negative";
                    break;
                case Axis.Z:
                case Axis.NEG_Z:
                    center1SDSlider.Label = @"Center X :";
                    center2SDSlider.Label = @"Center Y :";
                    dimension1SDSlider.Label = @"Dimension X :";
                    dimension2SDSlider.Label = @"Dimension Y :";

                    center1SDSlider.VisibleMinimum = m_viewData.MinMovementLimit.X.Value;
                    center2SDSlider.VisibleMinimum = m_viewData.MinMovementLimit.Y.Value;
                    center1SDSlider.VisibleMaximum = m_viewData.MaxMovementLimit.X.Value;
                    center2SDSlider.VisibleMaximum = m_viewData.MaxMovementLimit.Y.Value;

                    center1SDSlider.AllowedMinimum = m_viewData.AllowedMinMovementLimit.X.Value;
                    center2SDSlider.AllowedMinimum = m_viewData.AllowedMinMovementLimit.Y.Value;
                    center1SDSlider.AllowedMaximum = m_viewData.AllowedMaxMovementLimit.X.Value;
                    center2SDSlider.AllowedMaximum = m_viewData.AllowedMaxMovementLimit.Y.Value;

                    center1SDSlider.SetValue(m_viewData.CurrentPosition.X.Value);
                    center2SDSlider.SetValue(m_viewData.CurrentPosition.Y.Value);

                    dimension1SDSlider.VisibleMinimum = m_viewData.MinimumSize.X.Value;
                    dimension2SDSlider.VisibleMinimum = m_viewData.MinimumSize.Y.Value;
                    lengthSDSlider.VisibleMinimum = m_viewData.MinimumSize.Z.Value;

                    dimension1SDSlider.VisibleMaximum = m_viewData.MaximumSize.X.Value;
                    dimension2SDSlider.VisibleMaximum = m_viewData.MaximumSize.Y.Value;
                    lengthSDSlider.VisibleMaximum = m_viewData.MaximumSize.Z.Value;

                    lengthSDSlider.AllowedMinimum = lengthSDSlider.VisibleMinimum;
                    dimension1SDSlider.AllowedMinimum = dimension1SDSlider.VisibleMinimum;
                    dimension2SDSlider.AllowedMinimum = dimension2SDSlider.VisibleMinimum;

                    lengthSDSlider.AllowedMaximum = lengthSDSlider.VisibleMaximum;
                    dimension1SDSlider.AllowedMaximum = dimension1SDSlider.VisibleMaximum;
                    dimension2SDSlider.AllowedMaximum = dimension2SDSlider.VisibleMaximum;

                    dimension1SDSlider.SetValue(m_viewData.CurrentSize.X.Value);
                    dimension2SDSlider.SetValue(m_viewData.CurrentSize.Y.Value);
                    lengthSDSlider.SetValue(m_viewData.CurrentSize.Z.Value);

                    sdCBDirection.Text = m_viewData.Axis == Axis.Z ? "Positive" : "Negative";
                    break;
            }

            // Enable states form a chain: a connected object cannot have its lock toggled, and a
            // locked object has its sliders, direction combo and Smart Length button disabled. For
            // example, ConnectedState true with LockState true leaves only renaming, the unit
            // combo, Update Connection and, when CanConnect is true, the connection checkbox
            // usable.
            checkBoxLock.Enabled = !checkBoxConnectedDuct.Checked;
            center1SDSlider.Enabled = !checkBoxLock.Checked;
            center2SDSlider.Enabled = !checkBoxLock.Checked;
            dimension1SDSlider.Enabled = !checkBoxLock.Checked;
            dimension2SDSlider.Enabled = !checkBoxLock.Checked;
            lengthSDSlider.Enabled = !checkBoxLock.Checked;
            sdCBDirection.Enabled = !checkBoxLock.Checked;
            buttonSDExtendToNextObject.Enabled = !checkBoxLock.Checked;

            // This is set while the handlers are detached, so showing the current name cannot
            // reach fireRenameObject.
            renamingControl.Text = m_viewData.SelectedObjectName;

            // Reattached last, once every control holds the new data.
            connectComponents();
        }

        #region Fire methods
        /// <summary>
        /// Raised when the dialog is dismissed with Close; the dictionary is empty.
        /// </summary>
        private void fireRestoreDuctSystem()
        {
            m_CurrentCommand = "RestoreDuctSystem";
            CommandEventArgs args = CreateCommandEventArgs(m_CurrentCommand, new Dictionary<string, object>());
            FireViewPropertyChanged(this, args);
        }
        /// <summary>
        /// Carries no data; the edits were already sent one at a time as the controls changed.
        /// </summary>
        private void fireApplyModifications()
        {
            m_CurrentCommand = "ApplyModifications";
            CommandEventArgs args = CreateCommandEventArgs(m_CurrentCommand, new Dictionary<string, object>());
            FireViewPropertyChanged(this, args);
        }
        /// <summary>
        /// Only the request goes out; the current length is not included.
        /// </summary>
        private void fireExtendToNextObject()
        {
            m_CurrentCommand = @"ExtendToNextObject";
            CommandEventArgs args = CreateCommandEventArgs(m_CurrentCommand, new Dictionary<string, object>());
            FireViewPropertyChanged(this, args);
        }
        /// <summary>
        /// Both centers are sent whichever slider moved. The pair follows slider order, not world
        /// axes: with Axis.X, Position.X holds world Y and Position.Y holds world Z, so the
        /// receiver has to apply the same axis mapping as loadComponents.
        /// </summary>
        private void fireSDCenterPositionChanged()
        {
            PairComm data = new PairComm();
            data.X.Value = center1SDSlider.Value;
            data.Y.Value = center2SDSlider.Value;

            Dictionary<string, object> dataDict = new Dictionary<string, object> { { @"Position", data } };
            m_CurrentCommand = @"UpdatePosition";
            CommandEventArgs args = CreateCommandEventArgs(m_CurrentCommand, dataDict);
            FireViewPropertyChanged(this, args);
        }
        /// <summary>
        /// Reverses the slider mapping of loadComponents so that Size comes back in world X, Y, Z
        /// order. For example, Axis.NEG_Z with length 2, dimension1 0.5 and dimension2 0.3 gives
        /// Size (0.5, 0.3, 2). The direction text is sent as well, taken from the hidden combo,
        /// which still holds the value loadComponents set.
        /// </summary>
        private void fireSDSizeChanged()
        {
            TripletComm data = new TripletComm();
            switch (m_viewData.Axis)
            {
                case Axis.X:
                case Axis.NEG_X:
                    data.X.Value = lengthSDSlider.Value;
                    data.Y.Value = dimension1SDSlider.Value;
                    data.Z.Value = dimension2SDSlider.Value;
                    break;
                case Axis.Y:
                case Axis.NEG_Y:
                    data.X.Value = dimension1SDSlider.Value;
                    data.Y.Value = lengthSDSlider.Value;
                    data.Z.Value = dimension2SDSlider.Value;
                    break;
                case Axis.Z:
                case Axis.NEG_Z:
                    data.X.Value = dimension1SDSlider.Value;
                    data.Y.Value = dimension2SDSlider.Value;
                    data.Z.Value = lengthSDSlider.Value;
                    break;
            }
            string tempDirection = sdCBDirection.Text;
            Dictionary<string, object> dataDict = new Dictionary<string, object> { { @"Size", data }, { @"LengthDirection", tempDirection } };
            m_CurrentCommand = @"UpdateSize";
            CommandEventArgs args = CreateCommandEventArgs(m_CurrentCommand, dataDict);
            FireViewPropertyChanged(this, args);
        }
        /// <summary>
        /// Sends the raw combo text; the combo keeps the default editable style, so the text is not
        /// limited to Positive or Negative.
        /// </summary>
        private void fireSDLengthDirectionChanged()
        {
            string tempDirection = sdCBDirection.Text;
            Dictionary<string, object> dataDict = new Dictionary<string, object> { { @"LengthDirection", tempDirection } };
            m_CurrentCommand = @"UpdateSubDuctLengthDirection";
            CommandEventArgs args = CreateCommandEventArgs(m_CurrentCommand, dataDict);
            FireViewPropertyChanged(this, args);
        }
        /// <summary>
        /// The name passes through paraAllignedName and is written back into the control before it
        /// is sent, so the control shows exactly the string that goes out as NewName.
        /// </summary>
        private void fireRenameObject()
        {
            Dictionary<string, object> dataDict = new Dictionary<string, object>();
            renamingControl.Text = paraAllignedName(renamingControl.Text);
            dataDict.Add(@"NewName", renamingControl.Text);
            m_CurrentCommand = @"RenameObject";
            CommandEventArgs args = CreateCommandEventArgs(m_CurrentCommand, dataDict);
            FireViewPropertyChanged(this, args);
        }
        /// <summary>
        /// Sends Checked as it stands after the click has toggled it. The sliders are not enabled
        /// or disabled here; that waits for the next ReloadData.
        /// </summary>
        private void fireSDLockStateChanged()
        {
            Dictionary<string, object> dataDict = new Dictionary<string, object> { { @"LockState", checkBoxLock.Checked } };
            m_CurrentCommand = @"UpdateLockState";
            CommandEventArgs args = CreateCommandEventArgs(m_CurrentCommand, dataDict);
            FireViewPropertyChanged(this, args);
        }
        /// <summary>
        /// Used by both the checkbox and Update Connection; from the button, the unchanged current
        /// state is sent again.
        /// </summary>
        private void fireSDConnectedStateChanged()
        {
            Dictionary<string, object> dataDict = new Dictionary<string, object> { { @"ConnectedState", checkBoxConnectedDuct.Checked } };
            m_CurrentCommand = @"UpdateConnectedState";
            CommandEventArgs args = CreateCommandEventArgs(m_CurrentCommand, dataDict);
            FireViewPropertyChanged(this, args);
        }
        /// <summary>
        /// Sends the selected unit text; this also runs when loadComponents sets the combo's Text.
        /// </summary>
        private void fireUnitChanged()
        {
            Dictionary<string, object> dataDict = new Dictionary<string, object> { { @"CurrentUnit", comboSDPreferedUnit.Text } };
            m_CurrentCommand = @"UpdateUnit";
            CommandEventArgs args = CreateCommandEventArgs(m_CurrentCommand, dataDict);
            FireViewPropertyChanged(this, args);
        }
        #endregion
        #region "control events handlers"
        #region button
        /// <summary>
        /// RestoreDuctSystem is raised before Close, while the view is still open; Apply follows
        /// the same order with ApplyModifications.
        /// </summary>
        private void buttonClose_Click(object sender, EventArgs e)
        {
            fireRestoreDuctSystem();
            Close();
        }
        private void buttonApply_Click(object sender, EventArgs e)
        {
            fireApplyModifications();
            Close();
        }
        private void buttonSDExtendToNextObject_Click(object sender, EventArgs e)
        {
            fireExtendToNextObject();
        }
        #endregion
        #region ValueChanged
        /// <summary>
        /// Either center slider sends the full pair, because fireSDCenterPositionChanged reads both
        /// sliders.
        /// </summary>
        private void center1SDSlider_OnValueChanged(double changedValue)
        {
            fireSDCenterPositionChanged();
        }
        private void center2SDSlider_OnValueChanged(double changedValue)
        {
            fireSDCenterPositionChanged();
        }
        /// <summary>
        /// Each of the three size sliders sends the full size triplet along with the direction
        /// text.
        /// </summary>
        private void dimension1SDSlider_OnValueChanged(double changedValue)
        {
            fireSDSizeChanged();
        }
        private void dimension2SDSlider_OnValueChanged(double changedValue)
        {
            fireSDSizeChanged();
        }
        private void lengthSDSlider_OnValueChanged(double changedValue)
        {
            fireSDSizeChanged();
        }
        private void sdCBDirection_SelectedIndexChanged(object sender, EventArgs e)
        {
            fireSDLengthDirectionChanged();
        }
        private void renamingControl_OnValueChanged(string changedValue)
        {
            fireRenameObject();
        }
        #endregion
        #region Click
        /// <summary>
        /// Click is used instead of CheckedChanged, so only user clicks send UpdateLockState and
        /// loadComponents can set Checked without sending anything.
        /// </summary>
        private void checkBoxLock_Click(object sender, EventArgs e)
        {
            fireSDLockStateChanged();
        }
        private void checkBoxConnectedDuct_Click(object sender, EventArgs e)
        {
            fireSDConnectedStateChanged();
        }
        #endregion
        #region FromEvents
        private void DuctEditorView_FormClosing(object sender, FormClosingEventArgs e)
        {
        }
        #endregion
        private void buttonUpdateConnection_Click(object sender, EventArgs e)
        {
            fireSDConnectedStateChanged();
        }
        private void comboSDPreferedUnit_SelectedIndexChanged(object sender, EventArgs e)
        {
            fireUnitChanged();
        }
        #endregion
        #endregion

        #region Designer generated code
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // Disposes the designer container first, then lets the base form release its controls.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private System.ComponentModel.IContainer components = null;
        private Panel subDuctProperties;
        private TableLayoutPanel tableLayoutPanel2;
        private Label label25;
        private GroupBox groupBox6;
        private Button buttonSDExtendToNextObject;
        private Panel panel3;
        private Panel panel1;
        private SliderControl lengthSDSlider;
        private CheckBox checkBoxLock;
        private SliderControl dimension2SDSlider;
        private ComboBox sdCBDirection;
        private SliderControl dimension1SDSlider;
        private SliderControl center2SDSlider;
        private SliderControl center1SDSlider;
        private Label sdlDirection;
        private RenamingControl renamingControl;
        private Button buttonApply;
        private Button buttonClose;
        private Button buttonUpdateConnection;
        private CheckBox checkBoxConnectedDuct;
        private ComboBox comboSDPreferedUnit;

        /// <summary>
        /// Builds the layout. Only the buttons, the checkbox clicks and the unit combo are wired
        /// here; the slider, direction and rename handlers are attached later by connectComponents.
        /// The 0 to 100 slider limits and labels such as Center 1 set here last only until
        /// loadComponents writes the object's values.
        /// </summary>
        private void InitializeComponent()
        {
            this.subDuctProperties = new System.Windows.Forms.Panel();
            this.tableLayoutPanel2 = new System.Windows.Forms.TableLayoutPanel();
            this.comboSDPreferedUnit = new System.Windows.Forms.ComboBox();
            this.label25 = new System.Windows.Forms.Label();
            this.groupBox6 = new System.Windows.Forms.GroupBox();
            this.buttonUpdateConnection = new System.Windows.Forms.Button();
            this.checkBoxConnectedDuct = new System.Windows.Forms.CheckBox();
            this.buttonSDExtendToNextObject = new System.Windows.Forms.Button();
            this.panel3 = new System.Windows.Forms.Panel();
            this.panel1 = new System.Windows.Forms.Panel();
            this.lengthSDSlider = new Welvoro.CoolSim.Forms.UserControls.SliderControl();
            this.checkBoxLock = new System.Windows.Forms.CheckBox();
            this.dimension2SDSlider = new Welvoro.CoolSim.Forms.UserControls.SliderControl();
            this.sdCBDirection = new System.Windows.Forms.ComboBox();
            this.dimension1SDSlider = new Welvoro.CoolSim.Forms.UserControls.SliderControl();
            this.center2SDSlider = new Welvoro.CoolSim.Forms.UserControls.SliderControl();
            this.center1SDSlider = new Welvoro.CoolSim.Forms.UserControls.SliderControl();
            this.sdlDirection = new System.Windows.Forms.Label();
            this.renamingControl = new Welvoro.CoolSim.Forms.UserControls.RenamingControl();
            this.buttonApply = new System.Windows.Forms.Button();
            this.buttonClose = new System.Windows.Forms.Button();
            this.subDuctProperties.SuspendLayout();
            this.tableLayoutPanel2.SuspendLayout();
            this.groupBox6.SuspendLayout();
            this.SuspendLayout();
            // 
            // subDuctProperties
            // 
            this.subDuctProperties.Controls.Add(this.tableLayoutPanel2);
            this.subDuctProperties.Controls.Add(this.groupBox6);
            this.subDuctProperties.Location = new System.Drawing.Point(3, 30);
            this.subDuctProperties.Name = "subDuctProperties";
            this.subDuctProperties.Size = new System.Drawing.Size(362, 248);
            this.subDuctProperties.TabIndex = 9;
            // 
            // tableLayoutPanel2
            // 
            this.tableLayoutPanel2.ColumnCount = 2;
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.21591F));
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 87.78409F));
            this.tableLayoutPanel2.Controls.Add(this.comboSDPreferedUnit, 1, 0);
            this.tableLayoutPanel2.Controls.Add(this.label25, 0, 0);
            this.tableLayoutPanel2.Location = new System.Drawing.Point(7, 3);
            this.tableLayoutPanel2.Name = "tableLayoutPanel2";
            this.tableLayoutPanel2.RowCount = 1;
            this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel2.Size = new System.Drawing.Size(352, 27);
            this.tableLayoutPanel2.TabIndex = 31;
            // 
            // comboSDPreferedUnit
            // 
            this.comboSDPreferedUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboSDPreferedUnit.FormattingEnabled = true;
            this.comboSDPreferedUnit.Items.AddRange(new object[] {
            "m",
            "cm",
            "mm",
            "ft",
            "in",
            "U"});
            this.comboSDPreferedUnit.Location = new System.Drawing.Point(45, 3);
            this.comboSDPreferedUnit.Name = "comboSDPreferedUnit";
            this.comboSDPreferedUnit.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.comboSDPreferedUnit.Size = new System.Drawing.Size(74, 21);
            this.comboSDPreferedUnit.TabIndex = 29;
            this.comboSDPreferedUnit.Tag = "";
            this.comboSDPreferedUnit.SelectedIndexChanged += new System.EventHandler(this.comboSDPreferedUnit_SelectedIndexChanged);
            // 
            // label25
            // 
            this.label25.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left)));
            this.label25.AutoSize = true;
            this.label25.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label25.Location = new System.Drawing.Point(3, 0);
            this.label25.Name = "label25";
            this.label25.Size = new System.Drawing.Size(35, 27);
            this.label25.TabIndex = 28;
            this.label25.Text = "Unit : ";
            this.label25.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // groupBox6
            // 
            this.groupBox6.Controls.Add(this.buttonUpdateConnection);
            this.groupBox6.Controls.Add(this.checkBoxConnectedDuct);
            this.groupBox6.Controls.Add(this.buttonSDExtendToNextObject);
            this.groupBox6.Controls.Add(this.panel3);
            this.groupBox6.Controls.Add(this.panel1);
            this.groupBox6.Controls.Add(this.lengthSDSlider);
            this.groupBox6.Controls.Add(this.checkBoxLock);
            this.groupBox6.Controls.Add(this.dimension2SDSlider);
            this.groupBox6.Controls.Add(this.sdCBDirection);
            this.groupBox6.Controls.Add(this.dimension1SDSlider);
            this.groupBox6.Controls.Add(this.center2SDSlider);
            this.groupBox6.Controls.Add(this.center1SDSlider);
            this.groupBox6.Controls.Add(this.sdlDirection);
            this.groupBox6.Location = new System.Drawing.Point(7, 40);
            this.groupBox6.Name = "groupBox6";
            this.groupBox6.Size = new System.Drawing.Size(352, 204);
            this.groupBox6.TabIndex = 22;
            this.groupBox6.TabStop = false;
            // 
            // buttonUpdateConnection
            // 
            this.buttonUpdateConnection.Location = new System.Drawing.Point(226, 176);
            this.buttonUpdateConnection.Name = "buttonUpdateConnection";
            this.buttonUpdateConnection.Size = new System.Drawing.Size(123, 25);
            this.buttonUpdateConnection.TabIndex = 63;
            this.buttonUpdateConnection.Text = "Update Connection";
            this.buttonUpdateConnection.UseVisualStyleBackColor = true;
            this.buttonUpdateConnection.Click += new System.EventHandler(this.buttonUpdateConnection_Click);
            // 
            // checkBoxConnectedDuct
            // 
            this.checkBoxConnectedDuct.AutoSize = true;
            this.checkBoxConnectedDuct.Location = new System.Drawing.Point(114, 180);
            this.checkBoxConnectedDuct.Name = "checkBoxConnectedDuct";
            this.checkBoxConnectedDuct.Size = new System.Drawing.Size(106, 17);
            this.checkBoxConnectedDuct.TabIndex = 62;
            this.checkBoxConnectedDuct.Text = "Connecting Duct";
            this.checkBoxConnectedDuct.UseVisualStyleBackColor = true;
            this.checkBoxConnectedDuct.Click += new System.EventHandler(this.checkBoxConnectedDuct_Click);
            // 
            // buttonSDExtendToNextObject
            // 
            this.buttonSDExtendToNextObject.Location = new System.Drawing.Point(226, 141);
            this.buttonSDExtendToNextObject.Name = "buttonSDExtendToNextObject";
            this.buttonSDExtendToNextObject.Size = new System.Drawing.Size(123, 25);
            this.buttonSDExtendToNextObject.TabIndex = 18;
            this.buttonSDExtendToNextObject.Text = "Smart Length";
            this.buttonSDExtendToNextObject.UseVisualStyleBackColor = true;
            this.buttonSDExtendToNextObject.Click += new System.EventHandler(this.buttonSDExtendToNextObject_Click);
            // 
            // panel3
            // 
            this.panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panel3.Location = new System.Drawing.Point(6, 171);
            this.panel3.Name = "panel3";
            this.panel3.Size = new System.Drawing.Size(342, 1);
            this.panel3.TabIndex = 21;
            // 
            // panel1
            // 
            this.panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panel1.Location = new System.Drawing.Point(6, 110);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(342, 1);
            this.panel1.TabIndex = 20;
            // 
            // lengthSDSlider
            // 
            this.lengthSDSlider.AllowedMaximum = 100D;
            this.lengthSDSlider.AllowedMinimum = 0D;
            this.lengthSDSlider.Color = System.Drawing.SystemColors.ControlLightLight;
            this.lengthSDSlider.Label = "Length :";
            this.lengthSDSlider.Location = new System.Drawing.Point(2, 114);
            this.lengthSDSlider.Name = "lengthSDSlider";
            this.lengthSDSlider.PercentageBoxVisible = false;
            this.lengthSDSlider.Precision = 5;
            this.lengthSDSlider.Size = new System.Drawing.Size(347, 26);
            this.lengthSDSlider.TabIndex = 61;
            this.lengthSDSlider.Ticks = 100;
            this.lengthSDSlider.VisibleMaximum = 100D;
            this.lengthSDSlider.VisibleMinimum = 0D;
            // 
            // checkBoxLock
            // 
            this.checkBoxLock.AutoSize = true;
            this.checkBoxLock.Location = new System.Drawing.Point(6, 180);
            this.checkBoxLock.Name = "checkBoxLock";
            this.checkBoxLock.Size = new System.Drawing.Size(50, 17);
            this.checkBoxLock.TabIndex = 10;
            this.checkBoxLock.Text = "Lock";
            this.checkBoxLock.UseVisualStyleBackColor = true;
            this.checkBoxLock.Click += new System.EventHandler(this.checkBoxLock_Click);
            // 
            // dimension2SDSlider
            // 
            this.dimension2SDSlider.AllowedMaximum = 100D;
            this.dimension2SDSlider.AllowedMinimum = 0D;
            this.dimension2SDSlider.Color = System.Drawing.SystemColors.ControlLightLight;
            this.dimension2SDSlider.Label = "Dimension 2 :";
            this.dimension2SDSlider.Location = new System.Drawing.Point(2, 80);
            this.dimension2SDSlider.Name = "dimension2SDSlider";
            this.dimension2SDSlider.PercentageBoxVisible = false;
            this.dimension2SDSlider.Precision = 5;
            this.dimension2SDSlider.Size = new System.Drawing.Size(347, 26);
            this.dimension2SDSlider.TabIndex = 60;
            this.dimension2SDSlider.Ticks = 100;
            this.dimension2SDSlider.VisibleMaximum = 100D;
            this.dimension2SDSlider.VisibleMinimum = 0D;
            // 
            // sdCBDirection
            // 
            this.sdCBDirection.FormattingEnabled = true;
            this.sdCBDirection.Items.AddRange(new object[] {
            "Positive",
            "Negative"});
            this.sdCBDirection.Location = new System.Drawing.Point(95, 144);
            this.sdCBDirection.Name = "sdCBDirection";
            this.sdCBDirection.Size = new System.Drawing.Size(117, 21);
            this.sdCBDirection.TabIndex = 17;
            this.sdCBDirection.Text = "Positive";
            this.sdCBDirection.Visible = false;
            // 
            // dimension1SDSlider
            // 
            this.dimension1SDSlider.AllowedMaximum = 100D;
            this.dimension1SDSlider.AllowedMinimum = 0D;
            this.dimension1SDSlider.Color = System.Drawing.SystemColors.ControlLightLight;
            this.dimension1SDSlider.Label = "Dimension 1 :";
            this.dimension1SDSlider.Location = new System.Drawing.Point(2, 56);
            this.dimension1SDSlider.Name = "dimension1SDSlider";
            this.dimension1SDSlider.PercentageBoxVisible = false;
            this.dimension1SDSlider.Precision = 5;
            this.dimension1SDSlider.Size = new System.Drawing.Size(347, 26);
            this.dimension1SDSlider.TabIndex = 59;
            this.dimension1SDSlider.Ticks = 100;
            this.dimension1SDSlider.VisibleMaximum = 100D;
            this.dimension1SDSlider.VisibleMinimum = 0D;
            // 
            // center2SDSlider
            // 
            this.center2SDSlider.AllowedMaximum = 100D;
            this.center2SDSlider.AllowedMinimum = 0D;
            this.center2SDSlider.Color = System.Drawing.SystemColors.ControlLightLight;
            this.center2SDSlider.Label = "Center 2 :";
            this.center2SDSlider.Location = new System.Drawing.Point(2, 32);
            this.center2SDSlider.Name = "center2SDSlider";
            this.center2SDSlider.PercentageBoxVisible = false;
            this.center2SDSlider.Precision = 5;
            this.center2SDSlider.Size = new System.Drawing.Size(347, 26);
            this.center2SDSlider.TabIndex = 58;
            this.center2SDSlider.Ticks = 100;
            this.center2SDSlider.VisibleMaximum = 100D;
            this.center2SDSlider.VisibleMinimum = 0D;
            // 
            // center1SDSlider
            // 
            this.center1SDSlider.AllowedMaximum = 100D;
            this.center1SDSlider.AllowedMinimum = 0D;
            this.center1SDSlider.Color = System.Drawing.SystemColors.ControlLightLight;
            this.center1SDSlider.Label = "Center 1 :";
            this.center1SDSlider.Location = new System.Drawing.Point(2, 8);
            this.center1SDSlider.Name = "center1SDSlider";
            this.center1SDSlider.PercentageBoxVisible = false;
            this.center1SDSlider.Precision = 5;
            this.center1SDSlider.Size = new System.Drawing.Size(348, 26);
            this.center1SDSlider.TabIndex = 57;
            this.center1SDSlider.Ticks = 100;
            this.center1SDSlider.VisibleMaximum = 100D;
            this.center1SDSlider.VisibleMinimum = 0D;
            // 
            // sdlDirection
            // 
            this.sdlDirection.AutoSize = true;
            this.sdlDirection.Location = new System.Drawing.Point(6, 148);
            this.sdlDirection.Name = "sdlDirection";
            this.sdlDirection.Size = new System.Drawing.Size(55, 13);
            this.sdlDirection.TabIndex = 0;
            this.sdlDirection.Text = "Direction :";
            this.sdlDirection.Visible = false;
            // 
            // renamingControl
            // 
            this.renamingControl.Location = new System.Drawing.Point(7, 4);
            this.renamingControl.Name = "renamingControl";
            this.renamingControl.Size = new System.Drawing.Size(354, 21);
            this.renamingControl.TabIndex = 10;
            // 
            // buttonApply
            // 
            this.buttonApply.Location = new System.Drawing.Point(206, 282);
            this.buttonApply.Name = "buttonApply";
            this.buttonApply.Size = new System.Drawing.Size(75, 23);
            this.buttonApply.TabIndex = 12;
            this.buttonApply.Text = "Apply";
            this.buttonApply.UseVisualStyleBackColor = true;
            this.buttonApply.Click += new System.EventHandler(this.buttonApply_Click);
            // 
            // buttonClose
            // 
            this.buttonClose.Location = new System.Drawing.Point(287, 282);
            this.buttonClose.Name = "buttonClose";
            this.buttonClose.Size = new System.Drawing.Size(75, 23);
            this.buttonClose.TabIndex = 11;
            this.buttonClose.Text = "Close";
            this.buttonClose.UseVisualStyleBackColor = true;
            this.buttonClose.Click += new System.EventHandler(this.buttonClose_Click);
            // 
            // DuctEditorView
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.ClientSize = new System.Drawing.Size(365, 308);
            this.ControlBox = false;
            this.Controls.Add(this.buttonApply);
            this.Controls.Add(this.buttonClose);
            this.Controls.Add(this.renamingControl);
            this.Controls.Add(this.subDuctProperties);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "DuctEditorView";
            this.ShowInTaskbar = false;
            this.Text = "Duct Editor";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.DuctEditorView_FormClosing);
            this.subDuctProperties.ResumeLayout(false);
            this.tableLayoutPanel2.ResumeLayout(false);
            this.tableLayoutPanel2.PerformLayout();
            this.groupBox6.ResumeLayout(false);
            this.groupBox6.PerformLayout();
            this.ResumeLayout(false);

        }
        #endregion
        #endregion
    }
}

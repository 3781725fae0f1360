/*
 * Provides an editor dialog for one diffuser. A model sends it "UpdateAndShow" or "ReloadData"
 * commands, each carrying a ViewData snapshot, and the dialog copies that snapshot into its
 * controls. Each later user edit becomes a named command, with a small argument dictionary, raised
 * through FireViewPropertyChanged. Every load passes through loadComponents, which detaches the
 * value handlers, fills the controls and then attaches the handlers again. The snapshot's Axis is
 * stored in m_viewData and is read both when loading and when sending sizes, so it decides which
 * two world coordinates the sliders stand for.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Graphics.Base;
using Welvoro.Graphics.Interfaces;
using Welvoro.CoolSim.Forms.Controllers;
using static Welvoro.CoolSim.Extensions.DuctSystemManager;
using Welvoro.CoolSim.Forms.UserControls;

namespace Welvoro.CoolSim.Forms.Views
{
    public class DiffuserEditorView : ViewBase
    {
        /// <summary>
        /// Latest snapshot received from the model. Both update paths replace it, and
        /// loadComponents and fireDiffuserSizeChanged read it, the latter for the axis only.
        /// </summary>
        private ViewData m_viewData;
        private System.ComponentModel.IContainer components;
        private RenamingControl renamingControl;
        private Panel diffuserProperties;
        private GroupBox groupBox2;
        /// <summary>
        /// The two dimension sliders and the two center sliders below are generic until a load.
        /// loadComponents relabels them and sets their ranges according to the diffuser axis.
        /// </summary>
        private SliderControl dimension2DfSlider;
        private SliderControl dimension1DfSlider;
        private SliderControl center2DfSlider;
        private SliderControl center1DfSlider;
        private TableLayoutPanel tableLayoutPanel3;
        private Label label27;
        private GroupBox groupBox5;
        /// <summary>
        /// Designer sets no Minimum or Maximum, so the NumericUpDown defaults of 0 to 100 with no
        /// decimal places apply.
        /// </summary>
        private NumericUpDown diffuserPercentageOpening;
        private Label label1;
        private Button buttonApply;
        private Button buttonClose;
        private ComboBox comboSDPreferedUnit;
        /// <summary>
        /// Name of the command most recently raised by one of the fire methods. Each fire method
        /// overwrites it just before building the event arguments.
        /// </summary>
        private string m_CurrentCommand = "";

        /// <summary>
        /// InitializeComponent wires only the Apply, Close, unit and FormClosing handlers. The
        /// slider, opening and rename handlers are attached by the first loadComponents, so those
        /// controls raise nothing before data arrives.
        /// </summary>
        public DiffuserEditorView(ICommContext context) : base(context)
        {
            InitializeComponent();
        }

        /// <summary>
        /// Command names other than the two handled ones are ignored. Any exception is not rethrown
        /// but handed to the MessageLibrary stored under "Messages" in the current
        /// CoolSimApplication.
        /// </summary>
        public override void HandleCommandEvent(IModel sender, CommandEventArgs args)
        {
            try
            {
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
                MessageLibrary m_messages = (MessageLibrary)((CoolSimApplication)args.Context.CurrentApplication)["Messages"];
                m_messages.AddException(ex, args.Context);
            }
        }

        /// <summary>
        /// Loads the data first and only then shows the form, so the window never appears with
        /// designer defaults. The ViewData is assigned here and again by reloadData from the same
        /// key.
        /// </summary>
        private void updateAndShow(Dictionary<string, object> data)
        {
            try
            {
                m_viewData = data["ViewData"] as ViewData;
                reloadData(data);
                this.Show();
            }
            catch (Exception exc)
            {
                // A missing "ViewData" key, or a value of another type (which 'as' turns into null
                // and loadComponents then dereferences), ends up here. Only the message text of
                // the original exception is carried into the new one.
                throw new Exception("Invalid Input Data.\n" + exc.Message);
            }
        }

        /// <summary>
        /// Refreshes the controls without calling Show, so a hidden dialog stays hidden.
        /// </summary>
        private void reloadData(Dictionary<string, object> data)
        {
            try
            {
                m_viewData = data["ViewData"] as ViewData;
                loadComponents();
            }
            catch (Exception exc)
            {
                throw new Exception("Invalid Input Data.\n" + exc.Message);
            }
        }

        /// <summary>
        /// The handlers are attached and detached as a pair so that assignments made in code do not
        /// echo back as update commands. Removing a freshly created delegate still works, because
        /// delegates compare equal by target and method.
        /// </summary>
        private void connectComponents()
        {
            diffuserPercentageOpening.ValueChanged += new EventHandler(diffuserPercentageOpening_ValueChanged);
            center1DfSlider.OnValueChanged += new SliderControl.ValueChangedHandler(center1DfSlider_OnValueChanged);
            center2DfSlider.OnValueChanged += new SliderControl.ValueChangedHandler(center2DfSlider_OnValueChanged);
            dimension1DfSlider.OnValueChanged += new SliderControl.ValueChangedHandler(dimension1DfSlider_OnValueChanged);
            dimension2DfSlider.OnValueChanged += new SliderControl.ValueChangedHandler(dimension2DfSlider_OnValueChanged);
            renamingControl.OnValueChanged += new RenamingControl.ValueChangedHandler(renamingControl_OnValueChanged);
        }

        private void disconnectComponents()
        {
            diffuserPercentageOpening.ValueChanged -= new EventHandler(diffuserPercentageOpening_ValueChanged);
            center1DfSlider.OnValueChanged -= new SliderControl.ValueChangedHandler(center1DfSlider_OnValueChanged);
            center2DfSlider.OnValueChanged -= new SliderControl.ValueChangedHandler(center2DfSlider_OnValueChanged);
            dimension1DfSlider.OnValueChanged -= new SliderControl.ValueChangedHandler(dimension1DfSlider_OnValueChanged);
            dimension2DfSlider.OnValueChanged -= new SliderControl.ValueChangedHandler(dimension2DfSlider_OnValueChanged);
            renamingControl.OnValueChanged -= new RenamingControl.ValueChangedHandler(renamingControl_OnValueChanged);
        }

        private void loadComponents()
        {
            // Detaching first means the SetValue and Value assignments below raise no
            // UpdatePosition, UpdateSize, UpdatePercentageOpening or RenameObject commands to the
            // model.
            disconnectComponents();

            #region Setting Up Diffuser Panel
            // The unit combo's SelectedIndexChanged handler is wired in InitializeComponent and is
            // not part of the detached set. Assigning Text here therefore raises UpdateUnit
            // whenever it selects a different item.
            comboSDPreferedUnit.Text = m_viewData.Unit;
            // Setting a NumericUpDown Value outside its 0 to 100 range throws
            // ArgumentOutOfRangeException. That exception is wrapped by reloadData.
            diffuserPercentageOpening.Value = (decimal)m_viewData.DiffuserPercentageOpening;

            // The diffuser lies in the plane normal to its axis, so the two sliders stand for the
            // two remaining coordinates. For Axis.X or NEG_X they map to Y and Z, for Y or NEG_Y to X
            // and Z, and for Z or NEG_Z to X and Y. A negative axis maps the same way as its positive
            // one. An Axis value outside these six leaves the sliders as they were.
            switch (m_viewData.Axis)
            {
                case Axis.X:
                case Axis.NEG_X:
                    center1DfSlider.Label = "Center Y :";
                    center2DfSlider.Label = "Center Z :";
                    dimension1DfSlider.Label = "Dimension Y :";
                    dimension2DfSlider.Label = "Dimension Z :";

                    #region Center UI Trackbars
                    // Center sliders take visible and allowed bounds from separate ViewData
                    // fields. All four bounds are assigned before SetValue, so the current
                    // position is applied after the new object's range is in place.
                    center1DfSlider.VisibleMinimum = m_viewData.MinMovementLimit.Y.Value;
                    center2DfSlider.VisibleMinimum = m_viewData.MinMovementLimit.Z.Value;

                    center1DfSlider.VisibleMaximum = m_viewData.MaxMovementLimit.Y.Value;
                    center2DfSlider.VisibleMaximum = m_viewData.MaxMovementLimit.Z.Value;

                    center1DfSlider.AllowedMinimum = m_viewData.AllowedMinMovementLimit.Y.Value;
                    center2DfSlider.AllowedMinimum = m_viewData.AllowedMinMovementLimit.Z.Value;

                    center1DfSlider.AllowedMaximum = m_viewData.AllowedMaxMovementLimit.Y.Value;
                    center2DfSlider.AllowedMaximum = m_viewData.AllowedMaxMovementLimit.Z.Value;

                    center1DfSlider.SetValue(m_viewData.CurrentPosition.Y.Value);
                    center2DfSlider.SetValue(m_viewData.CurrentPosition.Z.Value);
                    #endregion

                    dimension1DfSlider.VisibleMinimum = m_viewData.MinimumSize.Y.Value;
                    dimension2DfSlider.VisibleMinimum = m_viewData.MinimumSize.Z.Value;

                    dimension1DfSlider.VisibleMaximum = m_viewData.MaximumSize.Y.Value;
                    dimension2DfSlider.VisibleMaximum = m_viewData.MaximumSize.Z.Value;

                    // Dimension sliders have no separate allowed limits. Their allowed range is
                    // copied from the visible bounds that were just assigned, so the order of
                    // these assignments matters.
                    dimension1DfSlider.AllowedMinimum = dimension1DfSlider.VisibleMinimum;
                    dimension2DfSlider.AllowedMinimum = dimension2DfSlider.VisibleMinimum;

                    dimension1DfSlider.AllowedMaximum = dimension1DfSlider.VisibleMaximum;
                    dimension2DfSlider.AllowedMaximum = dimension2DfSlider.VisibleMaximum;

                    dimension1DfSlider.SetValue(m_viewData.CurrentSize.Y.Value);
                    dimension2DfSlider.SetValue(m_viewData.CurrentSize.Z.Value);
                    break;
                case Axis.Y:
                case Axis.NEG_Y:
                    center1DfSlider.Label = "Center X :";
                    center2DfSlider.Label = "Center Z :";
                    dimension1DfSlider.Label = "Dimension X :";
                    dimension2DfSlider.Label = "Dimension Z :";

                    #region Center UI Trackbars
                    center1DfSlider.VisibleMinimum = m_viewData.MinMovementLimit.X.Value;
                    center2DfSlider.VisibleMinimum = m_viewData.MinMovementLimit.Z.Value;

                    center1DfSlider.VisibleMaximum = m_viewData.MaxMovementLimit.X.Value;
                    center2DfSlider.VisibleMaximum = m_viewData.MaxMovementLimit.Z.Value;

                    center1DfSlider.AllowedMinimum = m_viewData.AllowedMinMovementLimit.X.Value;
                    center2DfSlider.AllowedMinimum = m_viewData.AllowedMinMovementLimit.Z.Value;

                    center1DfSlider.AllowedMaximum = m_viewData.AllowedMaxMovementLimit.X.Value;
                    center2DfSlider.AllowedMaximum = m_viewData.AllowedMaxMovementLimit.Z.Value;

                    center1DfSlider.SetValue(m_viewData.CurrentPosition.X.Value);
                    center2DfSlider.SetValue(m_viewData.CurrentPosition.Z.Value);
                    #endregion

                    dimension1DfSlider.VisibleMinimum = m_viewData.MinimumSize.X.Value;
                    dimension2DfSlider.VisibleMinimum = m_viewData.MinimumSize.Z.Value;

                    dimension1DfSlider.VisibleMaximum = m_viewData.MaximumSize.X.Value;
                    dimension2DfSlider.VisibleMaximum = m_viewData.MaximumSize.Z.Value;

                    dimension1DfSlider.AllowedMinimum = dimension1DfSlider.VisibleMinimum;
                    dimension2DfSlider.AllowedMinimum = dimension2DfSlider.VisibleMinimum;

                    dimension1DfSlider.AllowedMaximum = dimension1DfSlider.VisibleMaximum;
                    dimension2DfSlider.AllowedMaximum = dimension2DfSlider.VisibleMaximum;

                    dimension1DfSlider.SetValue(m_viewData.CurrentSize.X.Value);
                    dimension2DfSlider.SetValue(m_viewData.CurrentSize.Z.Value);
                    break;
                case Axis.Z:
                case Axis.NEG_Z:
                    center1DfSlider.Label = "Center X :";
                    center2DfSlider.Label = "Center Y :";
                    dimension1DfSlider.Label = "Dimension X :";
                    dimension2DfSlider.Label = "Dimension Y :";

                    #region Center UI Trackbars
                    center1DfSlider.VisibleMinimum = m_viewData.MinMovementLimit.X.Value;
                    center2DfSlider.VisibleMinimum = m_viewData.MinMovementLimit.Y.Value;

                    center1DfSlider.VisibleMaximum = m_viewData.MaxMovementLimit.X.Value;
                    center2DfSlider.VisibleMaximum = m_viewData.MaxMovementLimit.Y.Value;

                    center1DfSlider.AllowedMinimum = m_viewData.AllowedMinMovementLimit.X.Value;
                    center2DfSlider.AllowedMinimum = m_viewData.AllowedMinMovementLimit.Y.Value;

                    center1DfSlider.AllowedMaximum = m_viewData.AllowedMaxMovementLimit.X.Value;
                    center2DfSlider.AllowedMaximum = m_viewData.AllowedMaxMovementLimit.Y.Value;

                    center1DfSlider.SetValue(m_viewData.CurrentPosition.X.Value);
                    center2DfSlider.SetValue(m_viewData.CurrentPosition.Y.Value);
                    #endregion

                    dimension1DfSlider.VisibleMinimum = m_viewData.MinimumSize.X.Value;
                    dimension2DfSlider.VisibleMinimum = m_viewData.MinimumSize.Y.Value;

                    dimension1DfSlider.VisibleMaximum = m_viewData.MaximumSize.X.Value;
                    dimension2DfSlider.VisibleMaximum = m_viewData.MaximumSize.Y.Value;

                    dimension1DfSlider.AllowedMinimum = dimension1DfSlider.VisibleMinimum;
                    dimension2DfSlider.AllowedMinimum = dimension2DfSlider.VisibleMinimum;

                    dimension1DfSlider.AllowedMaximum = dimension1DfSlider.VisibleMaximum;
                    dimension2DfSlider.AllowedMaximum = dimension2DfSlider.VisibleMaximum;

                    dimension1DfSlider.SetValue(m_viewData.CurrentSize.X.Value);
                    dimension2DfSlider.SetValue(m_viewData.CurrentSize.Y.Value);
                    break;
            }
            #endregion

            // Set while RenamingControl's handler is detached, so loading the name raises no
            // RenameObject command.
            renamingControl.Text = m_viewData.SelectedObjectName;

            // Reattaching happens only after every control holds the new snapshot.
            connectComponents();
        }

        /// <summary>
        /// Sends an empty argument dictionary. The name alone tells listeners to commit.
        /// </summary>
        private void fireApplyModifications()
        {
            m_CurrentCommand = "ApplyModifications";
            CommandEventArgs newargs = CreateCommandEventArgs(m_CurrentCommand, new Dictionary<string, object>());
            this.FireViewPropertyChanged(this, newargs);
        }

        /// <summary>
        /// Sends no arguments. Listeners are asked to restore the duct system, which buttonClose
        /// relies on before closing.
        /// </summary>
        private void fireRestoreDuctSystem()
        {
            m_CurrentCommand = "RestoreDuctSystem";
            CommandEventArgs newargs = CreateCommandEventArgs(m_CurrentCommand, new Dictionary<string, object>());
            this.FireViewPropertyChanged(this, newargs);
        }

        /// <summary>
        /// Sends the two in-plane coordinates without regard to the axis. For example, with Axis.Y
        /// and sliders at 1.2 and 0.4, the pair is X=1.2, Y=0.4, where Y carries the world Z value.
        /// The receiver must interpret the pair in the plane's own order.
        /// </summary>
        private void fireDiffuserCenterPointChanged()
        {
            #region Fire Value
            PairComm pc = new PairComm();
            pc.X.Value = center1DfSlider.Value;
            pc.Y.Value = center2DfSlider.Value;
            Dictionary<string, object> dictargs = new Dictionary<string, object>() {
                {"Position",pc}
            };
            m_CurrentCommand = "UpdatePosition";
            CommandEventArgs newargs = CreateCommandEventArgs(m_CurrentCommand, dictargs);
            this.FireViewPropertyChanged(this, newargs);
            #endregion
        }

        /// <summary>
        /// Unlike the center point, size is sent in world axes, with the axis component set to 0.0.
        /// For example, Axis.NEG_Y with dimension sliders at 0.5 and 0.3 gives (0.5, 0.0, 0.3). An
        /// axis outside the six cases leaves all three components as TripletComm created them.
        /// </summary>
        private void fireDiffuserSizeChanged()
        {
            #region Fire Value
            TripletComm pc = new TripletComm();
            switch (m_viewData.Axis)
            {
                case Axis.X:
                case Axis.NEG_X:
                    pc.X.Value = 0.0;
                    pc.Y.Value = dimension1DfSlider.Value;
                    pc.Z.Value = dimension2DfSlider.Value;
                    break;
                case Axis.Y:
                case Axis.NEG_Y:
                    pc.X.Value = dimension1DfSlider.Value;
                    pc.Y.Value = 0.0;
                    pc.Z.Value = dimension2DfSlider.Value;
                    break;
                case Axis.Z:
                case Axis.NEG_Z:
                    pc.X.Value = dimension1DfSlider.Value;
                    pc.Y.Value = dimension2DfSlider.Value;
                    pc.Z.Value = 0.0;
                    break;
            }
            Dictionary<string, object> dictargs = new Dictionary<string, object>() {
                {"Size",pc}
            };
            m_CurrentCommand = "UpdateSize";
            CommandEventArgs newargs = CreateCommandEventArgs(m_CurrentCommand, dictargs);
            this.FireViewPropertyChanged(this, newargs);
            #endregion
        }

        private void fireDiffuserPercentageOpeningChanged()
        {
            #region Fire Value
            // Convert.ToInt32 on a decimal rounds to the nearest integer, with halves going to the
            // even neighbour (12.5 becomes 12, 13.5 becomes 14). With the designer's zero decimal
            // places, user input is already whole.
            int opning = Convert.ToInt32(diffuserPercentageOpening.Value);
            Dictionary<string, object> dictargs = new Dictionary<string, object>() {
                {"PercentageOpening",opning}
            };
            m_CurrentCommand = "UpdatePercentageOpening";
            CommandEventArgs newargs = CreateCommandEventArgs(m_CurrentCommand, dictargs);
            this.FireViewPropertyChanged(this, newargs);
            #endregion
        }

        private void fireRenameObject()
        {
            // The name is passed through paraAllignedName and written back into the control before
            // it is sent. The text shown and the "NewName" argument are therefore the same string.
            renamingControl.Text = paraAllignedName(renamingControl.Text);
            Dictionary<string, object> dictargs = new Dictionary<string, object>() {
                {"NewName",renamingControl.Text}
            };
            m_CurrentCommand = "RenameObject";
            CommandEventArgs newargs = CreateCommandEventArgs(m_CurrentCommand, dictargs);
            this.FireViewPropertyChanged(this, newargs);
        }
        private void fireUnitChanged()
        {
            // Sends the combo's text, which is one of the six designer items because the style is
            // DropDownList.
            Dictionary<string, object> dictargs = new Dictionary<string, object>() {
                { "CurrentUnit",comboSDPreferedUnit.Text }
            };
            m_CurrentCommand = "UpdateUnit";
            CommandEventArgs newargs = CreateCommandEventArgs(m_CurrentCommand,dictargs);
            this.FireViewPropertyChanged(this,newargs);
        }

        /// <summary>
        /// The command is raised before Close, so listeners handle ApplyModifications while the
        /// form is still open.
        /// </summary>
        private void buttonApply_Click(object sender, EventArgs e)
        {
            fireApplyModifications();
            this.Close();
        }

        /// <summary>
        /// Close does not simply hide the form. It first asks listeners to restore the duct system,
        /// so edits already streamed by the slider and opening commands are expected to be undone
        /// there.
        /// </summary>
        private void buttonClose_Click(object sender, EventArgs e)
        {
            fireRestoreDuctSystem();
            this.Close();
        }

        /// <summary>
        /// Either center slider resends both coordinates, because the command always carries the
        /// full pair.
        /// </summary>
        private void center1DfSlider_OnValueChanged(double changedValue)
        {
            fireDiffuserCenterPointChanged();
        }

        private void center2DfSlider_OnValueChanged(double changedValue)
        {
            fireDiffuserCenterPointChanged();
        }
        /// <summary>
        /// Either dimension slider resends the whole size triplet.
        /// </summary>
        private void dimension1DfSlider_OnValueChanged(double changedValue)
        {
            fireDiffuserSizeChanged();
        }
        private void dimension2DfSlider_OnValueChanged(double changedValue)
        {
            fireDiffuserSizeChanged();
        }
        private void diffuserPercentageOpening_ValueChanged(object sender, System.EventArgs e)
        {
            fireDiffuserPercentageOpeningChanged();
        }

        private void renamingControl_OnValueChanged(string changedValue)
        {
            fireRenameObject();
        }

        private void DiffuserEditorView_FormClosing(object sender, FormClosingEventArgs e)
        {
        }

        private void comboSDPreferedUnit_SelectedIndexChanged(object sender, EventArgs e)
        {
            fireUnitChanged();
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Disposes the designer component container, if one was created, before the base form
        /// releases its own resources.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer-built layout. The 0 to 100 slider ranges and "Center 1" style labels set here
        /// are placeholders that loadComponents overwrites. ControlBox is false, so the window has
        /// no title-bar close button, and Apply and Close are the provided ways out.
        /// </summary>
        private void InitializeComponent()
        {
            renamingControl = new RenamingControl();
            diffuserProperties = new Panel();
            groupBox2 = new GroupBox();
            dimension2DfSlider = new SliderControl();
            dimension1DfSlider = new SliderControl();
            center2DfSlider = new SliderControl();
            center1DfSlider = new SliderControl();
            tableLayoutPanel3 = new TableLayoutPanel();
            label27 = new Label();
            groupBox5 = new GroupBox();
            diffuserPercentageOpening = new NumericUpDown();
            label1 = new Label();
            buttonApply = new Button();
            buttonClose = new Button();
            comboSDPreferedUnit = new ComboBox();
            diffuserProperties.SuspendLayout();
            groupBox2.SuspendLayout();
            tableLayoutPanel3.SuspendLayout();
            groupBox5.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)diffuserPercentageOpening).BeginInit();
            SuspendLayout();
            //
            // renamingControl
            //
            renamingControl.Location = new Point(6, 6);
            renamingControl.Name = "renamingControl";
            renamingControl.Size = new Size(390, 21);
            renamingControl.TabIndex = 11;
            //
            // diffuserProperties
            //
            diffuserProperties.Controls.Add(groupBox2);
            diffuserProperties.Controls.Add(tableLayoutPanel3);
            diffuserProperties.Controls.Add(groupBox5);
            diffuserProperties.Location = new Point(0, 34);
            diffuserProperties.Name = "diffuserProperties";
            diffuserProperties.Size = new Size(401, 190);
            diffuserProperties.TabIndex = 10;
            //
            // groupBox2
            //
            groupBox2.Controls.Add(dimension2DfSlider);
            groupBox2.Controls.Add(dimension1DfSlider);
            groupBox2.Controls.Add(center2DfSlider);
            groupBox2.Controls.Add(center1DfSlider);
            groupBox2.Location = new Point(5, 67);
            groupBox2.Name = "groupBox2";
            groupBox2.Size = new Size(391, 119);
            groupBox2.TabIndex = 21;
            groupBox2.TabStop = false;
            //
            // dimension2DfSlider
            //
            dimension2DfSlider.AllowedMaximum = 100D;
            dimension2DfSlider.AllowedMinimum = 0D;
            dimension2DfSlider.Color = SystemColors.ControlLightLight;
            dimension2DfSlider.Label = "Dimension 2 :";
            dimension2DfSlider.Location = new Point(2, 88);
            dimension2DfSlider.Name = "dimension2DfSlider";
            dimension2DfSlider.PercentageBoxVisible = false;
            dimension2DfSlider.Precision = 5;
            dimension2DfSlider.Size = new Size(387, 26);
            dimension2DfSlider.TabIndex = 64;
            dimension2DfSlider.Ticks = 100;
            dimension2DfSlider.VisibleMaximum = 100D;
            dimension2DfSlider.VisibleMinimum = 0D;
            //
            // dimension1DfSlider
            //
            dimension1DfSlider.AllowedMaximum = 100D;
            dimension1DfSlider.AllowedMinimum = 0D;
            dimension1DfSlider.Color = SystemColors.ControlLightLight;
            dimension1DfSlider.Label = "Dimension 1 :";
            dimension1DfSlider.Location = new Point(2, 64);
            dimension1DfSlider.Name = "dimension1DfSlider";
            dimension1DfSlider.PercentageBoxVisible = false;
            dimension1DfSlider.Precision = 5;
            dimension1DfSlider.Size = new Size(387, 26);
            dimension1DfSlider.TabIndex = 63;
            dimension1DfSlider.Ticks = 100;
            dimension1DfSlider.VisibleMaximum = 100D;
            dimension1DfSlider.VisibleMinimum = 0D;
            //
            // center2DfSlider
            //
            center2DfSlider.AllowedMaximum = 100D;
            center2DfSlider.AllowedMinimum = 0D;
            center2DfSlider.Color = SystemColors.ControlLightLight;
            center2DfSlider.Label = "Center 2 :";
            center2DfSlider.Location = new Point(2, 40);
            center2DfSlider.Name = "center2DfSlider";
            center2DfSlider.PercentageBoxVisible = false;
            center2DfSlider.Precision = 5;
            center2DfSlider.Size = new Size(387, 26);
            center2DfSlider.TabIndex = 62;
            center2DfSlider.Ticks = 100;
            center2DfSlider.VisibleMaximum = 100D;
            center2DfSlider.VisibleMinimum = 0D;
            //
            // center1DfSlider
            //
            center1DfSlider.AllowedMaximum = 100D;
            center1DfSlider.AllowedMinimum = 0D;
            center1DfSlider.Color = SystemColors.ControlLightLight;
            center1DfSlider.Label = "Center 1 :";
            center1DfSlider.Location = new Point(2, 16);
            center1DfSlider.Name = "center1DfSlider";
            center1DfSlider.PercentageBoxVisible = false;
            center1DfSlider.Precision = 5;
            center1DfSlider.Size = new Size(387, 26);
            center1DfSlider.TabIndex = 61;
            center1DfSlider.Ticks = 100;
            center1DfSlider.VisibleMaximum = 100D;
            center1DfSlider.VisibleMinimum = 0D;
            //
            // tableLayoutPanel3
            //
            tableLayoutPanel3.ColumnCount = 2;
            tableLayoutPanel3.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 10.74169F));
            tableLayoutPanel3.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 89.25831F));
            tableLayoutPanel3.Controls.Add(comboSDPreferedUnit, 0, 0);
            tableLayoutPanel3.Controls.Add(label27, 0, 0);
            tableLayoutPanel3.Location = new Point(5, 39);
            tableLayoutPanel3.Name = "tableLayoutPanel3";
            tableLayoutPanel3.RowCount = 1;
            tableLayoutPanel3.RowStyles.Add(new RowStyle(SizeType.Percent, 50F));
            tableLayoutPanel3.RowStyles.Add(new RowStyle(SizeType.Absolute, 20F));
            tableLayoutPanel3.Size = new Size(391, 27);
            tableLayoutPanel3.TabIndex = 44;
            //
            // label27
            //
            label27.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left;
            label27.AutoSize = true;
            label27.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            label27.Location = new Point(3, 0);
            label27.Name = "label27";
            label27.Size = new Size(35, 27);
            label27.TabIndex = 28;
            label27.Text = "Unit : ";
            label27.TextAlign = ContentAlignment.MiddleRight;
            //
            // groupBox5
            //
            groupBox5.Controls.Add(diffuserPercentageOpening);
            groupBox5.Controls.Add(label1);
            groupBox5.Location = new Point(5, -6);
            groupBox5.Name = "groupBox5";
            groupBox5.Size = new Size(391, 42);
            groupBox5.TabIndex = 43;
            groupBox5.TabStop = false;
            //
            // diffuserPercentageOpening
            //
            diffuserPercentageOpening.Location = new Point(87, 13);
            diffuserPercentageOpening.Name = "diffuserPercentageOpening";
            diffuserPercentageOpening.Size = new Size(298, 20);
            diffuserPercentageOpening.TabIndex = 41;
            //
            // label1
            //
            label1.AutoSize = true;
            label1.Location = new Point(3, 15);
            label1.Name = "label1";
            label1.Size = new Size(78, 13);
            label1.TabIndex = 33;
            label1.Text = "% Open Area : ";
            //
            // buttonApply
            //
            buttonApply.Location = new Point(246, 230);
            buttonApply.Name = "buttonApply";
            buttonApply.Size = new Size(75, 23);
            buttonApply.TabIndex = 13;
            buttonApply.Text = "Apply";
            buttonApply.UseVisualStyleBackColor = true;
            buttonApply.Click += new EventHandler(buttonApply_Click);
            //
            // buttonClose
            //
            buttonClose.Location = new Point(327, 230);
            buttonClose.Name = "buttonClose";
            buttonClose.Size = new Size(75, 23);
            buttonClose.TabIndex = 12;
            buttonClose.Text = "Close";
            buttonClose.UseVisualStyleBackColor = true;
            buttonClose.Click += new EventHandler(buttonClose_Click);
            //
            // comboSDPreferedUnit
            //
            comboSDPreferedUnit.DropDownStyle = ComboBoxStyle.DropDownList;
            comboSDPreferedUnit.FormattingEnabled = true;
            comboSDPreferedUnit.Items.AddRange(new object[] {
            "m",
            "cm",
            "mm",
            "ft",
            "in",
            "U"});
            comboSDPreferedUnit.Location = new Point(44, 3);
            comboSDPreferedUnit.Name = "comboSDPreferedUnit";
            comboSDPreferedUnit.RightToLeft = RightToLeft.No;
            comboSDPreferedUnit.Size = new Size(74, 21);
            comboSDPreferedUnit.TabIndex = 30;
            comboSDPreferedUnit.Tag = "";
            comboSDPreferedUnit.SelectedIndexChanged += new EventHandler(comboSDPreferedUnit_SelectedIndexChanged);
            //
            // DiffuserEditorView
            //
            AutoScaleDimensions = new SizeF(6F, 13F);
            AutoScaleMode = AutoScaleMode.Font;
            BackColor = SystemColors.ControlLightLight;
            ClientSize = new Size(406, 258);
            ControlBox = false;
            Controls.Add(buttonApply);
            Controls.Add(buttonClose);
            Controls.Add(renamingControl);
            Controls.Add(diffuserProperties);
            FormBorderStyle = FormBorderStyle.FixedSingle;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "DiffuserEditorView";
            ShowInTaskbar = false;
            Text = "Diffuser Editor";
            FormClosing += new FormClosingEventHandler(DiffuserEditorView_FormClosing);
            diffuserProperties.ResumeLayout(false);
            groupBox2.ResumeLayout(false);
            tableLayoutPanel3.ResumeLayout(false);
            tableLayoutPanel3.PerformLayout();
            groupBox5.ResumeLayout(false);
            groupBox5.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)diffuserPercentageOpening).EndInit();
            ResumeLayout(false);
        }
        #endregion
    }
}

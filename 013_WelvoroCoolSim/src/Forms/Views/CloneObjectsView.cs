/*
 * Checks a clone request in the view before the model is asked to do anything. HandleCommandEvent
 * stores the selection and the other objects as ClonePlan boxes, the optional room bounds and the
 * step factor, then opens the dialog modally. okButton_Click runs its checks in a fixed order and
 * stops at the first problem, which it shows in the status label and a message box. The order is
 * count, step values, a non-zero step, room bounds, then clashes. Only a request that passes sends
 * MakeCopies, and the dialog closes when the model answers CopiesMade.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.CoolSim.Forms.Models;

namespace Welvoro.CoolSim.Forms.Views
{
    /// <summary>
    /// Clones the selection a number of times, each copy a step (X, Y, Z in the preferred length
    /// unit) from the one before. A count out of range, a zero step, a copy leaving the room or
    /// one meeting another object is refused with its message (ClonePlan); else the model makes
    /// the copies ("MakeCopies").
    /// </summary>
    public class CloneObjectsView : ViewBase
    {
        private List<ClonePlan.Box> m_selection = new List<ClonePlan.Box>();
        private List<ClonePlan.Box> m_others = new List<ClonePlan.Box>();
        /// <summary>
        /// Room bounds per axis; left null when the model sends none, which skips the room check.
        /// </summary>
        private double[] m_roomMin, m_roomMax;
        /// <summary>
        /// Multiplies each typed step into the units sent to the model; for example, with a factor
        /// of 0.001 a typed 500 becomes 0.5.
        /// </summary>
        private double m_factor = 1.0;

        public CloneObjectsView(ICommContext context)
            : base(context)
        {
            InitializeComponent();
        }

        public override void HandleCommandEvent(IModel sender, CommandEventArgs args)
        {
            Dictionary<string, object> data = args.Data;
            switch (args.CommandName)
            {
                case "UpdateAndShowDialog":
                    titleLabel.Text = "Clone " + data["Title"];
                    m_selection = (List<ClonePlan.Box>)data["Selection"];
                    m_others = (List<ClonePlan.Box>)data["Others"];
                    m_roomMin = data.ContainsKey("RoomMin") ? (double[])data["RoomMin"] : null;
                    m_roomMax = data.ContainsKey("RoomMax") ? (double[])data["RoomMax"] : null;
                    // An unboxing cast, so Factor must arrive as a double or this line throws.
                    m_factor = (double)data["Factor"];
                    unitLabel.Text = "Step (" + data["Unit"] + "):";
                    // Modal: the dialog stays open through refused attempts until CopiesMade or
                    // Cancel closes it.
                    ShowDialog();
                    break;
                case "CopiesMade":
                    DialogResult = DialogResult.OK;
                    Close();
                    break;
            }
        }

        private void okButton_Click(object sender, EventArgs e)
        {
            int count;
            string problem = ClonePlan.CountProblem(countTextBox.Text, out count);
            double[] step = new double[3];
            TextBox[] boxes = { xTextBox, yTextBox, zTextBox };
            // The loop runs only while no problem is set, including one from the count check, so
            // axes after a bad one are not parsed.
            for (int axis = 0; problem == null && axis < 3; axis++)
            {
                double value;
                // A blank box counts as 0. Text that is not a number sets the problem and leaves 0
                // in step for that axis.
                if (!double.TryParse(boxes[axis].Text.Trim().Length == 0 ? "0" : boxes[axis].Text, NumberStyles.Float, CultureInfo.CurrentCulture, out value))
                    problem = "The " + "XYZ"[axis] + " step must be a number.";
                step[axis] = value * m_factor;
            }
            // With all three steps at 0 every copy would sit on the original, so such a plan is
            // refused.
            if (problem == null && ClonePlan.AllZero(step))
                problem = "Give a step on at least one axis, or every copy lands on the original.";
            // Runs only with room bounds and at least one selected box. A FirstOutside result of 0
            // is taken as no copy leaving the room; any other value is the copy number reported.
            if (problem == null && m_roomMin != null && m_selection.Count > 0)
            {
                double[] min, max;
                ClonePlan.Union(m_selection, out min, out max);
                int outside = ClonePlan.FirstOutside(min, max, m_roomMin, m_roomMax, step, count);
                if (outside != 0)
                    problem = "Copy " + outside + " would leave the room.";
            }
            if (problem == null)
            {
                // Runs with or without room bounds. A clash marked Self is with another copy;
                // otherwise Hit is the object met.
                ClonePlan.Clash clash = ClonePlan.FirstClash(m_selection, m_others, step, count);
                if (clash != null)
                    problem = "Copy " + clash.Copy + " of " + clash.Moved.Name + " would overlap " + (clash.Self ? "another copy" : clash.Hit.Name) + ".";
            }
            if (problem != null)
            {
                statusLabel.Text = problem;
                MessageBox.Show(this, problem, "Clone Objects", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            // Clears any earlier problem; the dialog stays open until the model answers with
            // CopiesMade.
            statusLabel.Text = "";
            // Step is sent already multiplied by the factor, and Count is the value CountProblem
            // parsed.
            FireViewPropertyChanged(this, CreateCommandEventArgs("MakeCopies", new Dictionary<string, object>() { { "Count", count }, { "Step", step } }));
        }

        private void cancelButton_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
            Close();
        }

        #region Designer

        private Label titleLabel, unitLabel, statusLabel;
        private TextBox countTextBox, xTextBox, yTextBox, zTextBox;
        private Button okButton, cancelButton;

        private void InitializeComponent()
        {
            titleLabel = new Label() { AutoSize = true, Location = new Point(12, 12), Font = new Font(Font, FontStyle.Bold) };
            Label countLabel = new Label() { AutoSize = true, Location = new Point(12, 42), Text = "Copies:" };
            countTextBox = new TextBox() { Location = new Point(110, 39), Width = 60, Text = "1" };
            unitLabel = new Label() { AutoSize = true, Location = new Point(12, 72), Text = "Step:" };
            xTextBox = new TextBox() { Location = new Point(110, 69), Width = 60, Text = "0" };
            yTextBox = new TextBox() { Location = new Point(176, 69), Width = 60, Text = "0" };
            zTextBox = new TextBox() { Location = new Point(242, 69), Width = 60, Text = "0" };
            Label axesLabel = new Label() { AutoSize = true, Location = new Point(110, 92), Text = "X                   Y                   Z" };
            statusLabel = new Label() { AutoSize = false, Location = new Point(12, 112), Size = new Size(300, 32), ForeColor = Color.DarkRed };
            okButton = new Button() { Text = "OK", Location = new Point(156, 150) };
            cancelButton = new Button() { Text = "Cancel", Location = new Point(237, 150) };
            okButton.Click += new EventHandler(okButton_Click);
            cancelButton.Click += new EventHandler(cancelButton_Click);
            Controls.AddRange(new Control[] { titleLabel, countLabel, countTextBox, unitLabel, xTextBox, yTextBox, zTextBox, axesLabel, statusLabel, okButton, cancelButton });
            AcceptButton = okButton;
            CancelButton = cancelButton;
            ClientSize = new Size(324, 185);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ShowInTaskbar = false;
            Name = "CloneObjectsView";
            Text = "Clone Objects";
        }

        #endregion
    }
}

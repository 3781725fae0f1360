/*
 * Adds a row-count spinner and a power-unit list above the coefficients table of its base view.
 * When UpdateAndShowDialog arrives, both controls take the model's values while m_loading mutes
 * their change handlers. After that, each user change sends UpdateRowCount or UpdatePumpUnit to
 * the model.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.CoolSim.Forms.Controllers;

namespace Welvoro.CoolSim.Forms.Views
{
    /// <summary>
    /// The pump rows of the energy results (quantity, power and maximum flow of each pump), with the
    /// number of rows (UpdateRowCount) and the power unit (UpdatePumpUnit) above the table.
    /// </summary>
    public class PumpFormView : CoefficientsTableView
    {
        private bool m_loading;
        private NumericUpDown rowCountNumericUpDown;
        private ComboBox unitComboBox;

        public PumpFormView(ICommContext context)
            : base(context)
        {
            Text = "Pumps";
            Label rowCountLabel = new Label() { AutoSize = true, Location = new System.Drawing.Point(12, 12), Text = "Pumps:" };
            // The spinner allows 1 to 100 rows; HandleCommandEvent clamps the model's row count
            // into this range.
            rowCountNumericUpDown = new NumericUpDown() { Location = new System.Drawing.Point(70, 10), Size = new System.Drawing.Size(60, 20), Minimum = 1, Maximum = 100 };
            rowCountNumericUpDown.ValueChanged += new EventHandler(rowCountNumericUpDown_ValueChanged);
            Label unitLabel = new Label() { AutoSize = true, Location = new System.Drawing.Point(150, 12), Text = "Power unit:" };
            unitComboBox = new ComboBox() { DropDownStyle = ComboBoxStyle.DropDownList, Location = new System.Drawing.Point(220, 9), Size = new System.Drawing.Size(60, 21) };
            unitComboBox.Items.AddRange(new object[] { "kw", "hp" });
            unitComboBox.SelectedIndexChanged += new EventHandler(unitComboBox_SelectedIndexChanged);
            Controls.AddRange(new Control[] { rowCountLabel, rowCountNumericUpDown, unitLabel, unitComboBox });
        }

        public override void HandleCommandEvent(IModel sender, CommandEventArgs args)
        {
            if (args.CommandName == "UpdateAndShowDialog")
            {
                Dictionary<string, object> data = args.Data;
                m_loading = true;
                if (data.ContainsKey("DataTable") && data["DataTable"] is DataTable)
                {
                    // NumericUpDown throws on a value outside Minimum and Maximum, so the count is
                    // clamped first: an empty table shows 1, and one with 150 rows shows 100.
                    rowCountNumericUpDown.Value = Math.Max(1, Math.Min(100, ((DataTable)data["DataTable"]).Rows.Count));
                }
                // A unit that is missing or not in the list selects the first item, kw.
                int index = data.ContainsKey("PumpUnit") ? unitComboBox.Items.IndexOf(data["PumpUnit"]) : -1;
                unitComboBox.SelectedIndex = index < 0 ? 0 : index;
                m_loading = false;
            }
            // The base view handles every command, this one included, after the spinner and unit
            // are set.
            base.HandleCommandEvent(sender, args);
        }

        private void rowCountNumericUpDown_ValueChanged(object sender, EventArgs e)
        {
            if (m_loading)
            {
                return;
            }
            // Commits the cell being edited before the model gets the new row count.
            dataGridView.EndEdit();
            FireViewPropertyChanged(this, CreateCommandEventArgs("UpdateRowCount", new Dictionary<string, object>() { { "RowCount", (int)rowCountNumericUpDown.Value } }));
        }

        private void unitComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (m_loading)
            {
                return;
            }
            dataGridView.EndEdit();
            FireViewPropertyChanged(this, CreateCommandEventArgs("UpdatePumpUnit", new Dictionary<string, object>() { { "PumpUnit", unitComboBox.Text } }));
            // Repaints the grid so any values the model changed for the new unit show.
            dataGridView.Refresh();
        }
    }
}

/*
 * Edits a PDU's openings in a modal dialog by binding the grid straight to the DataTable the model
 * supplies, so each committed cell edit lands in that table. Unit changes and auto distribution
 * are requests to the model, which rewrites the same table before the grid repaints. OK checks the
 * table and fires UpdateData. Any close without a successful OK fires RestoreData from
 * FormClosing, which covers Cancel, Esc and the title-bar close alike.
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
    /// The table of a PDU's supply or return openings (offsets and dimensions, one row each) that the
    /// model hands over in "DataTable"; the view edits that table in place. OK applies it
    /// (UpdateData), Cancel puts back the openings found at load (RestoreData).
    /// </summary>
    public class PDUSupplyAndReturnView : ViewBase
    {
        private DataTable m_table;
        private bool m_loading;
        /// <summary>
        /// Set only by a successful OK; FormClosing reads it to choose between keeping and
        /// restoring.
        /// </summary>
        private bool m_applied;

        public PDUSupplyAndReturnView(ICommContext context)
            : base(context)
        {
            InitializeComponent();
        }

        #region Handle methods

        public override void HandleCommandEvent(IModel sender, CommandEventArgs args)
        {
            switch (args.CommandName)
            {
                case "UpdateAndShowDialog":
                    updateAndShowDialog(args.Data);
                    break;
            }
        }

        private void updateAndShowDialog(Dictionary<string, object> data)
        {
            // Without a DataTable under that key, the dialog is not shown.
            if (!(data.ContainsKey("DataTable") && data["DataTable"] is DataTable))
            {
                return;
            }
            m_table = (DataTable)data["DataTable"];
            m_loading = true;
            dataGridView.DataSource = m_table;
            if (dataGridView.Columns.Count > 0)
            {
                // The first column identifies the opening (checkTable quotes it in its messages)
                // and stays read-only.
                dataGridView.Columns[0].ReadOnly = true;
            }
            string unit = data.ContainsKey("Unit") ? data["Unit"] as string : null;
            int index = unit == null ? -1 : unitComboBox.Items.IndexOf(unit);
            // A unit that is missing or not in the list falls back to the first item, m. m_loading
            // keeps this selection from firing UpdateUnit.
            unitComboBox.SelectedIndex = index < 0 ? 0 : index;
            m_loading = false;
            if (data.ContainsKey("DialogType") && data["DialogType"] is string)
            {
                Text = "PDU " + data["DialogType"] + " Openings";
            }
            // The table takes as many rows as the PDU has openings.
            FireViewPropertyChanged(this, CreateCommandEventArgs("UpdateRowCount", new Dictionary<string, object>()));
            ShowDialog();
        }

        #endregion

        #region Event handlers

        private void unitComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (m_loading)
            {
                return;
            }
            // Commits the cell still being edited into the table before the model acts on it.
            dataGridView.EndEdit();
            FireViewPropertyChanged(this, CreateCommandEventArgs("UpdateUnit", new Dictionary<string, object>() { { "Unit", unitComboBox.Text } }));
            // The model changed the bound table's values; Refresh repaints the grid to show them.
            dataGridView.Refresh();
        }

        private void autoDistributeButton_Click(object sender, EventArgs e)
        {
            dataGridView.EndEdit();
            FireViewPropertyChanged(this, CreateCommandEventArgs("AutoDistributeData", new Dictionary<string, object>()));
            dataGridView.Refresh();
        }

        private void okButton_Click(object sender, EventArgs e)
        {
            dataGridView.EndEdit();
            string problem = checkTable();
            // checkTable returns the first problem found, or empty text when there is none.
            if (problem.Length != 0)
            {
                MessageBox.Show(this, problem, Text, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            m_applied = true;
            FireViewPropertyChanged(this, CreateCommandEventArgs("UpdateData", new Dictionary<string, object>()));
            // m_applied is already true, so the FormClosing that Close raises sends no
            // RestoreData.
            Close();
        }

        private void cancelButton_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void PDUSupplyAndReturnView_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (!m_applied)
            {
                FireViewPropertyChanged(this, CreateCommandEventArgs("RestoreData", new Dictionary<string, object>()));
            }
        }

        private void dataGridView_DataError(object sender, DataGridViewDataErrorEventArgs e)
        {
            MessageBox.Show(this, "Please enter a number.", Text, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            // DataError is raised when a typed cell value does not fit its column's type;
            // cancelling keeps the cell in edit.
            e.Cancel = true;
        }

        /// <summary>
        /// Offsets are numbers, dimensions (the last two columns) numbers above zero.
        /// </summary>
        private string checkTable()
        {
            foreach (DataRow row in m_table.Rows)
            {
                // Columns 1 and 2 are offsets and 3 and 4 are dimensions. For example, 0 in column
                // 3 fails the second test, while -0.5 in column 1 passes.
                for (int column = 1; column <= 4; column++)
                {
                    double value;
                    // Convert.ToString turns DBNull into empty text, which fails to parse, so an
                    // empty cell counts as not a number.
                    if (!double.TryParse(Convert.ToString(row[column]), out value))
                    {
                        return m_table.Columns[column].ColumnName + " of opening " + row[0] + " is not a number.";
                    }
                    if (column >= 3 && value <= 0)
                    {
                        return m_table.Columns[column].ColumnName + " of opening " + row[0] + " must be greater than zero.";
                    }
                }
            }
            return "";
        }

        #endregion

        #region Designer

        private DataGridView dataGridView;
        private Label unitLabel;
        private ComboBox unitComboBox;
        private Button autoDistributeButton;
        private Button okButton;
        private Button cancelButton;

        private void InitializeComponent()
        {
            this.dataGridView = new DataGridView();
            this.unitLabel = new Label();
            this.unitComboBox = new ComboBox();
            this.autoDistributeButton = new Button();
            this.okButton = new Button();
            this.cancelButton = new Button();
            ((System.ComponentModel.ISupportInitialize)this.dataGridView).BeginInit();
            this.SuspendLayout();
            // 
            // unitLabel
            // 
            this.unitLabel.AutoSize = true;
            this.unitLabel.Location = new System.Drawing.Point(12, 15);
            this.unitLabel.Name = "unitLabel";
            this.unitLabel.Text = "Unit:";
            // 
            // unitComboBox
            // 
            this.unitComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
            this.unitComboBox.Items.AddRange(new object[] { "m", "cm", "mm", "ft", "in" });
            this.unitComboBox.Location = new System.Drawing.Point(60, 12);
            this.unitComboBox.Name = "unitComboBox";
            this.unitComboBox.Size = new System.Drawing.Size(80, 21);
            this.unitComboBox.TabIndex = 0;
            this.unitComboBox.SelectedIndexChanged += new EventHandler(this.unitComboBox_SelectedIndexChanged);
            // 
            // dataGridView
            // 
            this.dataGridView.AllowUserToAddRows = false;
            this.dataGridView.AllowUserToDeleteRows = false;
            this.dataGridView.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.dataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
            this.dataGridView.Location = new System.Drawing.Point(12, 42);
            this.dataGridView.Name = "dataGridView";
            this.dataGridView.RowHeadersVisible = false;
            this.dataGridView.Size = new System.Drawing.Size(460, 200);
            this.dataGridView.TabIndex = 1;
            this.dataGridView.DataError += new DataGridViewDataErrorEventHandler(this.dataGridView_DataError);
            // 
            // autoDistributeButton
            // 
            this.autoDistributeButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            this.autoDistributeButton.Location = new System.Drawing.Point(12, 252);
            this.autoDistributeButton.Name = "autoDistributeButton";
            this.autoDistributeButton.Size = new System.Drawing.Size(110, 23);
            this.autoDistributeButton.TabIndex = 2;
            this.autoDistributeButton.Text = "Auto Distribute";
            this.autoDistributeButton.Click += new EventHandler(this.autoDistributeButton_Click);
            // 
            // okButton
            // 
            this.okButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.okButton.Location = new System.Drawing.Point(316, 252);
            this.okButton.Name = "okButton";
            this.okButton.Size = new System.Drawing.Size(75, 23);
            this.okButton.TabIndex = 3;
            this.okButton.Text = "OK";
            this.okButton.Click += new EventHandler(this.okButton_Click);
            // 
            // cancelButton
            // 
            this.cancelButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.cancelButton.Location = new System.Drawing.Point(397, 252);
            this.cancelButton.Name = "cancelButton";
            this.cancelButton.Size = new System.Drawing.Size(75, 23);
            this.cancelButton.TabIndex = 4;
            this.cancelButton.Text = "Cancel";
            this.cancelButton.Click += new EventHandler(this.cancelButton_Click);
            // 
            // PDUSupplyAndReturnView
            // 
            this.CancelButton = this.cancelButton;
            this.ClientSize = new System.Drawing.Size(484, 287);
            this.Controls.Add(this.unitLabel);
            this.Controls.Add(this.unitComboBox);
            this.Controls.Add(this.dataGridView);
            this.Controls.Add(this.autoDistributeButton);
            this.Controls.Add(this.okButton);
            this.Controls.Add(this.cancelButton);
            this.MinimizeBox = false;
            this.Name = "PDUSupplyAndReturnView";
            this.ShowInTaskbar = false;
            this.Text = "PDU Openings";
            this.FormClosing += new FormClosingEventHandler(this.PDUSupplyAndReturnView_FormClosing);
            ((System.ComponentModel.ISupportInitialize)this.dataGridView).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion
    }
}

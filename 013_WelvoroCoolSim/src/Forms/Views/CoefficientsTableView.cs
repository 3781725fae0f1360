/*
 * Edits a DataTable supplied by the model through a grid bound directly to it, so committed cell
 * edits land in the model's own table. updateAndShowDialog ignores the request unless DataTable
 * holds a DataTable, then locks the first column and shows the dialog modally. OK commits any open
 * cell edit and requires every cell after the first column to parse as a double before sending
 * UpdateData. Cancel sends RestoreData.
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
    /// A table of numbers (a serial number, then one column or more) that a chiller or pump model
    /// hands over in "DataTable", with its caption in "LabelString"; the view edits that table in place.
    /// OK sends UpdateData, Cancel RestoreData.
    /// </summary>
    public class CoefficientsTableView : ViewBase
    {
        /// <summary>
        /// The table received from the model, bound as the grid's data source, so edits write
        /// straight into it.
        /// </summary>
        private DataTable m_table;

        public CoefficientsTableView(ICommContext context)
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
            if (!(data.ContainsKey("DataTable") && data["DataTable"] is DataTable))
            {
                // No table means no dialog: the method returns before ShowDialog.
                return;
            }
            m_table = (DataTable)data["DataTable"];
            dataGridView.DataSource = m_table;
            if (dataGridView.Columns.Count > 0)
            {
                // Column 0 is made read only, and OK checks only the columns after it.
                dataGridView.Columns[0].ReadOnly = true;
            }
            // A missing LabelString, or a value that is not a string, leaves the caption empty.
            captionLabel.Text = data.ContainsKey("LabelString") ? data["LabelString"] as string : "";
            ShowDialog();
        }

        #endregion

        #region Event handlers

        private void okButton_Click(object sender, EventArgs e)
        {
            // EndEdit commits the cell still being edited into the table, so the check below sees
            // the last value typed.
            dataGridView.EndEdit();
            foreach (DataRow row in m_table.Rows)
            {
                for (int column = 1; column < m_table.Columns.Count; column++)
                {
                    double value;
                    // Each cell is turned into a string and parsed with the current culture. A
                    // DBNull cell becomes an empty string and fails, and the first failing cell
                    // keeps the dialog open.
                    if (!double.TryParse(Convert.ToString(row[column]), out value))
                    {
                        MessageBox.Show(this, m_table.Columns[column].ColumnName + " in row " + row[0] + " is not a number.", Text, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        return;
                    }
                }
            }
            // The edits are already in the table, so UpdateData carries an empty dictionary.
            FireViewPropertyChanged(this, CreateCommandEventArgs("UpdateData", new Dictionary<string, object>()));
            DialogResult = DialogResult.OK;
            Close();
        }

        private void cancelButton_Click(object sender, EventArgs e)
        {
            // Sent on every Cancel, whether or not a cell was changed; the view itself undoes
            // nothing in the table.
            FireViewPropertyChanged(this, CreateCommandEventArgs("RestoreData", new Dictionary<string, object>()));
            DialogResult = DialogResult.Cancel;
            Close();
        }

        #endregion

        #region Designer

        private Label captionLabel;
        protected DataGridView dataGridView;
        private Button okButton;
        private Button cancelButton;

        private void InitializeComponent()
        {
            this.captionLabel = new Label();
            this.dataGridView = new DataGridView();
            this.okButton = new Button();
            this.cancelButton = new Button();
            ((System.ComponentModel.ISupportInitialize)this.dataGridView).BeginInit();
            this.SuspendLayout();
            // 
            // captionLabel
            // 
            this.captionLabel.AutoSize = true;
            this.captionLabel.Location = new System.Drawing.Point(12, 12);
            this.captionLabel.Name = "captionLabel";
            // 
            // dataGridView
            // 
            this.dataGridView.AllowUserToAddRows = false;
            this.dataGridView.AllowUserToDeleteRows = false;
            this.dataGridView.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.dataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
            this.dataGridView.Location = new System.Drawing.Point(12, 36);
            this.dataGridView.Name = "dataGridView";
            this.dataGridView.RowHeadersVisible = false;
            this.dataGridView.Size = new System.Drawing.Size(300, 200);
            this.dataGridView.TabIndex = 0;
            // 
            // okButton
            // 
            this.okButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.okButton.Location = new System.Drawing.Point(156, 246);
            this.okButton.Name = "okButton";
            this.okButton.Size = new System.Drawing.Size(75, 23);
            this.okButton.TabIndex = 1;
            this.okButton.Text = "OK";
            this.okButton.Click += new EventHandler(this.okButton_Click);
            // 
            // cancelButton
            // 
            this.cancelButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.cancelButton.Location = new System.Drawing.Point(237, 246);
            this.cancelButton.Name = "cancelButton";
            this.cancelButton.Size = new System.Drawing.Size(75, 23);
            this.cancelButton.TabIndex = 2;
            this.cancelButton.Text = "Cancel";
            this.cancelButton.Click += new EventHandler(this.cancelButton_Click);
            // 
            // CoefficientsTableView
            // 
            this.ClientSize = new System.Drawing.Size(324, 281);
            this.Controls.Add(this.captionLabel);
            this.Controls.Add(this.dataGridView);
            this.Controls.Add(this.okButton);
            this.Controls.Add(this.cancelButton);
            this.MinimizeBox = false;
            this.Name = "CoefficientsTableView";
            this.ShowInTaskbar = false;
            this.Text = "Coefficients";
            ((System.ComponentModel.ISupportInitialize)this.dataGridView).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion
    }
}

using Welvoro.Comm.Gui.UtilityControls;

namespace Welvoro.CoolSim.Forms.Views
{
    partial class DataViewerView
    {
        private System.ComponentModel.IContainer components = null;

        private System.Windows.Forms.Label heading;
        private System.Windows.Forms.Label intro;
        private System.Windows.Forms.Label bulkLabel;
        private System.Windows.Forms.TextBox bulkText;
        private System.Windows.Forms.Button bulkSet;
        private System.Windows.Forms.Panel gridFrame;
        private System.Windows.Forms.DataGridView grid;
        private System.Windows.Forms.Label status;
        private System.Windows.Forms.LinkLabel pending;
        private DialogFooter footer;
        private System.Windows.Forms.Button editorButton;
        private System.Windows.Forms.Button applyButton;
        private System.Windows.Forms.Button closeButton;
        private System.Windows.Forms.ContextMenuStrip cellMenu;
        private System.Windows.Forms.ToolStripMenuItem setItem;
        private System.Windows.Forms.ToolStripMenuItem revertItem;
        private System.Windows.Forms.ToolStripSeparator editSeparator;
        private System.Windows.Forms.ToolStripMenuItem copyItem;
        private System.Windows.Forms.ToolStripMenuItem pasteItem;
        private System.Windows.Forms.ToolStripSeparator editorSeparator;
        private System.Windows.Forms.ToolStripMenuItem editorItem;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();

            this.SuspendLayout();
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.Font = DaylightTheme.Body;
            this.BackColor = DaylightTheme.Surface;
            this.Text = "Details";
            this.Name = "DataViewerView";
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable;
            this.MaximizeBox = true;
            this.MinimizeBox = false;
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;

            this.heading = new System.Windows.Forms.Label
            {
                AutoSize = false,
                Font = DaylightTheme.Title
            };
            this.intro = new System.Windows.Forms.Label
            {
                AutoSize = false,
                ForeColor = DaylightTheme.InkSecondary
            };
            this.bulkLabel = new System.Windows.Forms.Label
            {
                AutoSize = false,
                Text = "Set selected cells to"
            };
            this.bulkText = new System.Windows.Forms.TextBox
            {
                Name = "bulkText",
                AccessibleName = "Value for the selected cells",
                TabIndex = 1
            };
            this.bulkText.TextChanged += delegate { this.updateCommands(); };
            this.bulkText.Enter += delegate { this.AcceptButton = this.bulkSet; };
            this.bulkText.Leave += delegate { this.AcceptButton = this.applyButton.Visible ? this.applyButton : null; };
            this.bulkSet = new System.Windows.Forms.Button
            {
                Name = "bulkSet",
                Text = "Set",
                UseVisualStyleBackColor = false,
                TabIndex = 2
            };
            DialogFooter.StyleButton(this.bulkSet);
            this.bulkSet.Click += new System.EventHandler(this.bulkSet_Click);

            this.grid = new System.Windows.Forms.DataGridView
            {
                Name = "grid",
                AccessibleName = "Details",
                Dock = System.Windows.Forms.DockStyle.Fill,
                BorderStyle = System.Windows.Forms.BorderStyle.None,
                VirtualMode = true,
                AllowUserToAddRows = false,
                AllowUserToDeleteRows = false,
                AllowUserToResizeRows = false,
                AllowUserToResizeColumns = true,
                AllowUserToOrderColumns = false,
                RowHeadersVisible = false,
                SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect,
                MultiSelect = true,
                EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystrokeOrF2,
                ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText,
                ShowCellToolTips = true,
                StandardTab = false,
                TabIndex = 0
            };
            this.grid.CellValueNeeded += new System.Windows.Forms.DataGridViewCellValueEventHandler(this.grid_CellValueNeeded);
            this.grid.CellFormatting += new System.Windows.Forms.DataGridViewCellFormattingEventHandler(this.grid_CellFormatting);
            this.grid.CellToolTipTextNeeded += new System.Windows.Forms.DataGridViewCellToolTipTextNeededEventHandler(this.grid_CellToolTipTextNeeded);
            this.grid.CellBeginEdit += new System.Windows.Forms.DataGridViewCellCancelEventHandler(this.grid_CellBeginEdit);
            this.grid.CellValidating += new System.Windows.Forms.DataGridViewCellValidatingEventHandler(this.grid_CellValidating);
            this.grid.CellValuePushed += new System.Windows.Forms.DataGridViewCellValueEventHandler(this.grid_CellValuePushed);
            this.grid.CellEndEdit += new System.Windows.Forms.DataGridViewCellEventHandler(this.grid_CellEndEdit);
            this.grid.DataError += new System.Windows.Forms.DataGridViewDataErrorEventHandler(this.grid_DataError);
            this.grid.CellDoubleClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.grid_CellDoubleClick);
            this.grid.ColumnHeaderMouseClick += new System.Windows.Forms.DataGridViewCellMouseEventHandler(this.grid_ColumnHeaderMouseClick);
            this.grid.CellMouseDown += new System.Windows.Forms.DataGridViewCellMouseEventHandler(this.grid_CellMouseDown);
            this.grid.KeyDown += new System.Windows.Forms.KeyEventHandler(this.grid_KeyDown);
            this.grid.SelectionChanged += new System.EventHandler(this.grid_SelectionChanged);

            this.setItem = new System.Windows.Forms.ToolStripMenuItem("Set selected cells to…");
            this.setItem.Click += delegate { this.bulkText.Focus(); this.bulkText.SelectAll(); };
            this.editSeparator = new System.Windows.Forms.ToolStripSeparator();
            this.revertItem = new System.Windows.Forms.ToolStripMenuItem("Revert selected cells");
            this.revertItem.Click += delegate { this.revertSelected(); };
            this.copyItem = new System.Windows.Forms.ToolStripMenuItem("Copy")
            {
                ShortcutKeyDisplayString = "Ctrl+C"
            };
            this.copyItem.Click += delegate { this.copy(); };
            this.pasteItem = new System.Windows.Forms.ToolStripMenuItem("Paste")
            {
                ShortcutKeyDisplayString = "Ctrl+V"
            };
            this.pasteItem.Click += delegate { this.paste(); };
            this.editorSeparator = new System.Windows.Forms.ToolStripSeparator();
            this.editorItem = new System.Windows.Forms.ToolStripMenuItem("Open");
            this.editorItem.Click += delegate { this.openEditor(); };
            this.cellMenu = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.cellMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[]
            {
                this.setItem, this.revertItem, this.editSeparator, this.copyItem, this.pasteItem, this.editorSeparator, this.editorItem
            });
            this.cellMenu.Opening += new System.ComponentModel.CancelEventHandler(this.cellMenu_Opening);
            this.grid.ContextMenuStrip = this.cellMenu;

            this.gridFrame = new System.Windows.Forms.Panel
            {
                BackColor = DaylightTheme.Border,
                Padding = new System.Windows.Forms.Padding(1),
                TabIndex = 0
            };
            this.gridFrame.Controls.Add(this.grid);

            this.status = new System.Windows.Forms.Label
            {
                AutoSize = false,
                ForeColor = DaylightTheme.InkSecondary,
                AccessibleRole = System.Windows.Forms.AccessibleRole.StatusBar
            };
            this.pending = new System.Windows.Forms.LinkLabel
            {
                AutoSize = false,
                TextAlign = System.Drawing.ContentAlignment.TopRight,
                Visible = false,
                TabIndex = 3
            };
            this.pending.LinkClicked += delegate
            {
                if (this.commitEdit())
                {
                    this.send("DiscardChanges");
                }
            };

            this.footer = new DialogFooter
            {
                TabIndex = 4
            };
            this.editorButton = new System.Windows.Forms.Button
            {
                Name = "editorButton",
                Text = "Open",
                UseVisualStyleBackColor = false,
                Visible = false
            };
            DialogFooter.StyleButton(this.editorButton);
            this.editorButton.Click += delegate { this.openEditor(); };
            this.footer.SetLeft(this.editorButton);

            this.applyButton = new System.Windows.Forms.Button
            {
                Name = "applyButton",
                Text = "Apply",
                UseVisualStyleBackColor = false
            };
            this.applyButton.Click += new System.EventHandler(this.applyButton_Click);
            this.footer.Add(this.applyButton);
            this.closeButton = new System.Windows.Forms.Button
            {
                Name = "closeButton",
                Text = "Close",
                UseVisualStyleBackColor = false
            };
            this.closeButton.Click += new System.EventHandler(this.closeButton_Click);
            this.footer.Add(this.closeButton);
            this.footer.Arrange(new System.Windows.Forms.Button[] { this.applyButton, this.closeButton }, this);

            this.Controls.AddRange(new System.Windows.Forms.Control[]
            {
                this.heading, this.intro, this.bulkLabel, this.bulkText, this.bulkSet, this.gridFrame, this.status, this.pending
            });
            this.Controls.Add(this.footer);

            this.ClientSize = new System.Drawing.Size(720, 520);
            this.MinimumSize = new System.Drawing.Size(560, 420);
            this.Load += new System.EventHandler(this.DataViewerView_Load);
            this.ResumeLayout(false);
        }
    }
}

/*
 * Shows a modal editor for the model's description. It opens only when an UpdateAndShowDialog
 * command carries a string description, and sends the edited text back as UpdateInformation when
 * OK is pressed. A Refresh command refills the text without opening the dialog. Every text change
 * is passed through ModelDescriptionRules.Plain, with the caret kept at the matching spot. Each
 * change also updates the note and the character count and reruns the layout. OnLayout sizes the
 * editor to whatever height the hint, note, count and footer leave.
 */
using System;
using System.ComponentModel;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.CoolSim.Forms.Models;
using DpiUnits = Welvoro.Comm.Gui.DpiUnits;

namespace Welvoro.CoolSim.Forms.Views
{
    public class ModelDescriptionView : ViewBase
    {
        /// <summary>
        /// Outer margin in unscaled units; OnLayout scales it with DpiUnits.Px before use.
        /// </summary>
        private const int Edge = 16;

        private IContainer components;
        private HintText hint;
        private TextBox descriptionBox;
        private Label noteLabel;
        private Label countLabel;
        private DialogFooter footer;
        private Button okButton;
        private Button cancelButton;

        /// <summary>
        /// Set while the handler writes the converted text back, so the TextChanged raised by that
        /// write returns at once instead of converting again.
        /// </summary>
        private bool m_converting;

        #region Constructor

        public ModelDescriptionView(ICommContext context)
            : base(context)
        {
            InitializeComponent();
        }

        #endregion

        #region Interface methods

        /// <summary>
        /// Fills the editor from the given description; "UpdateAndShowDialog"
        /// also opens the dialog.
        /// </summary>
        public override void HandleCommandEvent(IModel sender, CommandEventArgs args)
        {
            // Refresh fills the box even when no description is given; the box is then emptied.
            if (args.CommandName == "Refresh")
            {
                fill(args.Data);
                return;
            }
            if (args.CommandName != "UpdateAndShowDialog")
                return;

            var data = args.Data;
            object value;
            // A missing or non-string description means the dialog is not shown.
            if (!data.TryGetValue("ModelDescription", out value) || !(value is string))
                return;

            fill(data);
            // Caret to the end of the existing description.
            descriptionBox.Select(descriptionBox.TextLength, 0);
            ActiveControl = descriptionBox;
            ShowDialog();
        }

        private void fill(Dictionary<string, object> data)
        {
            object value;
            string text = data.TryGetValue("ModelDescription", out value) ? value as string : null;
            descriptionBox.Text = text ?? string.Empty;
            render();
        }

        #endregion

        #region Events

        /// <summary>
        /// Only OK sends the text; Cancel closes through its DialogResult and sends nothing.
        /// </summary>
        private void okButton_Click(object sender, EventArgs e)
        {
            var data = new Dictionary<string, object>
            {
                { "ModelDescription", descriptionBox.Text }
            };
            FireViewPropertyChanged(this, CreateCommandEventArgs("UpdateInformation", data));
            DialogResult = DialogResult.OK;
            Close();
        }

        /// <summary>
        /// Converts the text to plain text whenever it changes, keeping the caret
        /// at the matching position.
        /// </summary>
        private void descriptionBox_TextChanged(object sender, EventArgs e)
        {
            if (m_converting)
                return;

            string before = descriptionBox.Text;
            string converted = ModelDescriptionRules.Plain(before);
            if (converted != before)
            {
                // The caret position is clamped to the old text length before the prefix is cut at
                // it.
                int caret = Math.Min(descriptionBox.SelectionStart, before.Length);
                m_converting = true;
                descriptionBox.Text = converted;
                // The caret goes to the converted length of the text before it. Example: if Plain
                // turns the first 5 characters into 4, the caret lands at 4.
                descriptionBox.Select(
                    ModelDescriptionRules.Plain(before.Substring(0, caret)).Length, 0);
                descriptionBox.ScrollToCaret();
                m_converting = false;
            }
            render();
        }

        /// <summary>
        /// Updates the note and the count for the current text.
        /// </summary>
        private void render()
        {
            string text = descriptionBox.Text;

            string note = ModelDescriptionRules.Note(text);
            noteLabel.Text = note ?? string.Empty;
            noteLabel.Visible = note != null;

            countLabel.Text = ModelDescriptionRules.Count(text.Length);
            // The count turns to the danger color once the text passes 2048 characters.
            countLabel.ForeColor = text.Length > 2048
                ? DaylightTheme.Danger
                : DaylightTheme.InkMuted;

            // Re-run layout: the note's height depends on the text.
            PerformLayout();
        }

        /// <summary>
        /// The editor takes the remaining height of the form.
        /// </summary>
        protected override void OnLayout(LayoutEventArgs levent)
        {
            base.OnLayout(levent);
            // Layout can run before InitializeComponent has created the controls, so nothing is
            // placed until then.
            if (descriptionBox == null)
                return;

            int edge = DpiUnits.Px(this, Edge);
            int gap = DpiUnits.Px(this, 8);
            int width = Math.Max(1, ClientSize.Width - edge * 2);
            // Bottom of the usable area: above the footer, less one margin.
            int contentBottom = ClientSize.Height - footer.Height - edge;

            // Hint: wrapped over the full width; its own height grows if needed.
            int hintHeight = hint.GetPreferredSize(new Size(width, 0)).Height;
            hint.SetBounds(edge, edge, width, hintHeight);

            var countSize = TextRenderer.MeasureText(countLabel.Text, countLabel.Font,
                Size.Empty, TextFormatFlags.NoPadding);
            int bottomRow = contentBottom - countSize.Height;

            int noteHeight = noteLabel.Visible
                ? TextRenderer.MeasureText(noteLabel.Text, noteLabel.Font, new Size(width, int.MaxValue),
                    TextFormatFlags.WordBreak | TextFormatFlags.NoPadding).Height
                : 0;
            // A visible note sits 4 scaled units above the count row; a hidden one takes no
            // height.
            int noteTop = noteLabel.Visible
                ? bottomRow - DpiUnits.Px(this, 4) - noteHeight
                : bottomRow;

            int boxTop = hint.Bottom + gap;
            // Minimum height for the text area.
            int boxHeight = Math.Max(DpiUnits.Px(this, 48),
                noteTop - DpiUnits.Px(this, 6) - boxTop);
            descriptionBox.SetBounds(edge, boxTop, width, boxHeight);

            noteLabel.SetBounds(edge, noteTop, width, noteHeight);
            // The count is right-aligned to the content edge on the bottom row.
            countLabel.SetBounds(edge + width - countSize.Width, bottomRow,
                countSize.Width, countSize.Height);
        }
        #endregion

        #region Assembly

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Tab order follows the array order of the content controls, with the footer last.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();

            // ------------------------------------------------------------------
            // Form chrome
            // ------------------------------------------------------------------
            this.SuspendLayout();
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.Font = DaylightTheme.Body;
            this.BackColor = DaylightTheme.Surface;
            this.Text = "Model Description";
            this.Name = "ModelDescriptionView";
            this.FormBorderStyle = FormBorderStyle.Sizable;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterParent;

            // ------------------------------------------------------------------
            // Content
            // ------------------------------------------------------------------
            this.hint = new HintText
            {
                Name = "hint",
                Text = "Describe the data center. The simulation report shows this with the model's details."
            };

            this.descriptionBox = new TextBox
            {
                Name = "descriptionBox",
                Multiline = true,
                AcceptsReturn = true,
                WordWrap = true,
                ScrollBars = ScrollBars.Vertical,
                MaxLength = 2048,
                BorderStyle = BorderStyle.FixedSingle,
                AccessibleName = "Description"
            };
            this.descriptionBox.TextChanged += new System.EventHandler(this.descriptionBox_TextChanged);

            this.noteLabel = new Label
            {
                Name = "noteLabel",
                AutoSize = false,
                ForeColor = DaylightTheme.Danger,
                UseMnemonic = false,
                Visible = false
            };
            this.countLabel = new Label
            {
                Name = "countLabel",
                AutoSize = false,
                Font = DaylightTheme.Data,
                ForeColor = DaylightTheme.InkMuted,
                UseMnemonic = false,
                TextAlign = System.Drawing.ContentAlignment.TopRight
            };

            this.footer = new DialogFooter();
            this.okButton = new Button
            {
                Name = "okButton",
                Text = "OK",
                UseVisualStyleBackColor = false
            };
            this.okButton.Click += new System.EventHandler(this.okButton_Click);
            this.cancelButton = new Button
            {
                Name = "cancelButton",
                Text = "Cancel",
                UseVisualStyleBackColor = false,
                DialogResult = System.Windows.Forms.DialogResult.Cancel
            };

            this.footer.Add(this.okButton);
            this.footer.Add(this.cancelButton);
            this.footer.Arrange(new[] { this.okButton, this.cancelButton }, this);

            Control[] controls = { hint, descriptionBox, noteLabel, countLabel };
            for (int i = 0; i < controls.Length; i++)
                controls[i].TabIndex = i;
            this.footer.TabIndex = controls.Length;

            this.Controls.AddRange(controls);
            this.Controls.Add(footer);

            this.ClientSize = new System.Drawing.Size(560, 340);
            this.MinimumSize = new System.Drawing.Size(420, 300);
            this.ResumeLayout(false);
        }
        #endregion
    }
}

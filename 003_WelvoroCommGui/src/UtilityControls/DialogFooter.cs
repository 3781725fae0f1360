using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Welvoro.Comm.Gui.UtilityControls
{
    // The dialog button row: a bottom-docked footer with its own inset and a hairline above, buttons
    // in a flow area at the right, and the left area reserved for a detail control. Any dialog keeps
    // common spacing, and a new dialog's buttons use the shared size and placement.
    public sealed class DialogFooter : TableLayoutPanel
    {
        public const int ButtonHeight = 28;
        public const int ButtonMinWidth = 76;
        private const int ButtonGap = 8;

        /// <summary>
        /// Matched after '&amp;' is removed and the text trimmed, ignoring case.
        /// </summary>
        private static readonly HashSet<string> s_cancelText = new HashSet<string>(StringComparer.OrdinalIgnoreCase) { "Cancel", "Close" };

        private readonly FlowLayoutPanel m_buttons;
        public FlowLayoutPanel Buttons { get { return m_buttons; } }

        public DialogFooter()
        {
            Dock = DockStyle.Bottom;
            BackColor = DaylightTheme.Ground;
            ColumnCount = 2;
            RowCount = 1;
            ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100f));
            // The button column shrinks to the buttons; the left column takes the rest.
            ColumnStyles.Add(new ColumnStyle(SizeType.AutoSize));
            RowStyles.Add(new RowStyle(SizeType.Percent, 100f));
            Padding = new Padding(16, 12, 16, 12);
            // 12 + 28 + 12 for padding and one button row, plus 1 for the hairline.
            Height = 53;
            // No wrapping keeps the buttons on one row; the right anchor holds them at the cell's
            // right edge.
            m_buttons = new FlowLayoutPanel { AutoSize = true, AutoSizeMode = AutoSizeMode.GrowAndShrink, WrapContents = false, Anchor = AnchorStyles.Right, Margin = Padding.Empty, Padding = Padding.Empty, BackColor = DaylightTheme.Ground };
            Controls.Add(m_buttons, 1, 0);
            Paint += (sender, e) =>
            {
                using (SolidBrush line = new SolidBrush(DaylightTheme.Hairline))
                    e.Graphics.FillRectangle(line, 0, 0, Width, 1);   // hairline along the footer's top edge
            };
        }

        // A control (eg a detail expander) in the free area at the left of the footer.
        public void SetLeft(Control control)
        {
            control.Anchor = AnchorStyles.Left;
            control.Margin = Padding.Empty;
            control.TabIndex = 0;                                         // the left control is first in the Tab order
            m_buttons.TabIndex = 1;
            Controls.Add(control, 0, 0);
        }

        public static void StyleButton(Button button)
        {
            button.AutoSize = true;
            // With MinimumSize, buttons are never below 76x28 and only widen for long captions.
            button.AutoSizeMode = AutoSizeMode.GrowOnly;
            button.MinimumSize = new Size(ButtonMinWidth, ButtonHeight);
            button.Size = button.MinimumSize;
            button.Padding = new Padding(6, 0, 6, 0);
            button.Anchor = AnchorStyles.None;
        }

        public void Add(Button button)
        {
            StyleButton(button);
            m_buttons.Controls.Add(button);
        }

        // Decided on the button's own caption, without mnemonics, case-insensitive but exact:
        // "Cancel" and "Close" are cancel buttons.
        public static bool IsCancel(Button button)
        {
            return s_cancelText.Contains(plainText(button));
        }

        private static bool isPlainCancel(Button button)
        {
            // Only a plain "Cancel" withholds the primary role; a lone "Close" still becomes the
            // affirmative.
            return string.Equals(plainText(button), "Cancel", StringComparison.OrdinalIgnoreCase);
        }

        private static string plainText(Button button)
        {
            return (button.Text ?? string.Empty).Replace("&", string.Empty).Trim();
        }

        // Settles order, tab order, spacing and roles for the shown buttons.
        //
        // Order: the cancel button moves to the right end; the others keep their order.
        // Roles: the first button is the primary (affirmative) one, unless the only button is a plain Cancel.
        // Keys: the form's AcceptButton is the affirmative; its CancelButton is the cancel button, else a
        //   "No" button, else the only button. The button's DialogResult is kept across the assignment
        //   (the Form.CancelButton setter changes it).
        // Returns the button chosen as CancelButton, or null. Pass form = null to restyle and reorder only.
        public Button Arrange(IList<Button> shown, Form form)
        {
            List<Button> buttons = new List<Button>(shown);
            // Only the first cancel-captioned button is moved; a single button stays where it is.
            Button cancel = buttons.Find(IsCancel);
            if (cancel != null && buttons.Count > 1)
            {
                buttons.Remove(cancel);
                buttons.Add(cancel);
            }
            // [Cancel, OK] becomes [OK, Cancel] with OK primary; a lone "Close" is primary; a lone
            // "Cancel" gives no affirmative.
            Button affirmative = buttons.Count > 1 || (buttons.Count == 1 && !isPlainCancel(buttons[0])) ? buttons[0] : null;

            for (int i = 0; i < buttons.Count; i++)
            {
                Button b = buttons[i];
                // Each button must already be a child of Buttons, else SetChildIndex throws.
                m_buttons.Controls.SetChildIndex(b, i);
                b.TabIndex = i;
                // The gap follows every button but the last, so the row ends flush right.
                b.Margin = new Padding(0, 0, i == buttons.Count - 1 ? 0 : ButtonGap, 0);
                DaylightTheme.SetPrimary(b, object.ReferenceEquals(b, affirmative));
            }

            // With a single button, the same button is both AcceptButton and CancelButton.
            Button negative = cancel ?? buttons.Find(b => string.Equals(plainText(b), "No", StringComparison.OrdinalIgnoreCase))
                ?? (buttons.Count == 1 ? buttons[0] : null);
            if (form != null)
            {
                form.AcceptButton = affirmative;
                if (negative != null)
                {
                    DialogResult keep = negative.DialogResult;
                    form.CancelButton = negative;
                    negative.DialogResult = keep;
                }
                else
                    form.CancelButton = null;
            }
            return negative;
        }
    }
}

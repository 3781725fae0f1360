/*
 * Stands in for MessageBox.Show. The shorter Show overloads fill in an empty caption, OK, no icon
 * and the first button. The full overload builds the form, shows it over the active form when that
 * can be done from this thread, and returns the DialogResult of the button that closed it. Build
 * maps the icon to a MessageIcon and the button set to captions and results, puts a MessageView
 * above a DialogFooter, themes and arranges them, sizes the form from both, focuses the default
 * button once shown and copies the message on Ctrl+C.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Welvoro.Comm.Gui.UtilityControls
{
    /// <summary>
    /// The suite's message box: called like MessageBox.Show, it shows the text in a MessageView
    /// (symbol, heading, body) above a DialogFooter with the asked-for buttons, and returns the
    /// button pressed. Ctrl+C copies the message.
    /// </summary>
    public static class DaylightMessageBox
    {
        public static DialogResult Show(string text)
        {
            return Show(text, string.Empty, MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1);
        }

        public static DialogResult Show(string text, string caption)
        {
            return Show(text, caption, MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1);
        }

        public static DialogResult Show(string text, string caption, MessageBoxButtons buttons)
        {
            return Show(text, caption, buttons, MessageBoxIcon.None, MessageBoxDefaultButton.Button1);
        }

        public static DialogResult Show(string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon)
        {
            return Show(text, caption, buttons, icon, MessageBoxDefaultButton.Button1);
        }

        public static DialogResult Show(string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon, MessageBoxDefaultButton defaultButton)
        {
            // The form is disposed when the dialog closes; the result ShowDialog returned is still
            // handed back.
            using (Form form = Build(text, caption, buttons, icon, defaultButton))
            {
                Form owner = Form.ActiveForm;
                // The active form becomes the owner only if it is visible and belongs to this
                // thread; otherwise the dialog is shown unowned.
                return owner != null && owner.Visible && !owner.InvokeRequired ? form.ShowDialog(owner) : form.ShowDialog();
            }
        }

        /// <summary>The message symbol of a MessageBoxIcon.</summary>
        private static MessageIcon ToMessageIcon(MessageBoxIcon icon)
        {
            switch (icon)
            {
                // Hand, Stop and Error share one value, as do Exclamation and Warning, and
                // Asterisk and Information.
                case MessageBoxIcon.Error: return MessageIcon.Error;
                case MessageBoxIcon.Warning: return MessageIcon.Warning;
                case MessageBoxIcon.Information: return MessageIcon.Info;
                case MessageBoxIcon.Question: return MessageIcon.Question;
                // None, and any value not listed above, gives no symbol.
                default: return MessageIcon.None;
            }
        }

        /// <summary>The buttons of a MessageBoxButtons value, in their order.</summary>
        private static List<ButtonSpec> ButtonsOf(MessageBoxButtons buttons)
        {
            // The "&" puts an access key on the next letter. OK and Cancel have none, and the
            // default case also covers OK.
            switch (buttons)
            {
                case MessageBoxButtons.OKCancel: return new List<ButtonSpec> { new ButtonSpec("OK", DialogResult.OK), new ButtonSpec("Cancel", DialogResult.Cancel) };
                case MessageBoxButtons.AbortRetryIgnore: return new List<ButtonSpec> { new ButtonSpec("&Abort", DialogResult.Abort), new ButtonSpec("&Retry", DialogResult.Retry), new ButtonSpec("&Ignore", DialogResult.Ignore) };
                case MessageBoxButtons.YesNoCancel: return new List<ButtonSpec> { new ButtonSpec("&Yes", DialogResult.Yes), new ButtonSpec("&No", DialogResult.No), new ButtonSpec("Cancel", DialogResult.Cancel) };
                case MessageBoxButtons.YesNo: return new List<ButtonSpec> { new ButtonSpec("&Yes", DialogResult.Yes), new ButtonSpec("&No", DialogResult.No) };
                case MessageBoxButtons.RetryCancel: return new List<ButtonSpec> { new ButtonSpec("&Retry", DialogResult.Retry), new ButtonSpec("Cancel", DialogResult.Cancel) };
                default: return new List<ButtonSpec> { new ButtonSpec("OK", DialogResult.OK) };
            }
        }

        /// <summary>Caption and result of one button.</summary>
        private sealed class ButtonSpec
        {
            public ButtonSpec(string text, DialogResult result) { Text = text; Result = result; }
            public string Text { get; private set; }
            public DialogResult Result { get; private set; }
        }

        private static Form Build(string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon, MessageBoxDefaultButton defaultButton)
        {
            // KeyPreview lets the form's KeyDown see Ctrl+C before the focused button does.
            // AutoScaleMode None keeps the sizes set below from being rescaled.
            Form form = new Form
            {
                Text = caption ?? string.Empty,
                FormBorderStyle = FormBorderStyle.FixedDialog,
                MaximizeBox = false,
                MinimizeBox = false,
                ShowInTaskbar = false,
                ShowIcon = false,
                KeyPreview = true,
                AutoScaleMode = AutoScaleMode.None
            };
            MessageView view = new MessageView { Icon = ToMessageIcon(icon), Text = text ?? string.Empty, Dock = DockStyle.Fill };
            DialogFooter footer = new DialogFooter();
            List<Button> shown = new List<Button>();
            foreach (ButtonSpec b in ButtonsOf(buttons))
            {
                // Setting the button's DialogResult makes a click close the modal form with that
                // result.
                Button button = new Button { Text = b.Text, DialogResult = b.Result };
                footer.Add(button);
                shown.Add(button);
            }
            form.Controls.Add(view);
            form.Controls.Add(footer);
            DaylightTheme.Apply(form);
            footer.Arrange(shown, form);

            // The default button is counted in the order the buttons were given.
            int index = defaultButton == MessageBoxDefaultButton.Button3 ? 2 : defaultButton == MessageBoxDefaultButton.Button2 ? 1 : 0;
            Button first = shown[Math.Min(index, shown.Count - 1)];
            // The focus is set once the form is shown, so the default button has it when the
            // dialog appears.
            form.Shown += (s, e) => first.Focus();

            Size client = view.PreferredClientSize();
            // The width is the wider of view and footer, and the height is their sum: a 300×120
            // view over a 240-wide, 40-high footer gives 300×160.
            form.ClientSize = new Size(Math.Max(client.Width, footer.PreferredSize.Width), client.Height + footer.Height);
            form.KeyDown += (s, e) =>
            {
                if (e.Control && e.KeyCode == Keys.C)
                {
                    Clipboard.SetText(view.CopyText);
                    // Marking the key handled stops Ctrl+C from being processed further.
                    e.Handled = true;
                }
            };
            DialogPlacement.Place(form, false);
            return form;
        }
    }
}

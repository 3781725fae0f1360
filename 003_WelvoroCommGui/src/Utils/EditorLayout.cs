using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Specs;

namespace Welvoro.Comm.Gui.Utils
{
    /// <summary>
    /// Layout shared by the editor dialogs, the preference dialog and their
    /// settings grids: spacing defaults applied to the view specs, sizing of
    /// buttons and check boxes, label column widths and batched relayout.
    /// </summary>
    public static class EditorLayout
    {
        /// <summary>
        /// A field row's content height.
        /// </summary>
        public const int LineHeight = 22;

        /// <summary>
        /// Vertical margin around a button.
        /// </summary>
        public const int RowPad = 4;

        /// <summary>
        /// The largest authored minimum height that is cleared by
        /// <see cref="Normalize"/>.
        /// </summary>
        public const int TallRow = 34;

        /// <summary>
        /// A dialog's outer margin.
        /// </summary>
        public const int Edge = 16;

        /// <summary>
        /// The space above a dialog's body.
        /// </summary>
        public const int Top = 12;

        /// <summary>
        /// The gap between a page's sections.
        /// </summary>
        public const int SectionGap = 12;

        /// <summary>
        /// Measurement columns reserve this much for "[unit]".
        /// </summary>
        public const int UnitWidth = 72;

        /// <summary>
        /// Width of a numeric spinner, also the minimum width of a push button.
        /// </summary>
        public const int SpinnerWidth = 96;

        /// <summary>
        /// Space between a choice or check box and the option that follows it.
        /// </summary>
        public const int FieldGap = 6;

        /// <summary>
        /// Space between a label column and the edits beside it.
        /// </summary>
        public const int LabelGap = 12;

        /// <summary>
        /// Floor on a settings label's column.
        /// </summary>
        public const int MinimumLabel = 96;

        /// <summary>
        /// The largest share of the client width a label column may take.
        /// </summary>
        public const double MaximumLabelShare = 0.45;

        /// <summary>
        /// Nesting depth of <see cref="Batch"/>; nested batches are no-ops.
        /// </summary>
        private static int s_batchDepth;

        /// <summary>
        /// Whether anything between <paramref name="spec"/> and its root is an
        /// editor or the preference dialog.
        /// </summary>
        public static bool Applies(IViewSpec spec)
        {
            // Starts at spec itself, so an editor or preference dialog spec applies to itself; a
            // null spec gives false.
            for (ICommBase node = spec; node != null; node = node.Parent)
                if (node is IEditorViewSpec || node is PreferenceDialogViewSpec)
                    return true;

            return false;
        }

        /// <summary>
        /// Whether <paramref name="spec"/> is the page of an editor group or a
        /// preference group.
        /// </summary>
        public static bool IsRoot(IViewSpec spec)
        {
            // An editor page is recognised by its parent's type, a preference page by its own.
            return spec.Parent is IEditorGroupViewSpec
                || spec is PreferenceGroupViewSpec;
        }

        /// <summary>
        /// Resets the spacing settings of <paramref name="spec"/>'s layout
        /// groups, check boxes and labels to their inherited defaults, and
        /// does so recursively for every child.
        /// </summary>
        public static void Normalize(IViewSpec spec)
        {
            // Each child's own settings are changed before its subtree is visited.
            foreach (IViewSpec child in spec.GetCommChildren<IViewSpec>(false))
            {
                if (child is GridLayoutViewSpec || child is FlowLayoutViewSpec)
                {
                    // A -1 stands for the inherited default, here for all four margins and all
                    // four paddings.
                    clearSpacing(child);
                    if (child is LineGroupViewSpec)
                        child.MaximumWidth = -1;
                    if (IsRoot(child))
                    {
                        // Only a page fills its parent in both directions; nested layout groups
                        // keep their authored dock.
                        child.Dock = AlignmentTypes.DockFill;
                    }
                }
                else if (child is BooleanViewSpec)
                {
                    clearSpacing(child);

                    // A check box stretched across the row is packed to its own width; any other
                    // alignment is kept.
                    if (child.Alignment == AlignmentTypes.DockFill)
                    {
                        child.Alignment = AlignmentTypes.Default;
                    }
                }
                else if (child is LabelViewSpec)
                {
                    // Labels lose their left padding only directly inside a vertical layout;
                    // elsewhere they are left untouched.
                    if (spec is VerticalLayoutViewSpec)
                        child.LeftPadding = -1;
                }
                // A leaf control's maximum width is left to the layout.
                else if (child.GetCommChildren<IViewSpec>(false).Count == 0)
                {
                    child.MaximumWidth = -1;
                }

                // Runs for every branch above. Only an automatic (negative) height loses a small
                // authored minimum: 30 is cleared, 40 is kept, and an explicit height keeps its
                // minimum.
                if (child.Height < 0 && child.MinimumHeight > 0
                    && child.MinimumHeight <= TallRow)
                {
                    child.MinimumHeight = -1;
                }

                Normalize(child);
            }
        }

        private static void clearSpacing(IViewSpec spec)
        {
            spec.LeftMargin = -1;
            spec.RightMargin = -1;
            spec.TopMargin = -1;
            spec.BottomMargin = -1;
            spec.LeftPadding = -1;
            spec.RightPadding = -1;
            spec.TopPadding = -1;
            spec.BottomPadding = -1;
        }

        /// <summary>
        /// Sets alignment, margins and minimum size of a button-like control
        /// for a settings row: check boxes and radio buttons align their text
        /// and check to the middle left, other buttons get a vertical margin.
        /// </summary>
        public static void Button(ButtonBase button)
        {
            // Scaled to the control's DPI: 4 at 96 DPI, 6 at 144 DPI.
            int pad = DpiUnits.Px(button, RowPad);

            if (button is CheckBox box)
            {
                box.TextAlign = ContentAlignment.MiddleLeft;
                box.CheckAlign = ContentAlignment.MiddleLeft;
                box.Margin = Padding.Empty;
                box.Padding = Padding.Empty;
                // A width of 0 leaves the width free; only the 30-unit row height is enforced.
                box.MinimumSize = new Size(0, DpiUnits.Px(button, 30));
            }
            else if (button is RadioButton)
            {
                ((RadioButton)button).TextAlign = ContentAlignment.MiddleLeft;
                ((RadioButton)button).CheckAlign = ContentAlignment.MiddleLeft;
                // Half the pad above and below, rounded down for an odd pad, and 12 units before
                // the next option on the row.
                button.Margin = new Padding(0, pad / 2, DpiUnits.Px(button, 12), pad / 2);
            }
            else
            {
                // Full pad above and below, no horizontal margin.
                button.Margin = new Padding(0, pad, 0, pad);
            }
        }

        /// <summary>
        /// Limits a check box in a table to one glyph's width while its text is
        /// empty, and keeps doing so whenever the text changes.
        /// </summary>
        public static void TableCheckBox(CheckBox box)
        {
            // Applied at once, because TextChanged only fires on later changes.
            material(box);
            box.TextChanged += (sender, args) => material(box);
        }

        private static void material(CheckBox box)
        {
            // A height of 0 leaves the height unlimited; Size.Empty removes both limits once the
            // box has text.
            box.MaximumSize = string.IsNullOrEmpty(box.Text)
                ? new Size(DpiUnits.Px(box, LineHeight), 0) : Size.Empty;
        }

        /// <summary>
        /// Sizes a push button to its text with a minimum size and horizontal
        /// padding, anchored top left instead of docked.
        /// </summary>
        public static void PushButton(Button button)
        {
            int pad = DpiUnits.Px(button, 12);

            // The maximum is cleared so auto-sizing can grow the button to long text.
            button.MaximumSize = Size.Empty;
            button.MinimumSize = new Size(
                DpiUnits.Px(button, SpinnerWidth),
                DpiUnits.Px(button, 28));
            button.Padding = new Padding(pad, 0, pad, 0);
            // GrowAndShrink lets the button shrink back to its minimum size when its text gets
            // shorter.
            button.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            button.AutoSize = true;
            // A docked button would be stretched by its parent; anchored top left it keeps its
            // computed size.
            button.Dock = DockStyle.None;
            button.Anchor = AnchorStyles.Top | AnchorStyles.Left;
        }

        /// <summary>
        /// Packs a table holding only radio buttons and check boxes: every
        /// column is sized to its content and the last one takes the rest.
        /// </summary>
        public static void PackChoices(TableLayoutPanel table)
        {
            int columns = table.ColumnStyles.Count;

            // Tables with a single column or a single control are left alone.
            if (columns < 2 || table.Controls.Count < 2)
                return;

            // Checked before any style is changed, so a table holding any other control keeps all
            // its styles.
            foreach (Control control in table.Controls)
                if (!(control is RadioButton) && !(control is CheckBox))
                    return;

            for (int i = 0; i < columns; i++)
            {
                SizeType type = i == columns - 1 ? SizeType.Percent : SizeType.AutoSize;

                // Only a differing size type is replaced; the width of an existing style is not
                // compared.
                if (table.ColumnStyles[i].SizeType != type)
                    table.ColumnStyles[i] = new ColumnStyle(type, type == SizeType.Percent ? 100f : 0f);
            }
        }

        /// <summary>
        /// The width to report for a proposed size: never less than the
        /// control's current width while the proposal is positive.
        /// </summary>
        public static int MeasureWidth(Control control, Size proposedSize)
        {
            // Width 200 with a proposal of 150 gives 200, with 250 gives 250; a proposal of 0 or
            // less passes through unchanged.
            return proposedSize.Width > 0 && proposedSize.Width < control.Width
                ? control.Width : proposedSize.Width;
        }

        /// <summary>
        /// Relays out the control's ancestors up to its page whenever its
        /// width changes, posted once per change.
        /// </summary>
        public static void RelayoutOnWidthChange(Control control)
        {
            // Each call keeps its own width and pending flag, shared by the three closures below.
            int width = control.Width;
            bool pending = false;

            Action relayout = delegate
            {
                // Cleared first, so a width change caused by this relayout can post another one.
                pending = false;

                // Walks from the parent up to and including the page, or to the top-level control
                // when there is no page.
                for (Control node = control.Parent; node != null; node = node.Parent)
                {
                    node.PerformLayout();

                    if (node is TabPage || node is IEditorPage)
                        break;
                }
            };

            EventHandler sized = delegate
            {
                // While a relayout is posted, further changes are not recorded; the posted
                // relayout runs after them.
                if (control.Width == width || pending)
                    return;

                width = control.Width;
                // Set even without a handle, so handleCreated can post the relayout later.
                pending = true;

                if (control.IsHandleCreated)
                    control.BeginInvoke(relayout);
            };

            // A relayout requested before the handle existed runs once it does.
            EventHandler handleCreated = delegate
            {
                if (pending)
                    control.BeginInvoke(relayout);
            };

            control.SizeChanged += sized;
            control.HandleCreated += handleCreated;
        }

        /// <summary>
        /// Suspends layout over <paramref name="roots"/>' subtrees and resumes
        /// it on disposal. Returns null while another batch is open.
        /// </summary>
        public static IDisposable Batch(IEnumerable<object> roots)
        {
            // A nested call returns null; a using statement accepts null, so the inner block then
            // runs inside the outer batch.
            if (s_batchDepth > 0)
                return null;

            var suspended = new List<Control>();
            var seen = new HashSet<Control>();

            // Objects that are not controls are skipped.
            foreach (object root in roots)
                if (root is Control)
                    suspend((Control)root, suspended, seen);

            // The depth rises once per batch, after all suspensions, and its LayoutBatch lowers it
            // once.
            s_batchDepth++;
            return new LayoutBatch(suspended);
        }

        private static void suspend(Control control, List<Control> suspended, HashSet<Control> seen)
        {
            // SuspendLayout nests, so each control must be suspended once to match its single
            // resume; seen drops overlaps between roots.
            if (!seen.Add(control))
                return;

            control.SuspendLayout();
            suspended.Add(control);

            // Controls without children have no child layout to defer and are not suspended.
            foreach (Control child in control.Controls)
                if (child.Controls.Count > 0)
                    suspend(child, suspended, seen);
        }

        /// <summary>
        /// The tab page or editor page a control belongs to, or null if there
        /// is none.
        /// </summary>
        public static Control PageOf(Control control)
        {
            // Includes the control itself; reaching the top without a page yields null.
            while (control != null
                && !(control is TabPage) && !(control is IEditorPage))
            {
                control = control.Parent;
            }

            return control;
        }

        /// <summary>
        /// Gives the settings grids under <paramref name="page"/> a first
        /// column wide enough for their longest label, changing a column style
        /// only where it differs.
        /// </summary>
        public static void FitLabelColumn(Control page)
        {
            if (page == null)
                return;

            var rows = new List<TableLayoutPanel>();
            int widest = 0;
            // The widest label is shared by all grids on the page, so they all get the same first
            // column.
            collect(page, rows, ref widest);

            if (rows.Count == 0)
                return;

            // Client width less the edge on both sides: 600 at 96 DPI leaves 568.
            int client = page.ClientSize.Width - 2 * DpiUnits.Px(page, Edge);
            int label = EditorGeometry.LabelColumn(
                widest,
                client,
                DpiUnits.Px(page, LabelGap),
                DpiUnits.Px(page, MinimumLabel),
                MaximumLabelShare);

            foreach (TableLayoutPanel row in rows)
            {
                if (row.ColumnStyles.Count == 0)
                    continue;

                ColumnStyle style = row.ColumnStyles[0];

                // Compared as a whole number; an unchanged grid keeps its style.
                if (style.SizeType != SizeType.Absolute || (int)style.Width != label)
                    row.ColumnStyles[0] = new ColumnStyle(SizeType.Absolute, label);
            }
        }

        private static void collect(Control parent, List<TableLayoutPanel> rows, ref int widest)
        {
            // Recurses into the tables as well, so grids nested in grids are fitted too.
            foreach (Control child in parent.Controls)
            {
                if (child is InternalVerticalLayoutDynamicTable table)
                {
                    rows.Add(table);

                    foreach (Control cell in table.Controls)
                    {
                        // Only non-blank labels in the first column count, measured on one line
                        // without padding in the label's own font.
                        if (cell is Label label && table.GetColumn(label) == 0
                            && !string.IsNullOrWhiteSpace(label.Text))
                        {
                            int width = TextRenderer.MeasureText(
                                label.Text,
                                label.Font,
                                Size.Empty,
                                TextFormatFlags.SingleLine | TextFormatFlags.NoPadding).Width;

                            if (width > widest)
                                widest = width;
                        }
                    }
                }

                collect(child, rows, ref widest);
            }
        }

        /// <summary>
        /// Resumes the layout of its <see cref="Batch"/> on disposal.
        /// </summary>
        private sealed class LayoutBatch : IDisposable
        {
            private List<Control> m_suspended;

            public LayoutBatch(List<Control> suspended)
            {
                m_suspended = suspended;
            }

            public void Dispose()
            {
                if (m_suspended == null)
                    return;

                // Clearing the list makes a second Dispose do nothing, so the depth is lowered
                // only once. It is lowered before the resumes, so a layout they trigger may open a
                // new batch.
                List<Control> suspended = m_suspended;
                m_suspended = null;
                s_batchDepth--;

                // Innermost controls first.
                for (int i = suspended.Count - 1; i >= 0; i--)
                    if (!suspended[i].IsDisposed)
                        suspended[i].ResumeLayout(true);
            }
        }
    }

    /// <summary>
    /// A <see cref="ContextMenu"/> with an image list.
    /// </summary>
    public class IconContextMenu : ContextMenu
    {
        private ImageList imgList;

        /// <summary>
        /// The images of the menu items.
        /// </summary>
        public ImageList IconImageList
        {
            get { return imgList; }
            set { imgList = value; }
        }
    }

    /// <summary>
    /// A <see cref="MainMenu"/> with an image list.
    /// </summary>
    public class IconMainMenu : MainMenu
    {
        private ImageList imgList;

        /// <summary>
        /// The images of the menu items.
        /// </summary>
        public ImageList IconImageList
        {
            get { return imgList; }
            set { imgList = value; }
        }
    }

    /// <summary>
    /// The <see cref="TableLayoutPanel"/> of a vertical layout's dynamic rows.
    /// </summary>
    public class InternalVerticalLayoutDynamicTable : TableLayoutPanel
    {
        /// <inheritdoc/>
        public InternalVerticalLayoutDynamicTable()
        {
        }
    }

    /// <summary>
    /// A <see cref="LineGroupViewSpec"/>'s group box container.
    /// </summary>
    public class LineGroupExtendedGroupBox : ExtendedGroupBox
    {
        /// <inheritdoc/>
        public LineGroupExtendedGroupBox()
        {
        }
    }

    /// <summary>
    /// <see cref="Panel"/> for a group of lines.
    /// </summary>
    public class LineGroupPanel : Panel
    {
        /// <inheritdoc/>
        public LineGroupPanel()
        {
        }
    }

    /// <summary>
    /// The main grid layout table.
    /// </summary>
    public class MainGridLayoutTable : ExtendedTableLayoutPanel
    {
        /// <inheritdoc/>
        public MainGridLayoutTable()
        {
        }
    }
}

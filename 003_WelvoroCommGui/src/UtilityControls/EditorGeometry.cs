using System;
using System.Drawing;

namespace Welvoro.Comm.Gui.UtilityControls
{
    // Pure geometry for editor rows, kept free of WinForms controls.
    public static class EditorGeometry
    {
        // Lays out unit-suffixed number boxes: `count` boxes share `width` with `gap` between them.
        // When unit.Width > 0 the boxes end where the unit cell begins: the unit is right-aligned and
        // vertically centred in a cell of max(boxHeight, unit.Height). The last box absorbs the
        // integer-division remainder so boxes plus gaps end flush. Counts below 1 are treated as one.
        public static Rectangle[] NumberBoxes(int width, int count, int boxHeight, Size unit, int gap, out Rectangle unitBounds)
        {
            count = Math.Max(1, count);
            int cell = Math.Max(boxHeight, unit.Height);
            int available = width;
            unitBounds = Rectangle.Empty;
            if (unit.Width > 0)
            {
                // The unit sits at the right edge, vertically centred in the cell.
                unitBounds = new Rectangle(width - unit.Width, (cell - unit.Height) / 2, unit.Width, unit.Height);
                available = unitBounds.Left - gap;
            }
            // Width 200, 3 boxes, gap 4, unit 30 wide: the unit starts at 170, available is 166,
            // boxes are 52 wide at 0, 56 and 112, and the last widens to 54.
            int boxWidth = Math.Max(0, (available - (count - 1) * gap) / count);
            Rectangle[] bounds = new Rectangle[count];
            for (int i = 0; i < count; i++)
            {
                int left = i * (boxWidth + gap);
                int w = i == count - 1 ? Math.Max(0, available - left) : boxWidth;
                bounds[i] = new Rectangle(left, (cell - boxHeight) / 2, w, boxHeight);
            }
            return bounds;
        }

        // Width of a label column: what the widest label needs plus the gap, capped at maxShare of the
        // row. Never below minimum.
        public static int LabelColumn(int widestLabel, int rowWidth, int gap, int minimum, double maxShare)
        {
            // Row 400 at share 0.3 caps at 120; a 150px label plus an 8px gap gives 120. Minimum
            // beats the cap.
            int cap = Math.Max(minimum, (int)(rowWidth * maxShare));
            return Math.Max(minimum, Math.Min(widestLabel + gap, cap));
        }

        // Window height that fits the tallest content plus its pad in place of the current page
        // client height, clamped between minimum and maximum (minimum wins).
        public static int FittedHeight(int windowHeight, int pageClientHeight, int tallestContent, int pad, int minimum, int maximum)
        {
            // Window 500, page client 300, content 350, pad 20 gives 570.
            int fitted = windowHeight + tallestContent + pad - pageClientHeight;
            // If maximum is below minimum, minimum is used.
            return Math.Max(minimum, Math.Min(fitted, Math.Max(minimum, maximum)));
        }
    }
}

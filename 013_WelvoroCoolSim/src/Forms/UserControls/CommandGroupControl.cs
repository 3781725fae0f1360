/*
 * Builds a one-row strip of flat icon buttons and separators that sizes itself to what it holds.
 * Each item goes through addItem, which records it in m_items and adds it to Controls in the same
 * order. So an index passed to HideControl or ShowControl picks the item at that position among
 * everything added.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Welvoro.CoolSim.Forms.UserControls
{
    /// <summary>
    /// A small strip of command buttons shown over a tree node. Buttons and separators are counted
    /// together in the order added, and HideControl/ShowControl take that index.
    /// </summary>
    public class CommandGroupControl : FlowLayoutPanel
    {
        /// <summary>
        /// Every button and separator in the order added. The position here is the index the hide
        /// and show methods take, and it does not shift because this class never removes an item.
        /// </summary>
        private readonly List<Control> m_items = new List<Control>();

        public CommandGroupControl()
        {
            // GrowAndShrink with no wrapping keeps all items on one row and lets the strip shrink
            // back to just their width.
            AutoSize = true;
            AutoSizeMode = AutoSizeMode.GrowAndShrink;
            FlowDirection = FlowDirection.LeftToRight;
            WrapContents = false;
            BorderStyle = BorderStyle.FixedSingle;
            BackColor = SystemColors.Control;
            Padding = new Padding(1);
        }

        public void AddButton(string toolTip, Image image, EventHandler click)
        {
            Button button = new Button();
            button.Size = new Size(26, 26);
            button.Margin = new Padding(1);
            button.FlatStyle = FlatStyle.Flat;
            button.FlatAppearance.BorderSize = 0;
            if (image != null)
            {
                // The image is scaled into a new 20 by 20 bitmap so each icon fits inside the 26
                // by 26 button whatever its source size.
                button.Image = new Bitmap(image, new Size(20, 20));
            }
            else
            {
                // With no image, the button shows the first character of the tool tip text as its
                // label.
                button.Text = toolTip.Substring(0, 1);
            }
            new ToolTip().SetToolTip(button, toolTip);
            button.Click += click;
            addItem(button);
        }

        public void AddSeprator()
        {
            // A 2-pixel-wide sunken label acts as the separator and takes an index in m_items just
            // as a button does.
            addItem(new Label() { AutoSize = false, Size = new Size(2, 24), BorderStyle = BorderStyle.Fixed3D, Margin = new Padding(2, 1, 2, 1) });
        }

        public void HideControl(int index)
        {
            // Hidden items are left out of the flow layout, so the auto-sized strip closes the
            // gap. An index past the items added throws from the list.
            m_items[index].Visible = false;
        }

        public void ShowControl(int index)
        {
            m_items[index].Visible = true;
        }

        private void addItem(Control item)
        {
            m_items.Add(item);
            Controls.Add(item);
        }
    }
}

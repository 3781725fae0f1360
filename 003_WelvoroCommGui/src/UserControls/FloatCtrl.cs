using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Gui.UtilityControls;

namespace Welvoro.Comm.Gui.UserControls
{
    /// <summary>
    /// Editor of one or more floating point values (NumInputs boxes, each with an optional label)
    /// followed by a units combo. Values outside their range are shown tinted and are not taken.
    /// </summary>
    public class FloatCtrl : UserControl
    {
        private readonly FlowLayoutPanel m_row;
        private readonly UnitCtrl m_unitCtrl;
        private readonly List<TextBox> m_boxes = new List<TextBox>();
        private readonly List<Label> m_labels = new List<Label>();
        private List<double> m_values = new List<double>();
        private List<CBPair<double, double>> m_ranges = new List<CBPair<double, double>>();
        private List<string> m_labelTexts = new List<string>();
        private string m_formatString = "G6";
        private string m_formatStringSpecial = "G10";
        private bool m_showUnits = true;
        private bool m_updating;
        private bool m_showing;

        public event ValueChanged OnValueChanged;
        public event UnitsChanged OnUnitsChanged;
        public event SliderOpened OnSliderOpened;
        public event SliderClosed OnSliderClosed;

        public FloatCtrl()
        {
            m_row = new FlowLayoutPanel
            {
                AutoSize = true,
                AutoSizeMode = AutoSizeMode.GrowAndShrink,
                FlowDirection = FlowDirection.LeftToRight,
                WrapContents = false,
                Margin = new Padding(0),
                Padding = new Padding(0),
                Location = Point.Empty
            };
            m_unitCtrl = new UnitCtrl { Margin = new Padding(3, 0, 0, 0), Visible = false, AutoSize = false };
            m_unitCtrl.OnUnitsChanged += unitCtrl_OnUnitsChanged;
            m_unitCtrl.FittedWidthChanged += (o, e) => m_unitCtrl.Width = m_unitCtrl.FittedWidth;
            Controls.Add(m_row);
            m_row.Controls.Add(m_unitCtrl);
            NumInputs = 1;
            AutoSize = true;
            AutoSizeMode = AutoSizeMode.GrowAndShrink;
        }

        #region Properties

        /// <summary>Number of value boxes.</summary>
        [DefaultValue(1)]
        public int NumInputs
        {
            get { return m_boxes.Count; }
            set
            {
                int n = Math.Max(1, value);
                while (m_boxes.Count < n)
                {
                    Label label = new Label { AutoSize = true, Margin = new Padding(0, 4, 2, 0), Visible = false };
                    TextBox box = new TextBox { Width = 70, Margin = new Padding(0, 0, 3, 0), TextAlign = HorizontalAlignment.Right };
                    box.TextChanged += box_TextChanged;
                    box.Validating += box_Validating;
                    box.KeyDown += box_KeyDown;
                    m_labels.Add(label);
                    m_boxes.Add(box);
                    m_row.Controls.Add(label);
                    m_row.Controls.Add(box);
                    m_row.Controls.SetChildIndex(m_unitCtrl, m_row.Controls.Count - 1);
                }
                while (m_boxes.Count > n)
                {
                    int last = m_boxes.Count - 1;
                    m_row.Controls.Remove(m_boxes[last]);
                    m_row.Controls.Remove(m_labels[last]);
                    m_boxes[last].Dispose();
                    m_labels[last].Dispose();
                    m_boxes.RemoveAt(last);
                    m_labels.RemoveAt(last);
                }
                updateLabels();
                updateText();
            }
        }

        /// <summary>Labels shown before the boxes, one a box.</summary>
        public List<string> Labels
        {
            get { return m_labelTexts; }
            set
            {
                m_labelTexts = value ?? new List<string>();
                updateLabels();
            }
        }

        /// <summary>The values, in the displayed units; setting more values adds boxes.</summary>
        [Browsable(false)]
        public List<double> Values
        {
            get { return new List<double>(m_values); }
            set
            {
                m_values = value == null ? new List<double>() : new List<double>(value);
                if (m_values.Count > NumInputs)
                    NumInputs = m_values.Count;
                updateText();
            }
        }

        /// <summary>
        /// Allowed (minimum, maximum) of each value; the last one holds for the values after it, and
        /// a pair whose minimum is not below its maximum sets no limit.
        /// </summary>
        [Browsable(false)]
        public List<CBPair<double, double>> Ranges
        {
            get { return m_ranges; }
            set { m_ranges = value ?? new List<CBPair<double, double>>(); }
        }

        /// <summary>Format of the values shown.</summary>
        public string FormatString
        {
            get { return m_formatString; }
            set { m_formatString = value; updateText(); }
        }

        /// <summary>Format of values too large or too small for FormatString to show without an exponent.</summary>
        public string FormatStringSpecial
        {
            get { return m_formatStringSpecial; }
            set { m_formatStringSpecial = value; updateText(); }
        }

        public string Quantity
        {
            get { return m_unitCtrl.Quantity; }
            set
            {
                m_unitCtrl.Quantity = value;
                updateUnitsVisible();
            }
        }

        public string Units
        {
            get { return m_unitCtrl.Units; }
            set
            {
                m_updating = true;
                try { m_unitCtrl.Units = value; }
                finally { m_updating = false; }
                m_previousUnits = m_unitCtrl.Units;
            }
        }

        public List<string> AcceptableUnits
        {
            get { return m_unitCtrl.AcceptableUnits; }
            set { m_unitCtrl.AcceptableUnits = value; }
        }

        public bool ShowUnits
        {
            get { return m_showUnits; }
            set { m_showUnits = value; updateUnitsVisible(); }
        }

        /// <summary>Converts as a difference (no offset), e.g. a temperature rise.</summary>
        public bool CalculateWithoutOffset { get; set; }

        /// <summary>When set, a change of units converts the values shown into the new units.</summary>
        public bool ConvertOnUnitsChange { get; set; } = true;

        #endregion

        private string m_previousUnits = string.Empty;

        private void updateUnitsVisible()
        {
            m_unitCtrl.Visible = m_showUnits && !string.IsNullOrEmpty(m_unitCtrl.Quantity);
            if (m_unitCtrl.Visible)
                m_unitCtrl.Width = m_unitCtrl.FittedWidth;
        }

        private void updateLabels()
        {
            for (int i = 0; i < m_labels.Count; i++)
            {
                string text = i < m_labelTexts.Count ? m_labelTexts[i] : null;
                m_labels[i].Text = text ?? string.Empty;
                m_labels[i].Visible = !string.IsNullOrEmpty(text);
            }
        }

        private string format(double value)
        {
            NumberFormatInfo nfi = Config.Instance.NumberProvider;
            string text = value.ToString(m_formatString, nfi);
            if (text.IndexOfAny(new[] { 'e', 'E' }) >= 0)
                return value.ToString(m_formatStringSpecial, nfi);
            return text;
        }

        private void updateText(bool keepTyped = true)
        {
            m_showing = true;
            try
            {
                for (int i = 0; i < m_boxes.Count; i++)
                {
                    // The box being typed in keeps its text: the editor's refresh after each key
                    // would put the caret in front of it. Leaving the box shows the value's format.
                    if (keepTyped && m_boxes[i].Focused)
                        continue;
                    m_boxes[i].Text = i < m_values.Count ? format(m_values[i]) : string.Empty;
                    m_boxes[i].BackColor = SystemColors.Window;
                }
            }
            finally
            {
                m_showing = false;
            }
        }

        private bool inRange(int index, double value)
        {
            if (m_ranges.Count == 0)
                return true;
            CBPair<double, double> range = m_ranges[Math.Min(index, m_ranges.Count - 1)];
            // A range whose minimum is not below its maximum (an atom without limits gives 0..0)
            // sets no limit.
            if (range.First >= range.Second)
                return true;
            return value >= range.First && value <= range.Second;
        }

        /// <summary>
        /// Takes the text of a box; returns false when it is no number in range. While typing the
        /// text is kept as typed, when leaving the box it is shown in the value's format.
        /// </summary>
        private bool commit(TextBox box, bool reformat)
        {
            int index = m_boxes.IndexOf(box);
            double value;
            if (!double.TryParse(box.Text, NumberStyles.Float, Config.Instance.NumberProvider, out value) || !inRange(index, value))
            {
                box.BackColor = DaylightTheme.InvalidTint;
                return false;
            }
            box.BackColor = SystemColors.Window;
            while (m_values.Count <= index)
                m_values.Add(0.0);
            // A box still showing its value as formatted (rounded) is no change of it.
            if (m_values[index] != value && box.Text != format(m_values[index]))
            {
                m_values[index] = value;
                OnValueChanged?.Invoke();
            }
            if (reformat)
            {
                m_showing = true;
                box.Text = format(value);
                m_showing = false;
            }
            return true;
        }

        private void box_TextChanged(object sender, EventArgs e)
        {
            if (!m_showing)
                commit((TextBox)sender, false);
        }

        private void box_Validating(object sender, CancelEventArgs e)
        {
            commit((TextBox)sender, true);
        }

        private void box_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Enter)
            {
                commit((TextBox)sender, true);
                e.SuppressKeyPress = true;
            }
            else if (e.KeyCode == Keys.Escape)
            {
                updateText(false);
                e.SuppressKeyPress = true;
            }
        }

        private void unitCtrl_OnUnitsChanged()
        {
            if (m_updating)
                return;
            string newUnits = m_unitCtrl.Units;
            if (ConvertOnUnitsChange && !string.IsNullOrEmpty(m_previousUnits) && m_previousUnits != newUnits)
            {
                for (int i = 0; i < m_values.Count; i++)
                    m_values[i] = UnitsManager.Instance.ConvertDouble(m_values[i], Quantity, m_previousUnits, newUnits, CalculateWithoutOffset);
                updateText();
            }
            m_previousUnits = newUnits;
            OnUnitsChanged?.Invoke();
        }
    }
}

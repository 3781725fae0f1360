using System;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using Welvoro.Comm.Context;
using Welvoro.Comm.Singletons;
using Welvoro.CoolSim.Singletons;

namespace Welvoro.CoolSim.Forms.UserControls
{
    /// <summary>
    /// A label, a number and its unit. Value is in the quantity's base units; the box shows it in
    /// PreferedUnit, or else in the application's preferred unit for the quantity (LoadFull).
    /// A length in "U" counts rack units. TextChanged is raised with the new value each time the
    /// user types a number; a text that is no number is refused when the box is left.
    /// </summary>
    public class FloatUnitControl : UserControl
    {
        public delegate void ValueChangedHandler(double value);

        public new event ValueChangedHandler TextChanged;

        private Label nameLabel;
        private TextBox valueTextBox;
        private Label unitLabel;
        private double m_value;
        private bool m_loading;

        public FloatUnitControl()
        {
            nameLabel = new Label() { AutoSize = false, Location = new Point(0, 4), Size = new Size(150, 20) };
            valueTextBox = new TextBox() { Location = new Point(155, 1), Size = new Size(140, 20) };
            unitLabel = new Label() { AutoSize = false, Location = new Point(300, 4), Size = new Size(90, 20) };
            valueTextBox.TextChanged += new EventHandler(valueTextBox_TextChanged);
            valueTextBox.Validating += new CancelEventHandler(valueTextBox_Validating);
            Controls.Add(nameLabel);
            Controls.Add(valueTextBox);
            Controls.Add(unitLabel);
        }

        public string Label
        {
            get { return nameLabel.Text; }
            set { nameLabel.Text = value; }
        }

        public QuantityEnum Quantity { get; set; }

        /// <summary>
        /// The unit the value is shown in; null for the application's preferred unit.
        /// </summary>
        public string PreferedUnit { get; set; }

        /// <summary>
        /// The unit shown beside the value.
        /// </summary>
        public string UnitBoxunit
        {
            get { return unitLabel.Text; }
            set { unitLabel.Text = value; }
        }

        /// <summary>
        /// The value in base units.
        /// </summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public double Value
        {
            get { return m_value; }
            set
            {
                m_value = value;
                showValue();
            }
        }

        /// <summary>
        /// Shows value (in base units) in the unit the control is set to, or the application's
        /// preferred unit for its quantity.
        /// </summary>
        public void LoadFull(double value, ICommContext context)
        {
            string unit = PreferedUnit;
            if (string.IsNullOrEmpty(unit) && context != null && context.CurrentMainApplication != null)
            {
                unit = context.CurrentMainApplication.GetPreferredUnitsForQuantity(Quantity.ToString(), context);
            }
            UnitBoxunit = string.IsNullOrEmpty(unit) ? UnitsManager.Instance.GetQuantityBaseUnits(Quantity.ToString()) : unit;
            Value = value;
        }

        private string baseUnit()
        {
            return UnitsManager.Instance.GetQuantityBaseUnits(Quantity.ToString());
        }

        /// <summary>
        /// A length in "U" counts rack units (CoolSimConstants.UHeight each).
        /// </summary>
        private bool inRackUnits => Quantity == QuantityEnum.Length && UnitBoxunit == "U";

        private void showValue()
        {
            double shown = m_value;
            if (inRackUnits)
            {
                shown = m_value / CoolSimConstants.Instance.UHeight.Value;
            }
            else if (!string.IsNullOrEmpty(UnitBoxunit) && UnitBoxunit != baseUnit())
            {
                shown = UnitsManager.Instance.ConvertDouble(m_value, Quantity.ToString(), baseUnit(), UnitBoxunit);
            }
            m_loading = true;
            valueTextBox.Text = Math.Round(shown, 3).ToString(CultureInfo.CurrentCulture);
            m_loading = false;
        }

        private bool readValue(out double value)
        {
            double shown;
            value = m_value;
            if (!double.TryParse(valueTextBox.Text, NumberStyles.Float, CultureInfo.CurrentCulture, out shown))
            {
                return false;
            }
            value = shown;
            if (inRackUnits)
            {
                value = shown * CoolSimConstants.Instance.UHeight.Value;
            }
            else if (!string.IsNullOrEmpty(UnitBoxunit) && UnitBoxunit != baseUnit())
            {
                value = UnitsManager.Instance.ConvertDouble(shown, Quantity.ToString(), UnitBoxunit, baseUnit());
            }
            return true;
        }

        private void valueTextBox_TextChanged(object sender, EventArgs e)
        {
            double value;
            if (m_loading || !readValue(out value))
            {
                return;
            }
            m_value = value;
            if (TextChanged != null)
            {
                TextChanged(value);
            }
        }

        private void valueTextBox_Validating(object sender, CancelEventArgs e)
        {
            double value;
            if (!readValue(out value))
            {
                MessageBox.Show(FindForm(), Label + ": please enter a number.", Label, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                e.Cancel = true;
            }
        }
    }
}

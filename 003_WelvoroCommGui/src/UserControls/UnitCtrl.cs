/*
 * A drop-down of units for a named quantity. Setting Quantity fills the combo from UnitsManager,
 * narrowed to AcceptableUnits when that list is non-empty, and selects the stored or first unit. A
 * selection, whether by the user or from code, updates the stored units and raises OnUnitsChanged.
 * FittedWidthChanged tells listeners to re-read FittedWidth after the items or the font change.
 */
using System;
using System.Windows.Forms;
using System.Collections.Generic;
using System.ComponentModel;


namespace Welvoro.Comm.Gui.UserControls
{
  public partial class UnitCtrl : UserControl
  {

    private string m_quantity;
    private string m_units;
    private List<string> m_acceptableUnits;

    public override string Text
    {
      // Text reads and writes Units, so it gets the same validation.
      get { return Units; }
      set { Units = value; }
    }


    public bool IsConvertPressed { get { return false; } }

    #region properties

    [Category("UnitCtrl"),
    Description("The quantity of the combo.")]
    public string Quantity
    {
      get { return m_quantity; }
      set
      {
        if (string.IsNullOrEmpty(value))
        {
          m_quantity = string.Empty;
          m_units = string.Empty;
          m_unitsCombo.Items.Clear();
        }
        else
        {
          // set units always refreshes the units ctrl, if the previous units
          // is also compatible with the new quantity. For example setting a ft units
          // to length instead of area makes sense, and you want the units ctrl to reflect that.
          if (m_quantity == value && m_unitsCombo.Items.Count == m_acceptableUnits.Count)
          {
            return;
          }

          m_quantity = value;

          if (m_unitsCombo.Items.Count > 0)
          {
            m_unitsCombo.Items.Clear();
          }

          List<string> units = Comm.Singletons.UnitsManager.Instance.GetUnits(m_quantity);
          List<string> filterted = new List<string>();

          // An empty AcceptableUnits list means no filtering; otherwise UnitsManager's order is
          // kept.
          if (m_acceptableUnits.Count > 0)
          {
            foreach (string u in units)
            {
              if (m_acceptableUnits.Contains(u))
              {
                filterted.Add(u);
              }
            }
            units = filterted;
          }

          m_unitsCombo.Items.AddRange(units.ToArray());
          // With no stored unit the first listed one is chosen; a stored unit missing from the new
          // list is not selected.
          if (string.IsNullOrEmpty(m_units) && units.Count > 0)
          {
            m_units = units[0];
          }
          if (units.Contains(m_units))
          {
            m_unitsCombo.SelectedIndex = m_unitsCombo.FindStringExact(m_units);
          }
        }
        // The quanity changed so the control size may have changed.
        FittedWidthChanged?.Invoke(this, EventArgs.Empty);
      }
    }

    [Category("General"),
    Description("The units associated with this double's quantity.")]
    public List<string> AcceptableUnits
    {
      get { return m_acceptableUnits; }
      set { m_acceptableUnits = value; }
    }


    [Category("UnitCtrl"),
    Description("The units of the combo.")]
    public string Units
    {
      get { return m_units; }
      set
      {
        if (string.IsNullOrEmpty(m_quantity))
        {
          m_units = string.Empty;
          m_unitsCombo.Items.Clear();
          return;
        }

        // Only units UnitsManager lists are accepted, and other values are ignored. A known unit
        // that AcceptableUnits filtered out is not in the combo, so FindStringExact returns -1 and
        // the selection is cleared.
        if (Comm.Singletons.UnitsManager.Instance.GetUnits(m_quantity).Contains(value))
        {
          m_units = value;
          m_unitsCombo.SelectedIndex = m_unitsCombo.FindStringExact(m_units);
        }
      }
    }

    #endregion

    #region events

    public event UnitsChanged OnUnitsChanged;

    #endregion

    #region public methods

    internal int LineHeight
    {
      get
      {
        return m_unitsCombo.PreferredHeight;
      }
    }

    internal event EventHandler FittedWidthChanged;

    internal int FittedWidth
    {
      get
      {
        int comboWidth = 0;
        foreach (object o in m_unitsCombo.Items)
        {
          comboWidth = Math.Max(comboWidth, TextRenderer.MeasureText(o.ToString(), this.m_unitsCombo.Font).Width);
        }
        // The widest item text plus the scroll-bar width plus 8 converted by DpiUnits.Px; an empty
        // combo gives only the last two.
        return comboWidth + SystemInformation.VerticalScrollBarWidth + DpiUnits.Px(this, 8); // combo borders
      }
    }

    #endregion

    #region constructor

    public UnitCtrl()
      : base()
    {
      // Fields are set before InitializeComponent so the quantity, units and acceptable list start
      // non-null.
      m_quantity = string.Empty;
      m_units = string.Empty;
      m_acceptableUnits = new List<string>();
      InitializeComponent();

      m_unitsCombo.FontChanged +=
       (o, e) =>
       {
         this.FittedWidthChanged?.Invoke(this, EventArgs.Empty);
       };
    }

    #endregion

    private void comboBox1_SelectedValueChanged(object sender, EventArgs e)
    {
      // Also runs when the Quantity or Units setters change the selection, so OnUnitsChanged can
      // fire from code.
      m_units = (string)m_unitsCombo.SelectedItem;
      OnUnitsChanged?.Invoke();
    }

    private void m_unitsCombo_SelectedIndexChanged(object sender, EventArgs e)
    {
    }
  }
}

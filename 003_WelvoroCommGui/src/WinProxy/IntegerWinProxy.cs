/*
 * Wraps an ExtendedNumericUpDown as an integer input with a settable range. Every value write goes
 * through updateRangeHandling, which either clamps the value to the range or, when the spec's
 * AllowOutOfRange flag is set, lets it through and tints the box with the invalid colour. The
 * box's own Minimum and Maximum equal the desired range only when out-of-range values are
 * disallowed; otherwise they stay at the Int16 limits while the desired range is tracked
 * separately. Value changes from the box are forwarded to the view spec with events detached
 * during the notification.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Gui.Utils;
using System.ComponentModel;
using Welvoro.Comm.Gui.Extensions;
using System.Globalization;

namespace Welvoro.Comm.Gui.WinProxy
{
	public class IntegerWinProxy : WinFormsProxy, IValue<int>, IValueRange<int>
	{
    ExtendedNumericUpDown m_nupdwn;
    /// <summary>
    /// Last requested value that was replaced by a bound; it is -1 until that happens.
    /// </summary>
    int m_lastOutOfRange;

    bool m_isIntAttached;

    bool m_intKeyDown;

    /// <summary>
    /// Last in-range value the box held just before an out-of-range write was accepted.
    /// </summary>
    decimal m_lastGoodValue;

    /// <summary>
    /// Background colour to restore once the value is back in range. It is captured only while the
    /// box isn't already tinted, so repeated bad values keep the real original.
    /// </summary>
    Color m_originalColor;

    /// <summary>
    /// Desired range, which may be narrower than the box's Minimum and Maximum; it starts at the
    /// Int16 limits.
    /// </summary>
    int m_desiredMax = Int16.MaxValue;
    int m_desiredMin = Int16.MinValue;

    [Category("DEBUG"), Description("Debugging information.")]
    public bool IsIntAttached
    {
      get { return m_isIntAttached; }
    }

    public IntegerWinProxy()
      : base()
    {
      m_lastOutOfRange = -1;
    }

    public override bool CanHaveLabel
    {
      get { return true; }
    }
    public override bool HasVisible
    {
      get { return true; }
    }
    public override bool HasEnabled
    {
      get { return true; }
    }
    public override bool HasExpanded
    {
      get { return false; }
    }
    public override bool HasChecked
    {
      get { return false; }
    }
    public override bool HasSelected
    {
      get { return false; }
    }
    public override bool HasTextFont
    {
      get { return true; }
    }
    public override bool HasTextColor
    {
      get { return true; }
    }
    public override bool HasKeyStrokeEvents
    {
      get { return false; }
    }


    protected override void constructControls()
    {
      base.constructControls();

      m_nupdwn = new ExtendedNumericUpDown();
      m_suspendId = ControlUtilities.MonitoredSuspendLayout(m_nupdwn);

      m_control = m_nupdwn;

    }

    public virtual int Value
    {
      get { return (int) m_nupdwn.Value; }
      set
      {
        bool allowBadValues = ((IntegerViewSpec) ViewSpec).AllowOutOfRange;
        ExtendedNumericUpDown nupdwn = m_nupdwn;

        // The range logic both validates and stores the value; passing setValue as true makes it
        // write to the box.
        updateRangeHandling(value, true);
      }
    }

    public object RawValue
    {
      get { return Value; }
      set
      {
        if (value is int)
        {
          Value = (int) value;
        }
      }
    }

    public string StringValue
    {
      // Formats with no decimals using the configured number provider. The setter parses with the
      // same provider and throws FormatException on text that isn't an integer.
      get { return Value.ToString("0", Comm.Singletons.Config.Instance.NumberProvider); }
      set
      {
        NumberFormatInfo nfi = Comm.Singletons.Config.Instance.NumberProvider;
        Value = int.Parse(value, nfi);
      }
    }

    public virtual CBPair<int, int> Range
    {
      get { return new CBPair<int, int>(m_desiredMin, m_desiredMax); }
      set
      {
        bool allowBadValues = ((IntegerViewSpec) ViewSpec).AllowOutOfRange;
        NumericUpDown nupdwn = m_nupdwn;
        // With AllowOutOfRange the box keeps the wide Int16 bounds, so bad values can be entered
        // and shown tinted; otherwise the box itself enforces the new range.
        if (allowBadValues)
        {
          nupdwn.Minimum = Int16.MinValue;
          nupdwn.Maximum = Int16.MaxValue;
        }
        else
        {
          nupdwn.Minimum = value.First;
          nupdwn.Maximum = value.Second;
        }

        // The desired range is stored in both cases, for updateRangeHandling to compare against.
        m_desiredMin = value.First;
        m_desiredMax = value.Second;
      }
    }

    [Browsable(false)]
    public CBPair<object, object> RawRange
    {
      get { return new CBPair<object, object>(Range.First, Range.Second); }
      set { Range = new CBPair<int, int>((int) value.First, (int) value.Second); }
    }

    [Browsable(false)]
    public CBPair<string, string> StringRange
    {
      get { return new CBPair<string, string>(Range.First.ToString(), Range.Second.ToString()); }
      set { Range = new CBPair<int, int>(int.Parse(value.First), int.Parse(value.Second)); }
    }

    public int RangeMinimum
    {
      get { return Range.First; }
      // Keeps the current maximum and goes through the Range setter, so the box bounds are updated
      // too.
      set { Range = new CBPair<int, int>(value, Range.Second); }
    }

    public int RangeMaximum
    {
      get { return Range.Second; }
      set { Range = new CBPair<int, int>(Range.First, value); }
    }

    public object RawMinimum
    {
      get { return RangeMinimum; }
      set { RangeMinimum = (int) value; }
    }

    public object RawMaximum
    {
      get { return RangeMaximum; }
      set { RangeMaximum = (int) value; }
    }

    public string MinimumAsString
    {
      get { return StringRange.First; }
      // Round-trips through StringRange, so the text must parse as an integer.
      set { StringRange = new CBPair<string, string>(value, StringRange.Second); }
    }

    public string MaximumAsString
    {
      get { return StringRange.Second; }
      set { StringRange = new CBPair<string, string>(StringRange.First, value); }
    }

    private void m_nupdwn_OnIntValueChanged(NumericUpDown box)
    {
      onIntValueChanged();
    }

    protected override void initializeControls()
    {
      m_nupdwn.Minimum = Int16.MinValue;
      m_nupdwn.Maximum = Int16.MaxValue;
    }
    public override void AttachEvents(ControlProxyMethods attacher)
    {
      base.AttachEvents(attacher);
      // The m_isIntAttached guard stops a second attach from subscribing the handler twice.
      if (CanAttach() && (!m_isIntAttached))
      {
        m_isIntAttached = true;
        m_isActive = true;
        m_nupdwn.OnIntValueChanged += m_nupdwn_OnIntValueChanged;
      }
    }

    void m_nupdwn_KeyDown(object sender, KeyEventArgs e)
    {
      m_intKeyDown = true;
    }

    public override void DetachEvents(ControlProxyMethods detacher)
    {
      base.DetachEvents(detacher);
      if (CanDetach() && m_isIntAttached)
      {
        m_isIntAttached = false;
        m_isActive = false;
        m_nupdwn.OnIntValueChanged -= m_nupdwn_OnIntValueChanged;
      }
    }

    public override void DoLayout()
    {
      base.DoLayout();

      if (m_nupdwn != null)
      {
        ControlUtilities.MonitoredResumeLayout(m_nupdwn, m_suspendId);
      }
    }

    void m_nupdwn_KeyUp(object sender, KeyEventArgs e)
    {
      IntegerViewSpec evs = (IntegerViewSpec) ViewSpec;
      NumericUpDown nupdwn = (NumericUpDown) m_control;
      m_intKeyDown = false;
    }

    void nupdwn_ValueChanged(object sender, System.EventArgs e)
    {
      // Changes made while a key is held down are not forwarded; KeyDown sets the flag and KeyUp
      // clears it.
      if (!m_intKeyDown)
      {
        onIntValueChanged();
      }
    }
    
    protected void onIntValueChanged()
    {
      IntegerViewSpec evs = (IntegerViewSpec) ViewSpec;
      NumericUpDown nupdwn = (NumericUpDown) m_control;
      // The value-changed handler is unsubscribed while listeners react, so a value they set
      // doesn't re-enter this method.
      DetachEvents(ControlProxyMethods.Xtra4);
      ((IValueSpec) ViewSpec).FireValueChanged(true);
      AttachEvents(ControlProxyMethods.Xtra4);
    }

    public override void Refresh()
    {
      base.Refresh();
    }

    protected void updateRangeHandling(int val, bool setValue)
    {
      DetachEvents(ControlProxyMethods.Xtra1);
      bool allowBadValues = ((IntegerViewSpec) ViewSpec).AllowOutOfRange;
      ExtendedNumericUpDown nupdwn = (ExtendedNumericUpDown) m_control;

      // Example with range 0..100 and AllowOutOfRange set: the box bounds are the Int16 limits, so
      // 150 enters this branch. It records the current value if that lies in 0..100, shows 150 and
      // tints the background.
      if (val > m_desiredMax && val < nupdwn.Maximum)
      {
        if (allowBadValues)
        {
          if (setValue)
          {
            if (nupdwn.Value >= m_desiredMin && nupdwn.Value <= m_desiredMax)
            {
              m_lastGoodValue = nupdwn.Value;
            }
            nupdwn.Value = Math.Min(val, nupdwn.Maximum);
          }
          if (nupdwn.BackColor != DaylightTheme.InvalidTint)
          {
            m_originalColor = nupdwn.BackColor;
          }
          nupdwn.BackColor = DaylightTheme.InvalidTint;
        }
        else
        {
          if (setValue)
          {
            nupdwn.Value = nupdwn.Maximum;
          }
          // The requested value is remembered while the box shows the bound.
          m_lastOutOfRange = val;
        }
      }
      else if (val < m_desiredMin)
      {
        if (allowBadValues)
        {
          if (setValue)
          {
            if (nupdwn.Value >= m_desiredMin && nupdwn.Value <= m_desiredMax)
            {
              m_lastGoodValue = nupdwn.Value;
            }
            nupdwn.Value = Math.Max(val, nupdwn.Minimum);
          }
          if (nupdwn.BackColor != DaylightTheme.InvalidTint)
          {
            m_originalColor = nupdwn.BackColor;
          }
          nupdwn.BackColor = DaylightTheme.InvalidTint;
        }
        else
        {
          if (setValue)
          {
            nupdwn.Value = nupdwn.Minimum;
          }
          m_lastOutOfRange = val;
        }
      }
      else
      {
        // A value back in range restores the saved colour, then is clamped to the box's own bounds
        // before it is set.
        if (nupdwn.BackColor == DaylightTheme.InvalidTint)
        {
          nupdwn.BackColor = m_originalColor;
        }
        if (setValue)
        {
          nupdwn.Value = Math.Max(Math.Min(val, nupdwn.Maximum), nupdwn.Minimum);
        }
      }

      AttachEvents(ControlProxyMethods.Xtra1);
    }
	}
}

/*
 * A ScrollBar that maps a double range onto a fixed integer track from c_intMinimum to
 * c_intMaximum. User scrolling converts the track position back into CurrentValue through
 * NumericUtilities.Interpolate and raises OnSliderValueChanged. Setting any of the three double
 * properties, or calling InitializeSlider, runs the reverse mapping in UpdateSliderPosition.
 */
namespace Welvoro.Comm.Gui.UtilityControls {
  using Welvoro.Comm.Utils;
  using System.Drawing;
  using System.Windows.Forms;

  public class ExtendedSlider : ScrollBar {
    #region Private data members
    private double m_fltMinimum;

    private double m_fltMaximum;

    private double m_fltCurrent;

    private int m_intCurrent;
    #endregion

    #region Public constants
    public const int c_intMaximum = 1000;

    public const int c_intMinimum = 0;
    #endregion

    #region Public Properties
    public double MinimumValue {
      get {
        return m_fltMinimum;
      }
      set {
        m_fltMinimum = value;
        this.UpdateSliderPosition();
      }
    }

    public double MaximumValue {
      get {
        return m_fltMaximum;
      }
      set {
        m_fltMaximum = value;
        this.UpdateSliderPosition();
      }
    }

    public double CurrentValue {
      get {
        return m_fltCurrent;
      }
      set {
        m_fltCurrent = value;
        this.UpdateSliderPosition();
      }
    }
    #endregion

    #region Public events
    public event SliderValueChanged OnSliderValueChanged;
    #endregion

    #region Public methods
    public ExtendedSlider() {
      m_fltMinimum = 0.0;
      m_fltMaximum = 0.0;
      m_fltCurrent = 0.0;
      m_intCurrent = 0;
      Size = new Size(100, 15);
      this.Top = 0;
      this.Left = 0;
      this.Padding = new Padding(0);
      Minimum = c_intMinimum;
      // ScrollBar lets a user reach only Maximum - LargeChange + 1, so adding LargeChange - 1
      // makes exactly 1000 reachable; the sum uses LargeChange as it stands now and is not
      // recomputed if LargeChange changes later.
      Maximum = c_intMaximum + LargeChange - 1;

      this.Scroll += ExtendedSlider_Scroll;
    }

    private void ExtendedSlider_Scroll(object sender, ScrollEventArgs e) {
      m_intCurrent = e.NewValue;
      // Writes the field directly instead of through CurrentValue, so the user's position is not
      // re-snapped by UpdateSliderPosition.
      m_fltCurrent = NumericUtilities.Interpolate(m_intCurrent, c_intMinimum, c_intMaximum, MinimumValue, MaximumValue);
      if (OnSliderValueChanged != null) {
        OnSliderValueChanged.Invoke();
      }
    }

    /// <summary>
    /// Sets all three values before a single reposition, whereas the property setters each
    /// reposition against a partly updated range.
    /// </summary>
    public void InitializeSlider(double minimum, double maximum, double current) {
      m_fltMinimum = minimum;
      m_fltMaximum = maximum;
      m_fltCurrent = current;

      UpdateSliderPosition();
    }

    public void UpdateSliderPosition() {
      // The handler is detached for the whole update and reattached at the end, so
      // ExtendedSlider_Scroll cannot run in between.
      this.Scroll -= ExtendedSlider_Scroll;

      // Values outside the range pin to the track ends: with range 10..20, a current value of 25
      // puts the track at 1000 and 5 puts it at 0.
      if (this.CurrentValue < MinimumValue) {
        m_intCurrent = c_intMinimum;
      } else if (this.CurrentValue > MaximumValue) {
        m_intCurrent = c_intMaximum;
      } else {
        // The cast truncates any fractional track position toward zero.
        m_intCurrent = (int)
            NumericUtilities.Interpolate(CurrentValue, MinimumValue, MaximumValue, c_intMinimum, c_intMaximum);
      }

      this.Value = m_intCurrent;

      this.Scroll += ExtendedSlider_Scroll;
    }
    #endregion
  }
}

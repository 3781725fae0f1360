/*
 * A NumericUpDown that holds back value-change notifications until the user pauses. Each key press
 * or up/down click calls enableTimer, which sets m_keysPressed and restarts a one-shot 1200 ms
 * timer; when it fires, delayTimer_Elapsed marshals onto the UI thread with Invoke and DelayOver
 * raises OnIntValueChanged once. Leaving the control or pressing Return commits at once through
 * commitPending, but only if input is pending. updateValues lets subclasses set a value together
 * with its range, optionally showing an out-of-range value tinted instead of clamping it.
 */
namespace Welvoro.Comm.Gui.UtilityControls {
  using Welvoro.Comm.Utils;
  using System;
  using System.Drawing;
  using System.Linq;
  using System.Timers;
  using System.Windows.Forms;

  public class ExtendedNumericUpDown : NumericUpDown {
    #region Private data members
    private ErrorProvider m_error;

    private TextValidationMode m_validationMode;

    /// <summary>
    /// With no SynchronizingObject set, System.Timers.Timer raises Elapsed on a thread-pool thread,
    /// which is why the handler goes through Invoke.
    /// </summary>
    private System.Timers.Timer m_delayTimer;

    private bool m_timerElapsed;

    private bool m_keysPressed;

    private Color m_originalBackColor;

    private bool m_processingDelayOver;

    private int m_lastGoodValue;
    #endregion

    #region Public Properties
    public TextValidationMode ValidationMode {
      get {
        return m_validationMode;
      }

      set {
        m_validationMode = value;
      }
    }

    #endregion

    #region Public events
    public event EnterIntEditor OnEnterEditor;

    public event LeaveIntEditor OnLeaveEditor;

    public event IntValueChanged OnIntValueChanged;
    #endregion

    #region Public methods
    public ExtendedNumericUpDown() {
      this.m_error = new ErrorProvider();
      // With this default, performValidationFailure does nothing until a caller picks another
      // mode.
      this.m_validationMode = TextValidationMode.DisallowInput;
      this.m_delayTimer = new System.Timers.Timer();
      this.m_delayTimer.Enabled = false;
      // One-shot: the timer fires once per burst of input rather than repeatedly.
      this.m_delayTimer.AutoReset = false;
      this.m_delayTimer.Interval = 1200;
      this.m_delayTimer.Elapsed += delayTimer_Elapsed;
      // KeyDown, as Mono's box raises no KeyUp for the keys typed into it.
      this.KeyDown += ExtendedNumericUpDown_KeyDown;
    }

    private void ExtendedNumericUpDown_KeyDown(object sender, KeyEventArgs e) {
      this.enableTimer();
    }

    public void ForceValidationFail() {
      this.performValidationFailure();
    }

    public virtual void Undo() { }

    protected virtual void performValidationFailure() {
      // Only AllowInputButHighlight changes anything, by tinting the background; DisallowInput and
      // any other mode leave the control as it is.
      if (this.ValidationMode != TextValidationMode.DisallowInput) {
        if (this.ValidationMode == TextValidationMode.AllowInputButHighlight) {
          this.BackColor = DaylightTheme.InvalidTint;
        }
      }
    }

    public override void UpButton() {
      base.UpButton();
      this.enableTimer();
    }

    public override void DownButton() {
      base.DownButton();
      this.enableTimer();
    }

    private void enableTimer() {
      this.m_keysPressed = true;
      // Turning Enabled off and on restarts the countdown, so the delay runs from the last input:
      // three presses 500 ms apart give one notification, 1200 ms after the third.
      if (!this.m_delayTimer.Enabled) {
        this.m_delayTimer.Enabled = true;
      } else {
        this.m_delayTimer.Enabled = false;
        this.m_delayTimer.Enabled = true;
      }
    }

    public void DelayOver() {
      // Reentrancy guard: a nested DelayOver started from an OnIntValueChanged handler returns at
      // once instead of raising a second notification.
      if (!this.m_processingDelayOver) {
        this.m_processingDelayOver = true;
        // Stops the timer and clears the pending flags before notifying, so a commit from Leave or
        // Return cancels the countdown that was running.
        this.m_delayTimer.Enabled = false;
        this.m_timerElapsed = false;
        this.m_keysPressed = false;
        this.ResetBackColor();
        this.OnIntValueChanged?.Invoke(this);
        this.m_processingDelayOver = false;
      }
    }

    /// <summary>
    /// Does nothing when no input is pending, so leaving the control without typing raises no
    /// event.
    /// </summary>
    private void commitPending() {
      if (this.m_keysPressed) {
        this.DelayOver();
      }
    }

    protected override void OnLeave(EventArgs e) {
      this.commitPending();
      base.OnLeave(e);
    }

    protected override bool ProcessDialogKey(Keys keyData) {
      // Masking with KeyCode strips modifiers, so Shift+Return or Ctrl+Return also commits.
      if ((keyData & Keys.KeyCode) == Keys.Return) {
        commitPending();
      }
      return base.ProcessDialogKey(keyData);
    }

    private void delayTimer_Elapsed(object sender, EventArgs e) {
      // Invoke blocks the timer thread until DelayOver has run on the UI thread and needs the
      // control's window handle to exist.
      this.Invoke(new DelayOverHandler(DelayOver));
    }


    protected void updateValues(int val, bool allowOutOfRange, int minValue, int maxValue) {
      if (allowOutOfRange) {
        // Out-of-range case: widening to the full int range lets Value hold val unclamped, so val
        // 150 with maxValue 100 shows 150 tinted, and m_lastGoodValue keeps its previous value.
        if (val > maxValue || val < minValue) {
          this.Maximum = int.MaxValue;
          this.Minimum = int.MinValue;
          this.Value = Math.Min(this.Maximum, Math.Max(this.Minimum, val));
          this.BackColor = DaylightTheme.InvalidTint;
          return;
        }
      }
      // In-range path, or out-of-range with allowOutOfRange false: the value is clamped, so val
      // 150 with range 0..100 gives Value 100, and the tint is cleared.
      this.Maximum = maxValue;
      this.Minimum = minValue;
      this.Value = Math.Min(this.Maximum, Math.Max(this.Minimum, val));
      this.m_lastGoodValue = val;
      ResetBackColor();
      return;
    }
    #endregion
  }
}

namespace Welvoro.Comm.Gui.UtilityControls {
  using System;
  using System.ComponentModel;
  using System.Drawing;
  using System.Windows.Forms;
  using System.Text.RegularExpressions;

  /// <summary>
  /// Text box that checks its text against RegularExpression after a 1200 ms typing pause, or at
  /// once on Enter or focus loss. TextChanged is raised only for valid text.
  /// </summary>
  public class ExtendedTextBox : TextBox {
    #region Private Data Members

    // the Regex string
    private string m_regularExpression;

    // the ErrorProvider
    private ErrorProvider m_error;

    // specifies what action to take on invalid input
    private TextValidationMode m_validationMode;

    // specifies how to handle user input over time
    private System.Timers.Timer m_delayTimer;
    private bool m_timerElapsed;
    private bool m_keysPressed;
    #endregion

    #region Public Properties
    public bool Leaving { get; private set; }


    /// <summary>
    /// specifies what action to take on invalid input
    /// </summary>
    public TextValidationMode ValidationMode {
      get {
        return m_validationMode;
      }

      set {
        m_validationMode = value;
      }
    }

    /// <summary>
    /// The regular expression string
    /// </summary>
    public string RegularExpression {
      get {
        if (string.IsNullOrEmpty(m_regularExpression))
          return string.Empty;
        return m_regularExpression;
      }

      set {
        m_regularExpression = value;
      }
    }
    #endregion

    #region Public Events
    public event EnterEditor OnEnterEditor;

    public event LeaveEditor OnLeaveEditor; 
    #endregion

    #region Public Methods
    public ExtendedTextBox() {
      this.m_error = new ErrorProvider();
      this.m_validationMode = TextValidationMode.AllowInputButHighlight;
      this.Enter += ExtendedTextBox_Enter;
      this.Leave += ExtendedTextBox_Leave; 

      // AutoReset stays true here. The Elapsed handler disables the timer itself so it fires once
      // per pause.
      this.m_delayTimer = new System.Timers.Timer(1200);
      this.m_delayTimer.Elapsed += delayTimer_Elapsed;
    }

    private void ExtendedTextBox_Leave(object sender, EventArgs e) {
      // True while the leave-time commit and OnLeaveEditor run, so handlers can tell a focus-loss
      // commit apart. The finally block resets it even if a handler throws.
      this.Leaving = true;
      try {
        CommitPending();
        if (this.OnLeaveEditor != null) {
          this.OnLeaveEditor(this);
        }
      } finally {
        this.Leaving = false;
      }

    }

    public void CommitPending() {
      if (m_keysPressed) {
        m_delayTimer.Enabled = false;
        // Opens the gate in OnTextChanged that otherwise holds back typed text.
        m_timerElapsed = true;
        DelayOver();
      }
    }

    protected override bool ProcessDialogKey(Keys keyData) {
      // Masking with KeyCode drops modifiers, so Shift+Enter and Ctrl+Enter also commit.
      if ((keyData & Keys.KeyCode) == Keys.Return) {
        CommitPending();
      }
      return base.ProcessDialogKey(keyData);
    }

    private void ExtendedTextBox_Enter(object sender, EventArgs e) {
      if (OnEnterEditor != null) {
        OnEnterEditor(this);
      }
    }

    public void ForceValidationFail() {
      performValidationFailure();
    }

    protected virtual void performValidationFailure() {
      if ((this.CanUndo) && (this.ValidationMode == TextValidationMode.DisallowInput)) {
        // The text change caused by Undo is checked again in OnTextChanged. Under DisallowInput a
        // still-invalid result would undo again, so the mode is None meanwhile.
        this.ValidationMode = TextValidationMode.None;
        this.Undo();
        this.ValidationMode = TextValidationMode.DisallowInput;
      } else if (this.ValidationMode == TextValidationMode.AllowInputButHighlight) {
        this.BackColor = DaylightTheme.InvalidTint;
      }
    }

    protected override void OnKeyPress(KeyPressEventArgs e) {
      // Restarting on every key measures the pause from the latest key.
      if (!m_delayTimer.Enabled) {
        m_delayTimer.Enabled = true;
      } else {
        m_delayTimer.Enabled = false;
        m_delayTimer.Enabled = true;
      }

      m_keysPressed = true;
      base.OnKeyPress(e);
    }

    /// <summary>
    /// Lets code that sets Text arm the same delay, so the change is held until the pause instead
    /// of passing through at once.
    /// </summary>
    public void StartEditingOutside() {
      if (!m_delayTimer.Enabled) {
        m_delayTimer.Enabled = true;
      } else {
        m_delayTimer.Enabled = false;
        m_delayTimer.Enabled = true;
      }

      m_keysPressed = true;
    }

    protected override void OnTextChanged(EventArgs e) {
      // Typed changes wait here until the pause ends. A change with no pending key, such as
      // setting Text in code, is checked and passed on at once. Clearing both flags means the next
      // commit needs new input.
      if (m_timerElapsed || !m_keysPressed) {
        m_timerElapsed = false;
        m_keysPressed = false;
        this.ResetBackColor();

        string errorMessage;
        // Invalid text never reaches TextChanged subscribers, because the base event is raised
        // only on success.
        if (!ValidateControl(out errorMessage)) {
          this.performValidationFailure();
        } else {
          base.OnTextChanged(e);
        }
      }
    }

    public void DelayOver() {
      this.OnTextChanged(new System.EventArgs());
    }

    private void delayTimer_Elapsed(object sender, EventArgs e) {
      this.m_delayTimer.Enabled = false;
      // Set before Invoke so the gate in OnTextChanged opens. Invoke runs DelayOver on the UI
      // thread.
      this.m_timerElapsed = true;
      this.Invoke(new DelayOverHandler(DelayOver));
    }

    private void ExtendedTextBox_Validated(object sender, EventArgs e) {
      this.m_error.SetError(this, "");
    }

    private void ExtendedTextBox_Validating(object sender, CancelEventArgs e) {
      string errorMessage;

      // If the text box is not valid
      if (!ValidateControl(out errorMessage)) {
        // Cancel the event and select all the text
        e.Cancel = true;
        this.Select(0, Text.Length);

        // Set the error message
        this.m_error.SetError(this, errorMessage);
      }
    }

    /// <summary>
    /// Validates the text against the regular expression
    /// </summary>
    /// <param name="errorMessage"></param>
    /// <returns></returns>
    public bool ValidateControl(out string errorMessage) {

      // An empty pattern accepts any text. A pattern that fails to compile rejects all text with
      // an empty message.
      if (string.IsNullOrEmpty(RegularExpression)) {
        errorMessage = "";
        return true;
      }
      // Declare variables
      string strText;
      Regex validator;

      // Make sure the Regular Expression is valid
      try {
        // Get the value of the TextBox
        strText = Text;
        // Set the Regular Expression string
        validator = new Regex(this.RegularExpression);
      }
      catch {
        errorMessage = "";

        // Exit because the Regular Expression is invalid
        return false;
      }

      // IsMatch is unanchored, so the pattern needs ^ and $ to constrain the whole text.
      if (validator.IsMatch(strText)) {
        errorMessage = "";
        return true;
      } else {
        errorMessage = "Invalid character";
        return false;
      }
    }

    /// <summary>
    /// This function will calculate the maximum font height in pixels 
    /// given the height of a textbox and the currently used font.
    /// </summary>
    public static Font GetFontForTextBoxHeight(int textBoxHeight, Font originalFont) {
      float adjustedTextBoxHeight = (float)textBoxHeight;

      // Increasing the height size so the font size covers the whole textbox.
      Font pixelFont = new Font(originalFont.FontFamily, originalFont.Size, originalFont.Style, GraphicsUnit.Pixel);

      //Search for a real textbox min height for the font
      if (adjustedTextBoxHeight < 8) adjustedTextBoxHeight = 8.0f;

      // Calculate the gap between EmSize & LineSpacing
      float emHeight = pixelFont.FontFamily.GetEmHeight(pixelFont.Style);
      float lineSpace = pixelFont.FontFamily.GetLineSpacing(pixelFont.Style);
      // Heights below 8 count as 8 and 7 px are set aside, and originalFont.Size does not affect
      // the result. For a family whose line spacing is 1.25 em, a height of 27 gives (27 − 7) /
      // 1.25 = 16 px.
      float fontReduce = (adjustedTextBoxHeight - 7) * emHeight / lineSpace;
      return new Font(pixelFont.FontFamily, fontReduce, pixelFont.Style, GraphicsUnit.Pixel);
    }
    #endregion
  }
}

/*
 * A dialog with a main panel for content and a footer holding three buttons and an optional
 * checkbox. FormType relabels buttons and picks the visible ones through show, setShown and
 * arrangeButtons; arrangeButtons passes the visible buttons to the footer in 1, 2, 3 order and
 * hides the footer when it would be empty. ShowAsMessage replaces the main panel with a
 * MessageView that copies the first Label found in that panel, and fitMessage sizes the window to
 * it. Button 2 and 3 clicks close or hide the form and then raise OnButtonPressed with the clicked
 * button's text, unless m_suppressEvents is set.
 */
#region Using directives

using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using Welvoro.Comm.Gui.UtilityControls;

#endregion

namespace Welvoro.Comm.Gui.Forms
{
	/// <summary>
	/// A dialog that lays its buttons and optional checkbox into one footer;
	/// ShowAsMessage shows the same window as a message view.
	/// </summary>
	public class StandardForm : ExtendedForm
  {
    #region Fields

    private System.ComponentModel.IContainer components;
    private StandardFormTypes m_formType;
    /// <summary>
    /// While true, buttons and the checkbox still act but raise neither event; InitForm clears it.
    /// </summary>
    private bool m_suppressEvents;
    private bool m_isVisibleAndModal;
    /// <summary>
    /// True when the checkbox label is non-empty; read by arrangeButtons and fitMessage.
    /// </summary>
    private bool m_checkShown;
    /// <summary>
    /// True when any button or the checkbox is shown; fitMessage counts the footer only then.
    /// </summary>
    private bool m_footerShown;
    /// <summary>
    /// Null until the first ShowAsMessage call; a non-null value switches OnLoad, ShowModal and
    /// Ctrl+C into message mode.
    /// </summary>
    private MessageView m_message;

    #endregion

    #region Constructors

    public StandardForm() : this(true, false)
    {
    }

    public StandardForm(bool startVisible, bool startMinimized) : base(startVisible, startMinimized)
    {
      InitializeComponent();

      m_formType = StandardFormTypes.None;

      // Clearing the designer's label keeps the checkbox hidden until AuxCheckboxLabel sets a
      // non-empty one.
      m_dontShowAgain.Text = "";
      updateCheckboxVisibility();

    }

    // A shown button joins the footer's flow; a hidden one gets no column.
    private readonly HashSet<Button> m_shown = new HashSet<Button>();

    private void show(bool button1, bool button2, bool button3)
    {
      setShown(m_button1, button1);
      setShown(m_button2, button2);
      setShown(m_button3, button3);
      arrangeButtons();
    }

    private void setShown(Button button, bool shown)
    {
      // Visible and the m_shown set are kept in step; adding a button twice leaves the set
      // unchanged.
      button.Visible = shown;
      if (shown) m_shown.Add(button);
      else m_shown.Remove(button);
    }

    private void updateCheckboxVisibility()
    {
      m_checkShown = !string.IsNullOrEmpty(m_dontShowAgain.Text);
      m_dontShowAgain.Visible = m_checkShown;
      arrangeButtons();
    }

    private void arrangeButtons()
    {
      List<Button> shown = new List<Button>();
      // The order comes from this fixed array, not from the set, so YesNo, for example, hands the
      // footer [m_button2, m_button3].
      foreach (Button button in new[] { m_button1, m_button2, m_button3 })
        if (m_shown.Contains(button)) shown.Add(button);

      m_footer.Arrange(shown, this);
      // With no buttons and an empty checkbox label, the footer is hidden entirely.
      m_footerShown = shown.Count > 0 || m_checkShown;
      m_footer.Visible = m_footerShown;
    }

    #endregion Constructors

    #region Properties

    /// <summary>
    /// Setting a different value raises CheckedChanged, and so OnAuxCheckboxChanged unless events
    /// are suppressed.
    /// </summary>
    public bool IsAuxCheckboxChecked
    {
      set
      {
        m_dontShowAgain.Checked = value;
      }
      get
      {
        return m_dontShowAgain.Checked;
      }
    }

    /// <summary>
    /// A null or empty label hides the checkbox, which can also hide the footer.
    /// </summary>
    public string AuxCheckboxLabel
    {
      set
      {
        m_dontShowAgain.Text = value;
        updateCheckboxVisibility();
      }
      get
      {
        return m_dontShowAgain.Text;
      }
    }

    public Button Button1
    {
      get
      {
        return m_button1;
      }
    }

    public Button Button2
    {
      get
      {
        return m_button2;
      }
    }

    public Button Button3
    {
      get
      {
        return m_button3;
      }
    }

    /// <summary>
    /// In message mode the first Label placed here supplies the message text.
    /// </summary>
    public Panel MainPanel
    {
      get
      {
        return m_mainPanel;
      }
    }

    /// <summary>
    /// The labels set here also drive behaviour: the click handlers compare them with "Yes" and
    /// "No" and pass them to OnButtonPressed.
    /// </summary>
    public StandardFormTypes FormType
    {
      set
      {
        m_formType = value;
        switch (m_formType)
        {
          case StandardFormTypes.DoneOnly:
            m_button3.Text = "Done";
            show(false, false, true);
          break;
          case StandardFormTypes.OKOnly:
            m_button3.Text = "OK";
            show(false, false, true);
          break;
          case StandardFormTypes.CloseOnly:
            m_button3.Text = "Close";
            show(false, false, true);
          break;
          case StandardFormTypes.CancelOnly:
            m_button3.Text = "Cancel";
            show(false, false, true);
          break;
          case StandardFormTypes.YesNo:
            m_button2.Text = "Yes";
            m_button3.Text = "No";
            show(false, true, true);
          break;
          case StandardFormTypes.OkCancel:
            m_button2.Text = "OK";
            m_button3.Text = "Cancel";
            show(false, true, true);
          break;
          // Button 1 keeps the designer's DialogResult.Cancel, and its click handler only raises
          // OnButtonPressed.
          case StandardFormTypes.Button1Button2Cancel:
            m_button1.Text = "Yes";
            m_button2.Text = "No";
            m_button3.Text = "Cancel";
            show(true, true, true);
          break;
          // The three buttons keep whatever texts they already have.
          case StandardFormTypes.Button1Button2Button3:
            show(true, true, true);
          break;
          case StandardFormTypes.Button1Button2:
            show(false, true, true);
          break;
          case StandardFormTypes.None:
            show(false, false, false);
          break;
          // Any other value shows only button 2, labelled OK.
          default:
            m_button2.Text = "OK";
            m_button3.Text = "Cancel";
            show(false, true, false);
          break;
        }
      }

      get
      {
        return m_formType;
      }
    }

    #endregion Properties

    #region Methods

    public void ShowAsMessage(MessageIcon icon)
    {
      if (m_message == null)
      {
        m_message = new MessageView { Dock = DockStyle.Fill };
        Controls.Add(m_message);
        // Index 0 makes the view dock last, so its Fill takes the space the footer leaves.
        Controls.SetChildIndex(m_message, 0);

        m_mainPanel.Visible = false;

        // The message text comes from the label in the main panel, whether it
        // is already there or added later; its text changes are followed.
        m_mainPanel.ControlAdded += (sender, e) => watchLabel(e.Control);
        foreach (Control control in m_mainPanel.Controls) watchLabel(control);

        // KeyPreview lets OnKeyDown see Ctrl+C before the focused control does.
        KeyPreview = true;
      }

      // Later calls skip the setup and only change the icon, the border style and the text.
      m_message.Icon = icon;

      FormBorderStyle = FormBorderStyle.FixedDialog;
      SizeGripStyle = SizeGripStyle.Hide;
      MinimizeBox = false;
      MaximizeBox = false;
      ShowIcon = false;

      readMessage();
    }

    private void watchLabel(Control control)
    {
      // Every label gets a TextChanged handler, but readMessage always takes the first label in
      // the panel's order.
      if (control is Label label) label.TextChanged += (a, b) => readMessage();
      readMessage();
    }

    // The dialog states its message through the first label in the main panel.
    private void readMessage()
    {
      // With no Label in the panel, the message keeps its previous text and no refit happens here.
      foreach (Control control in m_mainPanel.Controls)
        if (control is Label label)
        {
          m_message.Text = label.Text;
          fitMessage();
          return;
        }
    }

    // Sizes the window to the message plus the footer.
    private void fitMessage()
    {
      Size message = m_message.PreferredClientSize();
      int width = message.Width, height = message.Height;

      if (m_footerShown)
      {
        // Example, with a scaled gap of 16: padding 20, buttons 170 and checkbox 120 give
        // 20+170+120+16 = 326, so a 300-wide message widens to 326.
        int footer = m_footer.Padding.Horizontal + m_footer.Buttons.GetPreferredSize(Size.Empty).Width;
        if (m_checkShown)
          footer += m_dontShowAgain.GetPreferredSize(Size.Empty).Width + DpiUnits.Px(this, 16);

        width = Math.Max(width, footer);
        height += m_footer.Height;
      }

      // The limits are lifted, the size set, then the form is pinned to it.
      MinimumSize = Size.Empty;
      MaximumSize = Size.Empty;
      // If the limits were left in place, a size pinned by an earlier fit would clamp this new
      // ClientSize; pinning to Size, the outer size, keeps the window from being resized.
      ClientSize = new Size(width, height);
      MinimumSize = Size;
      MaximumSize = Size;
    }

    /// <summary>
    /// Resetting Padding raises this method again, so the base handler only ever sees an empty
    /// padding.
    /// </summary>
    protected override void OnPaddingChanged(EventArgs e)
    {
      // The form's padding is held empty.
      if (Padding != Padding.Empty) Padding = Padding.Empty;
      else base.OnPaddingChanged(e);
    }

    protected override void OnLoad(EventArgs e)
    {
      base.OnLoad(e);

      // The footer is laid out again here, which picks up any changes made since construction.
      arrangeButtons();

      if (m_message != null)
      {
        fitMessage();
        DialogPlacement.Center(this);
      }
    }

    protected override void OnKeyDown(KeyEventArgs e)
    {
      // Copies the window title, a blank line and the message's CopyText.
      if (m_message != null && e.Control && e.KeyCode == Keys.C)
      {
        // The copy is best-effort.
        try { Clipboard.SetText(Text + Environment.NewLine + Environment.NewLine + m_message.CopyText); }
        catch (Exception) { }
        // The key is marked handled even when the clipboard call fails.
        e.Handled = true;
      }

      base.OnKeyDown(e);
    }

    private void m_okBtn_Click(object sender, System.EventArgs e)
    {
      // Only a "Yes" label sets DialogResult here.
      if (m_button2.Text == "Yes") DialogResult = DialogResult.Yes;

      // A modeless form is hidden rather than closed, because Close would dispose it.
      if (Modal) Close();
      else Hide();

      // The event fires after the form closes or hides, and its argument is the button's current
      // label.
      if (!m_suppressEvents && OnButtonPressed != null)
        OnButtonPressed(m_button2.Text);
    }

    private void m_cancelBtn_Click(object sender, System.EventArgs e)
    {
      // Only a "No" label sets DialogResult here.
      if (m_button3.Text == "No") DialogResult = DialogResult.No;

      if (Modal) Close();
      else Hide();

      if (!m_suppressEvents && OnButtonPressed != null)
          OnButtonPressed(m_button3.Text);
    }

    public override void InitForm()
    {
      m_suppressEvents = false;
      base.InitForm();
    }

    public override void LayoutCompleted()
    {
      base.LayoutCompleted();
      // Resumes without an immediate pass, then forces one layout.
      this.ResumeLayout(false);
      this.PerformLayout();
    }

    /// <summary>
    /// Neither closes the form nor sets DialogResult from this handler.
    /// </summary>
    private void m_button1Btn_Click(object sender, EventArgs e)
    {
       if (!m_suppressEvents && OnButtonPressed != null)
        OnButtonPressed(m_button1.Text);
    }

    private void m_dontShowAgain_CheckedChanged(object sender, EventArgs e)
    {
      if (!m_suppressEvents && OnAuxCheckboxChanged != null)
        OnAuxCheckboxChanged();
    }

    /// <summary>
    /// The footer is arranged and the window sized and placed before the hidden pre-show, so the
    /// dialog opens at its final layout.
    /// </summary>
    public DialogResult ShowModal()
    {
      arrangeButtons();

      // A message is sized and centred before it shows; other centred dialogs are placed.
      if (m_message != null)
      {
        fitMessage();
        DialogPlacement.Center(this);
      }
      else if (StartPosition == FormStartPosition.CenterScreen || StartPosition == FormStartPosition.CenterParent)
        DialogPlacement.Place(this, false);

      // Shown once transparently so the layout settles, then hidden.
      double opacity = Opacity;
      // The saved opacity is restored after the dialog closes, and Opacity is set to 1 for the
      // dialog itself.
      Opacity = 0;
      Show();
      BringToFront();
      m_isVisibleAndModal = false;

      // Runs the pending layout while the window exists but is still invisible.
      ResumeLayout(true);
      Hide();
      Opacity = 1;

      // Parented to the owner when one is set.
      DialogResult result = Owner != null ? ShowDialog(Owner) : ShowDialog();
      m_isVisibleAndModal = false;
      Opacity = opacity;
      return result;
    }

    /// <summary>
    /// Only the components container is released here; the base class disposes the child controls.
    /// </summary>
    protected override void Dispose( bool disposing )
    {
      if( disposing )
      {
        if(components != null)
        {
          components.Dispose();
        }
      }
      base.Dispose( disposing );
    }

		/// <summary>
		/// The footer receives the checkbox on its left and buttons 1 to 3 in order; AcceptButton
		/// and CancelButton map Enter to button 2 and Escape to button 3.
		/// </summary>
		private void InitializeComponent()
		{
			this.m_mainPanel = new System.Windows.Forms.Panel();
			this.m_footer = new Welvoro.Comm.Gui.UtilityControls.DialogFooter();
			this.m_button1 = new System.Windows.Forms.Button();
			this.m_button2 = new System.Windows.Forms.Button();
			this.m_button3 = new System.Windows.Forms.Button();
			this.m_dontShowAgain = new System.Windows.Forms.CheckBox();
			this.m_footer.SuspendLayout();
			this.SuspendLayout();
			// 
			// m_mainPanel
			// 
			this.m_mainPanel.Dock = System.Windows.Forms.DockStyle.Fill;
			this.m_mainPanel.Name = "m_mainPanel";
			this.m_mainPanel.TabIndex = 0;
			// 
			// m_button1
			// 
			this.m_button1.BackColor = System.Drawing.SystemColors.Control;
			this.m_button1.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.m_button1.Name = "m_button1";
			this.m_button1.Text = "Button1";
			this.m_button1.UseVisualStyleBackColor = false;
			this.m_button1.Visible = false;
			this.m_button1.Click += new System.EventHandler(this.m_button1Btn_Click);
			// 
			// m_button2
			// 
			this.m_button2.BackColor = System.Drawing.SystemColors.Control;
			this.m_button2.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.m_button2.Name = "m_button2";
			this.m_button2.Text = "OK";
			this.m_button2.UseVisualStyleBackColor = false;
			this.m_button2.Click += new System.EventHandler(this.m_okBtn_Click);
			// 
			// m_button3
			// 
			this.m_button3.BackColor = System.Drawing.SystemColors.Control;
			this.m_button3.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.m_button3.Name = "m_button3";
			this.m_button3.Text = "Cancel";
			this.m_button3.UseVisualStyleBackColor = false;
			this.m_button3.Click += new System.EventHandler(this.m_cancelBtn_Click);
			// 
			// m_dontShowAgain
			// 
			this.m_dontShowAgain.AutoSize = true;
			this.m_dontShowAgain.BackColor = System.Drawing.SystemColors.Control;
			this.m_dontShowAgain.Name = "m_dontShowAgain";
			this.m_dontShowAgain.Text = "Show this notification again";
			this.m_dontShowAgain.UseVisualStyleBackColor = false;
			this.m_dontShowAgain.CheckedChanged += new System.EventHandler(this.m_dontShowAgain_CheckedChanged);
			// 
			// m_footer
			// 
			this.m_footer.Name = "m_footer";
			this.m_footer.TabIndex = 1;
			this.m_footer.SetLeft(this.m_dontShowAgain);
			this.m_footer.Add(this.m_button1);
			this.m_footer.Add(this.m_button2);
			this.m_footer.Add(this.m_button3);
			// 
			// StandardForm
			// 
			this.AcceptButton = this.m_button2;
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.SystemColors.Control;
			this.CancelButton = this.m_button3;
			this.ClientSize = new System.Drawing.Size(412, 110);
			this.Controls.Add(this.m_mainPanel);
			this.Controls.Add(this.m_footer);
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "StandardForm";
			this.Text = "Information";
			this.m_footer.ResumeLayout(false);
			this.m_footer.PerformLayout();
			this.ResumeLayout(false);

		}

    #endregion Methods

    #region Interface events

    /// <summary>
    /// Raised on any change to the checkbox, including changes made through IsAuxCheckboxChecked,
    /// unless events are suppressed.
    /// </summary>
    public event StandardFormAuxCheckboxChanged OnAuxCheckboxChanged;

    /// <summary>
    /// Raised with the text of the button that was pressed.
    /// </summary>
    public event StandardFormButtonPressed OnButtonPressed;

    #endregion Interface events

		private Welvoro.Comm.Gui.UtilityControls.DialogFooter m_footer;
		private System.Windows.Forms.Button m_button2;
		private System.Windows.Forms.CheckBox m_dontShowAgain;
		private System.Windows.Forms.Button m_button3;
		private System.Windows.Forms.Button m_button1;
		private System.Windows.Forms.Panel m_mainPanel;
	}

}

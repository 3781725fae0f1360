/*
 * Shows a block of text in a RichTextBox with an OK button that closes the window; the anchors let
 * the text box grow with the window while the button stays at the bottom right.
 */
#region Using directives

using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing;

#endregion

namespace Welvoro.Comm.Gui.Forms
{
  /// <summary>
  /// Shows plain text with an OK button.
  /// </summary>
  public class TextBrowser : System.Windows.Forms.Form
  {

    #region Other fields

    private Button m_okBtn;
    private RichTextBox m_text;
    private System.ComponentModel.IContainer components;

    #endregion Other fields
    
    #region Constructors

    public TextBrowser()
    {
      //
      // Required for Windows Form Designer support
      //
      InitializeComponent();
    }

    #endregion Constructors

    #region Properties

    /// <summary>
    /// Get returns the box's current text, including any edits the user has made; set replaces all
    /// of it.
    /// </summary>
    public string PlainText
    {
      get
      {
        return m_text.Text;
      }

      set
      {
        m_text.Text = value;
      }
    }

    #endregion Properties
    
    #region Methods
    
    /// <summary>
    /// When the form is modal, the button's DialogResult.OK would also close it.
    /// </summary>
    private void m_okBtn_Click(object sender, System.EventArgs e)
    {
      Close();
    }
    
    #region Dispose

    /// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

    #endregion Dispose

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.m_okBtn = new System.Windows.Forms.Button();
			this.m_text = new System.Windows.Forms.RichTextBox();
			this.SuspendLayout();
			// 
			// m_okBtn
			// 
			this.m_okBtn.Anchor = (System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right));
			this.m_okBtn.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.m_okBtn.Location = new System.Drawing.Point(560, 562);
			this.m_okBtn.Name = "m_okBtn";
			this.m_okBtn.Size = new System.Drawing.Size(75, 23);
			this.m_okBtn.TabIndex = 0;
			this.m_okBtn.Text = "OK";
			this.m_okBtn.UseVisualStyleBackColor = true;
			this.m_okBtn.Click += new System.EventHandler(this.m_okBtn_Click);
			// 
			// m_text
			// 
			this.m_text.Anchor = (System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
			            | System.Windows.Forms.AnchorStyles.Left) 
			            | System.Windows.Forms.AnchorStyles.Right));
			this.m_text.Location = new System.Drawing.Point(13, 13);
			this.m_text.Name = "m_text";
			this.m_text.Size = new System.Drawing.Size(622, 543);
			this.m_text.TabIndex = 1;
			this.m_text.Text = "";
			// 
			// TextBrowser
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(647, 597);
			this.Controls.Add(this.m_text);
			this.Controls.Add(this.m_okBtn);
			this.Name = "TextBrowser";
			this.Text = "TextBrowser";
			this.ResumeLayout(false);
		}
		#endregion
    #endregion Methods

	}
}

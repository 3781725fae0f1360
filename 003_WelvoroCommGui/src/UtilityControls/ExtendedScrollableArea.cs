/*
 * A UserControl that shows a DataPane larger than its visible area and scrolls it with its own
 * VScrollBar and HScrollBar. On every Resize, ScrollPane_Resize nests DataPane in ViewPort and
 * ViewPort in pbContainer, lays the bars and the reset button along the right and bottom edges,
 * and calls CalculateScrollbars. That method enables a bar only when DataPane is larger than
 * ViewPort in that axis, and the Scroll handlers move DataPane by the negative of the bar value.
 * Setting DataPaneSize also recomputes the bars; the reset button only raises ResetClicked,
 * leaving any repositioning to subscribers.
 */
namespace Welvoro.Comm.Gui.UtilityControls {
  using System;
  using System.Drawing;
  using System.ComponentModel;
  using System.Windows.Forms;

  public class ExtendedScrollableArea : System.Windows.Forms.UserControl {

    #region Public Enums
    public enum ResetButtonBehaviors {
      Normal, 
      Hidden, 
      Disabled
    }
    #endregion

    #region Constants
    // the scrollbar's pixel thickness
    private const int SCROLL_THICKNESS = 16;
    // the padding off each edge of the control
    private const int EDGE_PADDING = 2;
    #endregion

    /// <summary>
    /// Normal means visible and enabled, which matches a new Button, so the setter need not run at
    /// construction.
    /// </summary>
    private ResetButtonBehaviors pResetButtonBehavior = ResetButtonBehaviors.Normal;
    private System.Windows.Forms.Panel pbContainer;
    private System.Windows.Forms.Button btnReset;
    private System.Windows.Forms.VScrollBar vScroller;
    private System.Windows.Forms.HScrollBar hScroller;
    private System.Windows.Forms.Panel ViewPort;
    private System.Windows.Forms.Panel DataPane;

    // the outermost container
    private System.ComponentModel.Container components = null;

    #region Public Properties
    public ResetButtonBehaviors ResetButtonBehavior {
      get {
        return pResetButtonBehavior;
      }
      set {
        pResetButtonBehavior = value;
        SetButtonBehavior(pResetButtonBehavior);
      }
    }

    /// <summary>
    /// Callers put their content in this panel; resize it through DataPaneSize so the scrollbar
    /// ranges follow.
    /// </summary>
    public System.Windows.Forms.Panel DataPanel {
      get {
        return DataPane;
      }
    }

    public System.Drawing.Size DataPaneSize {
      get { return DataPane.Size; }
      set { 
        // Recomputing here keeps the bar ranges in step with the new size; ViewPort only gets its
        // real size after the first Resize.
        DataPane.Size = value;
        this.CalculateScrollbars();
      }
    }
    #endregion

    #region Public Events
    // the reset button was clicked
    public event ResetClickHandler ResetClicked;
    #endregion

    public ExtendedScrollableArea() {
      // required for visual designer
      InitializeComponent();
    }

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing ) {
      if( disposing )  {
        if(components != null) {
          components.Dispose();
        }
      }
      base.Dispose( disposing );
    }

    #region Component Designer generated code
    /// <summary> 
    /// Required method for Designer support - do not modify 
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent() {
      this.pbContainer = new System.Windows.Forms.Panel();
      this.btnReset = new System.Windows.Forms.Button();
      this.vScroller = new System.Windows.Forms.VScrollBar();
      this.hScroller = new System.Windows.Forms.HScrollBar();
      this.ViewPort = new System.Windows.Forms.Panel();
      this.DataPane = new System.Windows.Forms.Panel();
      this.SuspendLayout();
      // 
      // pbContainer
      // 
      this.pbContainer.Name = "pbContainer";
      this.pbContainer.Size = new System.Drawing.Size(658, 648);
      this.pbContainer.TabIndex = 0;
      this.pbContainer.TabStop = false;
      // 
      // btnReset
      // 
      this.btnReset.Location = new System.Drawing.Point(270, 270);
      this.btnReset.Name = "btnReset";
      this.btnReset.Size = new System.Drawing.Size(22, 22);
      this.btnReset.TabIndex = 7;
      this.btnReset.TabStop = false;
      this.btnReset.Text = ".";
      this.btnReset.Click += new System.EventHandler(this.btnReset_Click);
      // 
      // vScroller
      // 
      this.vScroller.LargeChange = 100;
      this.vScroller.Location = new System.Drawing.Point(624, 45);
      this.vScroller.Name = "vScroller";
      this.vScroller.Size = new System.Drawing.Size(22, 624);
      this.vScroller.TabIndex = 6;
      this.vScroller.Scroll += new System.Windows.Forms.ScrollEventHandler(this.vScroller_Scroll);
      // 
      // hScroller
      // 
      this.hScroller.LargeChange = 100;
      this.hScroller.Location = new System.Drawing.Point(5, 270);
      this.hScroller.Name = "hScroller";
      this.hScroller.Size = new System.Drawing.Size(270, 22);
      this.hScroller.TabIndex = 5;
      this.hScroller.Scroll += new System.Windows.Forms.ScrollEventHandler(this.hScroller_Scroll);
      // 
      // ViewPort
      // 
      this.ViewPort.Location = new System.Drawing.Point(2, 2);
      this.ViewPort.Name = "ViewPort";
      this.ViewPort.Size = new System.Drawing.Size(418, 422);
      this.ViewPort.TabIndex = 8;
      this.ViewPort.TabStop = false;
      // 
      // DataPane
      // 
      this.DataPane.Location = new System.Drawing.Point(4, 4);
      this.DataPane.Name = "DataPane";
      this.DataPane.Size = new System.Drawing.Size(52, 56);
      this.DataPane.TabIndex = 9;
      this.DataPane.TabStop = false;
      // 
      // ScrollPane
      // 
      this.Controls.AddRange(new System.Windows.Forms.Control[] {
                                                                  this.DataPane,
                                                                  this.ViewPort,
                                                                  this.btnReset,
                                                                  this.vScroller,
                                                                  this.hScroller,
                                                                  this.pbContainer});
      this.Name = "ScrollPane";
      this.Size = new System.Drawing.Size(450, 450);
      this.Resize += new System.EventHandler(this.ScrollPane_Resize);
      this.ResumeLayout(false);

    }
    #endregion

    /// <summary>
    /// Adjust all controls when the ScrollPane is resized
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="ea"></param>
    private void ScrollPane_Resize(object sender, EventArgs ea) {
      // The nesting is done here rather than in InitializeComponent, so until the first Resize the
      // pane and the viewport are siblings on the control.
      DataPane.Parent = ViewPort;

      // ~ PLACE THE CONTAINER PANEL AND EVERYTHING INSIDE IT ~
      pbContainer.Location = new System.Drawing.Point(0, 0);
      pbContainer.Size = new System.Drawing.Size(this.Width, this.Height);

      // ~ PLACE THE BUTTONS AND POSITION THE SCROLLBARS ~
      
      // the horizontal scroll bar
      hScroller.Location = new System.Drawing.Point(EDGE_PADDING, pbContainer.Height - (SCROLL_THICKNESS + EDGE_PADDING));
      // The width leaves padding at both ends plus the corner square: at 450x450 the bar is 430
      // wide at (2, 432).
      hScroller.Size = new System.Drawing.Size(pbContainer.Width - (EDGE_PADDING + SCROLL_THICKNESS + EDGE_PADDING), SCROLL_THICKNESS);

      // the vertical scroll bar
      vScroller.Location = new System.Drawing.Point(pbContainer.Width - (SCROLL_THICKNESS + EDGE_PADDING), EDGE_PADDING);
      vScroller.Size = new System.Drawing.Size(SCROLL_THICKNESS, pbContainer.Height - (EDGE_PADDING + SCROLL_THICKNESS + EDGE_PADDING));

      // the reset button
      btnReset.Size = new System.Drawing.Size(SCROLL_THICKNESS, SCROLL_THICKNESS);
      // The button fills the bottom-right corner where the two bars meet: at 450x450 it is 16x16
      // at (432, 432).
      btnReset.Location = new System.Drawing.Point(pbContainer.Width - (SCROLL_THICKNESS + EDGE_PADDING), (pbContainer.Height - (SCROLL_THICKNESS + EDGE_PADDING)));

      // ~ PLACE VIEWPORT INSIDE THE CONTAINER PANEL ~
      ViewPort.Parent = pbContainer;
      ViewPort.Location = new System.Drawing.Point(0, 0);
      // The viewport takes the same 430x430 at 450x450, so it stops where the bars begin.
      ViewPort.Size = new System.Drawing.Size(pbContainer.Width - (EDGE_PADDING + SCROLL_THICKNESS + EDGE_PADDING), pbContainer.Height - (EDGE_PADDING + SCROLL_THICKNESS + EDGE_PADDING));

      this.CalculateScrollbars();
    }

    // turns the scrollbars on and off appropriately 
    // based on the size of the pane versus the viewport
    private void CalculateScrollbars() {
      if ((DataPane.Width > ViewPort.Width)) {
        hScroller.Enabled = true;
        // Maximum is the overflow plus 120, and a user can scroll only to Maximum - LargeChange +
        // 1: a 600-wide pane in a 430-wide viewport gives Maximum 290 and a highest value of 191,
        // which is 21 px past the exact fit.
        hScroller.Maximum = DataPane.Width - ViewPort.Width + 120;
        hScroller.Minimum = 0;
      } else {
        // Disabling keeps the old Maximum but resets Value and the pane position.
        hScroller.Enabled = false;
        // Assigning Value raises no Scroll event, so the pane is put back by hand at Left 1, the
        // same offset the handler gives for value 0.
        hScroller.Value = 0;
        DataPane.Left = 1;
      }

      if (DataPane.Height > ViewPort.Height) {
        vScroller.Enabled = true;
        vScroller.Maximum = DataPane.Height - ViewPort.Height + 120;
        vScroller.Minimum = 0;
      } else {
        vScroller.Enabled = false;
        vScroller.Value = 0;
        DataPane.Top = 1;
      }
    }
    
    /// <summary>
    /// Hidden keeps the button enabled but invisible, Disabled shows it greyed out, and a value
    /// outside the enum leaves it unchanged.
    /// </summary>
    private void SetButtonBehavior(ResetButtonBehaviors behavior) {
      switch (behavior) {
        case ResetButtonBehaviors.Normal:
          btnReset.Enabled = true;
          btnReset.Visible = true;
          break;
        case ResetButtonBehaviors.Hidden:
          btnReset.Visible = false;
          btnReset.Enabled = true;
          break;
        case ResetButtonBehaviors.Disabled:
          btnReset.Visible = true;
          btnReset.Enabled = false;
          break;
      }
    }

    private void btnReset_Click(object sender, EventArgs e) {
      // The sender handed to subscribers is the button, not this control.
      if (ResetClicked != null)
        ResetClicked(btnReset, e);
    }

    // adjust the TOP coord of the data pane
    private void vScroller_Scroll(object sender, System.Windows.Forms.ScrollEventArgs e) {
      int delta = e.NewValue;
      // Bar value v puts the pane top at 1 - v: value 0 gives 1 and value 50 gives -49, keeping
      // the 1-pixel inset used when scrolling is off.
      DataPane.Top = (-1 * delta) + 1;
    }

    // adjust the LEFT coord of the data pane
    private void hScroller_Scroll(object sender, System.Windows.Forms.ScrollEventArgs e) {
      int delta = e.NewValue;
      DataPane.Left = (-1 * delta) + 1;
    }
  }
}

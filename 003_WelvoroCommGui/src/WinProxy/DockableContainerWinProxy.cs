using Welvoro.Comm.Gui.Forms;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui.UserControls;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Utils;

namespace Welvoro.Comm.Gui.WinProxy
{
  ///////////////////////////////Dockable Panel  ////////////////
  public class DockableContainerWinProxy : LayoutWinProxy, IDockableContainer, IWindowUpdate
  {
    private DockablePanel m_docpanel;
    private bool m_hasShown;


    // The dockable panel cannot be given a label.
    public override bool CanHaveLabel
    {
      get
      {
        return false;
      }
    }
    public override bool HasVisible
    {
      get
      {
        return true;
      }
    }

    public override bool HasEnabled
    {
      get
      {
        return true;
      }
    }

    public override bool HasExpanded
    {
      get
      {
        return false;
      }
    }

    public override bool HasChecked
    {
      get
      {
        return false;
      }
    }

    public override bool HasSelected
    {
      get
      {
        return false;
      }
    }

    public override bool HasTextFont
    {
      get
      {
        return true;
      }
    }

    public override bool HasTextColor
    {
      get
      {
        return true;
      }
    }
    public override bool CanSuspendLayoutUpdates
    {
      get { return false; }
    }
    protected override void constructControls()
    {

      m_docpanel = new DockablePanel();
      // The suspend id is kept so the layout can be resumed later through the monitored utility.
      m_suspendId = ControlUtilities.MonitoredSuspendLayout(m_docpanel);
      m_control = m_container = m_docpanel;

      m_docpanel.ActiveAutoHideContent = null;
      m_hasShown = false;
      base.constructControls();
    }

    protected override void initializeControls()
    {
      m_docpanel.DockBottomPortion = 400;
      m_docpanel.DockLeftPortion = 400;
      m_docpanel.DockRightPortion = 0.30;
      m_docpanel.DockTopPortion = 0.75;
      m_docpanel.Font = new System.Drawing.Font("Tahoma", 11F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World, ((byte)(0)));
      m_docpanel.Location = new System.Drawing.Point(0, 25);
      m_docpanel.Name = "m_mainPanel";
      m_docpanel.RightToLeftLayout = true;
      m_docpanel.Size = new System.Drawing.Size(740, 396);
      m_docpanel.Dock = System.Windows.Forms.DockStyle.Fill;
    }

    public override void AddedToParent(IControlProxy parent)
    {
      base.AddedToParent(parent);
    }
    /// <summary>
    /// Shows a document that is backed by a DockableForm in this panel; any other document is
    /// ignored. The sizing steps run only on the first call, and later calls only re-dock and
    /// activate.
    /// </summary>
    public virtual void Show(IDockableDocumentViewSpec doc)
    {
      if (doc.ControlProxy != null && doc.ControlProxy.RawControl is DockableForm && m_container  is DockablePanel)
      {
        DockablePanel docpanel = (DockablePanel)m_container;
        DockableForm df = (DockableForm)doc.ControlProxy.RawControl;
          if (!m_hasShown)
          {
            docpanel.AutoSize = true;
            docpanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            // GUI updates stay suspended from here until ResumeGuiUpdates at the end of the second
            // first-show block. Both blocks test the same flag, so suspend and resume pair up.
            doc.SuspendGuiUpdates(doc.CurrentContext);
            df.InitForm();

            int docheight = doc.Height;
            // Heights under 100 are treated as unset and replaced by 450 for the float window
            // size.
            if (docheight < 100)
            {
              docheight = 450;
            }
            // Falls back to 450 when the panel has no width yet, so the auto-hide ratio below
            // never divides by zero.
            double control_width = (m_docpanel.Width > 0 ? m_docpanel.Width : 450);
            docpanel.DefaultFloatWindowSize = new System.Drawing.Size(500, docheight);
            docpanel.DockLeftPortion = 450;
            docpanel.DockRightPortion = 450;
            // The auto-hide portion is a fraction of the panel width. For example, 450 / 900 gives
            // 0.5, and with no width 450 / 450 gives 1.0.
            df.DockHandler.AutoHidePortion = docpanel.DockLeftPortion/control_width;

            docpanel.ShowDocumentIcon = true;
            docpanel.DockWindows[WeifenLuo.WinFormsUI.Docking.DockState.Document].SendToBack();
            docpanel.UpdateDockWindowZOrder(System.Windows.Forms.DockStyle.Left, true);

            df.BringToFront();
            df.Width = 450;            
          }

          df.Activate();
          // The form is shown docked left first and then moved to left auto-hide, so it gets a
          // left dock position before it is hidden to the edge.
          // A later call finds it there already: docked left again, it came back off the pane's
          // edge (the pane placed before it had a size).
          if (!m_hasShown)
            df.Show(docpanel, WeifenLuo.WinFormsUI.Docking.DockState.DockLeft);
          df.Show(docpanel, WeifenLuo.WinFormsUI.Docking.DockState.DockLeftAutoHide);
          docpanel.FindForm()?.Activate();

          // A later call slides it in afresh, as it may be out or sliding out.
          if (m_hasShown)
            docpanel.ActiveAutoHideContent = null;
          docpanel.ActiveAutoHideContent = df;
          df.Activate();
          if (!m_hasShown)
          {
            if (docpanel.ActiveAutoHideContent != null)
            {
              // A portion above 1 is an absolute pixel width, so this replaces the earlier
              // fraction with a fixed 450 pixels.
              docpanel.ActiveAutoHideContent.DockHandler.AutoHidePortion = 450;
            }

            // Sets the width on both hosting containers that the docking library placed around the
            // form.
            df.Parent.Parent.Width = 450;
            df.Parent.Width = 450;
            df.Parent.Height = df.Parent.Parent.Height;

            df.Update();

            // CRITICAL, force controlL proxy to update it self and resitry to bee on the same page.
            doc.ControlProxy.Reset();
            doc.ControlProxy.Refresh();

            doc.ResumeGuiUpdates(doc.CurrentContext);

            // The first slide-in came before the pane had a size, so it left the window blank
            // over the main view; now that the pane is sized, it slides in again.
            docpanel.ActiveAutoHideContent = null;
            docpanel.ActiveAutoHideContent = df;
          }
          // Set after the first pass so later calls skip the one-time sizing and suspend/resume
          // steps.
          m_hasShown = true;
      }
    }

    public override void DestroyElement()
    {
      DockablePanel docpanel = (DockablePanel)m_container;
      base.DestroyElement();
    }
    public override void DoLayout()
    {
      base.DoLayout();

      // Resumes the layout that was suspended when the panel was constructed.
      ControlUtilities.MonitoredResumeLayout(m_docpanel);
    }
    #region IWindowUpdate Members
    /// <summary>
    /// Returns true when the control is not a DockableForm.
    /// </summary>
    public bool StopUpdates()
    {
      DockableForm f = m_control as DockableForm;
      if (f != null)
      {
        return f.StopUpdates();
      }
      else
      {
        return true;
      }
    }

    public void BeginUpdates()
    {
      DockableForm f = m_control as DockableForm;
      if (f != null)
      {
        f.BeginUpdates();
      }
    }
    #endregion
  }
}

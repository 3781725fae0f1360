/*
 * Hosts a standard panel inside a dock content form so that the panel can be docked left or right
 * or float. constructControls makes the form the proxy's control before the base constructs its
 * controls, and initializeControls then places the standard panel inside the form to fill it.
 * Children are added through the base, except that top-level children are skipped and the first
 * menu strip is also recorded as the form's main menu. The view spec's HideOnClose flag decides
 * whether the form is only hidden or also destroyed.
 */
using System.Windows.Forms;
using Welvoro.Comm.Gui.Forms;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui.ViewSpecs;

namespace Welvoro.Comm.Gui.WinProxy
{
  ///////////////////////////////Dockable Standard Form ////////////////
  public class DockableStandardFormWinProxy : StandardPanelWinProxy
  {
    private MenuStrip m_mainMenu;
    private DockableForm m_doccontent;
    private bool m_hasActivated;

    // The dockable form cannot be given a label.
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

    protected override void constructControls()
    {
      m_doccontent = new DockableForm();
      // The form becomes the proxy's control before the base constructs its controls.
      m_control = m_doccontent;
      base.constructControls();
    }

    protected override bool setControlDocking(object control, AlignmentTypes align)
    {
      // The form itself is never docked by alignment: its dock style stays None and the call
      // reports that it was handled.
      if (control == (object)m_doccontent)
      {
        m_doccontent.Dock = DockStyle.None;
        return true;
      }
      return base.setControlDocking(control, align);
    }

    protected override void initializeControls()
    {
      base.initializeControls();
      DockableStandardFormViewSpec spec = (DockableStandardFormViewSpec)ViewSpec;
      m_doccontent.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
      m_doccontent.Controls.Add(m_standardPanel);
      m_standardPanel.Dock = DockStyle.Fill;
      m_standardPanel.Name = "StandardPanelinDockableStandard";
      m_doccontent.DockAreas = WeifenLuo.WinFormsUI.Docking.DockAreas.Float | WeifenLuo.WinFormsUI.Docking.DockAreas.DockLeft | WeifenLuo.WinFormsUI.Docking.DockAreas.DockRight;
      m_doccontent.ShowIcon = true;
      // Close behaviour follows the view spec's HideOnClose setting, which DestroyElement checks
      // as well.
      m_doccontent.HideOnClose = spec.HideOnClose;
    }

    public override void Add(IControlProxy child)
    {
      // Only the first menu strip added to a form is recorded as the main menu, and it is still
      // added like any other child; later menu strips fall through to the next branch.
      if (m_control is Form && child.RawControl is MenuStrip && m_mainMenu == null)
      {
        base.Add(child);
        m_mainMenu = (MenuStrip)child.RawControl;
      }
      else if (!child.IsTopLevelObject())
      {
        base.Add(child);
      }
    }

    public override bool ActivateElement()
    {
      Form form = (Form)m_control;
      m_doccontent.Update();
      if (ViewSpec is DockableStandardFormViewSpec)
      {
        ((DockableStandardFormViewSpec)ViewSpec).FireDockDocument(true);
      }
      m_doccontent.Update();
      m_hasActivated = true;
      return true;
    }

    public override void Refresh()
    {
      base.Refresh();
      if (m_standardPanel != null)
      {
        if (m_mainMenu != null)
        {
          // The recorded menu strip becomes the form's main menu when the form is refreshed.
          m_doccontent.MainMenuStrip = m_mainMenu;
        }
        m_doccontent.Text = ViewSpec.Label;
        // Keeps the panel's width equal to the form's width, and updates the panel only when the
        // two differ.
        if (m_standardPanel.Width != m_doccontent.Width)
        {
          m_standardPanel.Width = m_doccontent.Width;
          m_standardPanel.Update();
        }
      }
    }

    public override void DoLayout()
    {
      base.DoLayout();
    }

    protected override void doLayout()
    {
      // Layout runs only once the standard panel exists, and it ends by making the form visible
      // and redrawing it.
      if (m_standardPanel != null)
      {
        base.doLayout();
        m_standardPanel.PerformLayout();
        m_doccontent.Visible = true;
        m_doccontent.Refresh();
      }
    }

    public override void DestroyElement()
    {
      // The form is always hidden, but the element is destroyed only when the view spec does not
      // ask to hide on close; a hide-on-close form therefore stays available to be shown again.
      m_doccontent.Hide();
      if (!((DockableStandardFormViewSpec)ViewSpec).HideOnClose)
      {
        base.DestroyElement();
      }
    }
  }
}

/*
 * Wraps a dock content form as a document proxy, with a subclass that hosts an editor inside that
 * form. The base proxy creates the form in constructControls with layout suspended, sets its dock
 * areas and close behaviour in initializeControls, and resumes layout in DoLayout with the suspend
 * id it kept. ActivateElement makes the form transparent and asks the view spec to dock it.
 * Refresh sets the title and picks an icon from the first resource that is set. The editor
 * subclass reaches its editor through its first child proxy and skips its own layout work until it
 * has been activated.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Welvoro.Comm.Gui.Forms;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui.UserControls;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Utils;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Gui.WinProxy
{
  ////////////////////////////////Dockable Document ////////////////
  public class DockableDocumentWinProxy : WinFormsProxy, IDockableDocumentProxy
  {
    /// <summary>
    /// Returned by GetMainPanel only when the control is not a Form or the form has no child
    /// controls.
    /// </summary>
    protected ScrollableControl m_mainPanel;
    /// <summary>
    /// The dock content form, which is both the control and the container of this proxy.
    /// </summary>
    protected DockableForm m_doccontent;
    /// <summary>
    /// Set by ActivateElement; doLayout updates the main panel only once this is true.
    /// </summary>
    private bool m_hasActivated;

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

    /// <summary>
    /// The document is a dock content form: the dock container shows it, so its parent does not
    /// take it as a child control.
    /// </summary>
    public override bool IsTopLevelObject()
    {
      return true;
    }
    
    protected override void constructControls()
    {

      m_doccontent = new DockableForm();
      // The suspend id is kept so that DoLayout can resume this same suspension after
      // initialization and child additions.
      m_suspendId = ControlUtilities.MonitoredSuspendLayout(m_doccontent);
      m_control = m_container = m_doccontent;

      base.constructControls();
    }

    protected override void initializeControls()
    {
      m_doccontent.Dock = System.Windows.Forms.DockStyle.None;
      m_doccontent.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
      // The form can float or dock left or right; document, top and bottom docking are not in this
      // set.
      m_doccontent.DockAreas = WeifenLuo.WinFormsUI.Docking.DockAreas.Float | WeifenLuo.WinFormsUI.Docking.DockAreas.DockLeft | WeifenLuo.WinFormsUI.Docking.DockAreas.DockRight;
      m_doccontent.ShowIcon = true;
      // With HideOnClose set, closing the form hides it instead of disposing it, so it can be
      // shown again later.
      m_doccontent.HideOnClose = true;
      m_doccontent.DockChanged += new EventHandler(m_doccontent_DockChanged);
    }

    void m_doccontent_DockChanged(object sender, EventArgs e)
    {
    }

    public override void PrepareToBeDestroyed()
    {
      if (m_doccontent != null)
      {
        // Lets the form prepare for closing before the base proxy prepares its own teardown.
        m_doccontent.PrepareToClose();
        
      }
      base.PrepareToBeDestroyed();
    }

    #region IDockableDocumentProxy Members
    /// <summary>
    /// Returns true only when the form exists and has zero width. It returns false when the form is
    /// null or has any other width.
    /// </summary>
    public virtual bool IsCollapsed()
    {
      if (m_doccontent != null && m_doccontent.Width == 0)
        return true;
      else
        return false;      
    }
    #endregion

    public override void Add(IControlProxy child)
    {
      base.Add(child);
    }

    public virtual ScrollableControl GetMainPanel()
    {
      // The form's first child control is taken as the main panel, and the cast throws if that
      // child is not a ScrollableControl.
      if (m_control is Form && ((Form)m_control).Controls.Count > 0)
      {
        return (ScrollableControl)((Form)m_control).Controls[0];
      }
      return m_mainPanel;
    }
    public override bool ActivateElement()
    {
      // The form is made fully transparent before the dock request is sent.
      m_doccontent.Opacity = 0;
      GetMainPanel();

      // Only a DockableDocumentViewSpec receives the dock request; any other view spec is
      // activated without it.
      if (ViewSpec is DockableDocumentViewSpec)
      {
        ((DockableDocumentViewSpec)ViewSpec).FireDockDocument(true);
      }

      m_hasActivated = true;
      return true;
    }

    public override void DoLayout()
    {
      // Updates are re-enabled on the form and the suspension from constructControls is resumed
      // before the base layout pass runs.
      m_doccontent.BeginUpdates();
      ControlUtilities.MonitoredResumeLayout(m_doccontent, m_suspendId);
      base.DoLayout();
    }
    protected override void doLayout()
    {
      base.doLayout();
      // Before ActivateElement has run, the layout pass does not update the main panel.
      if (m_hasActivated && GetMainPanel() != null)
      {
        GetMainPanel().Update();
      }
    }

    public override void Refresh()
    {
      base.Refresh();
      // The form title follows the view spec label on every refresh.
      m_doccontent.Text = ViewSpec.Label;

      // The icon comes from the first source that is set, in this order: the view's small icon
      // resource, the small icon of the first data item when that item is an IGuidComm, the view's
      // resource id, and finally the application's title icon. If none of them is set, the icon is
      // left unchanged.
      System.Collections.Generic.List<ICommBase> dataSource = ViewSpec.GetData(ViewSpec.CurrentContext);
      if (!String.IsNullOrEmpty(ViewSpec.SmallIconResource))
      {
        m_doccontent.Icon = new System.Drawing.Icon(ViewSpec.CurrentContext.CurrentApplication.GetResource(ViewSpec.SmallIconResource));
      }
      else if (dataSource.Count > 0 && dataSource[0] is IGuidComm && !String.IsNullOrEmpty(((IGuidComm)dataSource[0]).SmallIconResource))
      {
        // The data item's resource is loaded as an image and converted into a 16-pixel icon.
        System.Drawing.Image image = ViewSpec.CurrentContext.CurrentApplication.GetResourceAsImage(((IGuidComm)dataSource[0]).SmallIconResource);
        m_doccontent.Icon = ImageUtilities.MakeIcon(image, 16, true);
      }
      else if (!String.IsNullOrEmpty(ViewSpec.ResourceId))
      {
        m_doccontent.Icon = new System.Drawing.Icon(ViewSpec.CurrentContext.CurrentApplication.GetResource(ViewSpec.ResourceId));
      }
      else
      {
        // The application spec is cast to ApplicationViewSpec here, so any other spec type throws.
        string iconResource = ((ApplicationViewSpec)ViewSpec.CurrentContext.CurrentApplication.AppSpec).TitleIconResourceId;
        if (!string.IsNullOrEmpty(iconResource))
        {
          m_doccontent.Icon = new System.Drawing.Icon(ViewSpec.CurrentContext.CurrentApplication.GetResource(iconResource));

        }
      }
    }
    public override void DestroyElement()
    {
      // The element is torn down first and the form is closed afterwards; because of HideOnClose,
      // closing hides the form.
      base.DestroyElement();
      ForceClose();
    }

    public virtual void ForceClose()
    {
      // ForceClose does nothing until constructControls has created the form.
      if (m_doccontent != null)
      {
        m_doccontent.Close();
      }
    }
  }


  ///////////////////////////////Dockable Editor ////////////////

  public class DockableEditorProxy : DockableDocumentWinProxy
  {
    /// <summary>
    /// Guards AttachEvents and DetachEvents, so the VisibleChanged handler is added only while it
    /// is absent and removed only while it is present.
    /// </summary>
    private bool m_isDockAttached;
    /// <summary>
    /// Set by this class's ActivateElement; until then, DoLayout and doLayout skip the editor's
    /// layout work.
    /// </summary>
    private bool m_hasActivated;
    [System.ComponentModel.Category("DEBUG")]
    [System.ComponentModel.Description("Debugging information.")]
    public bool IsDockEditorAttached
    {
      get { return m_isDockAttached; }
    }
    #region Initialization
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
    public override void ConstructElement()
    {
      base.ConstructElement();
    }
    public override void InitializeControls()
    {
      base.InitializeControls();
    }
    protected override void constructControls()
    {
      base.constructControls();
    }

    protected override void initializeControls()
    {
      // The editor panel that belongs to the first child proxy is placed in the form and made to
      // fill it.
      m_doccontent.Controls.Add(GetEditorPanel());
      m_doccontent.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
      m_doccontent.Dock = System.Windows.Forms.DockStyle.None;
      GetEditorPanel().Dock = DockStyle.Fill;
      m_doccontent.DockAreas = WeifenLuo.WinFormsUI.Docking.DockAreas.Float | WeifenLuo.WinFormsUI.Docking.DockAreas.DockLeft | WeifenLuo.WinFormsUI.Docking.DockAreas.DockRight;
      m_doccontent.ShowIcon = true;
      m_doccontent.HideOnClose = true;

      // Marks the editor container as embedded in this form.
      GetEditorProxy().IsEmbedded = true;
    }

    public override void AttachEvents(ControlProxyMethods attacher)
    {
      base.AttachEvents(attacher);
      // Subscribes only when the base allows attaching, the editor panel exists and no
      // subscription is active yet, and marks the proxy as active.
      if (CanAttach() && GetEditorPanel() != null && !m_isDockAttached)
      {
        m_isDockAttached = true;
        m_isActive = true;
        GetEditorPanel().VisibleChanged += new EventHandler(m_editorPanel_VisibleChanged);
      }
    }
    public override void DetachEvents(ControlProxyMethods detacher)
    {
      base.DetachEvents(detacher);
      if (CanDetach() && GetEditorPanel() != null && m_isDockAttached)
      {
        m_isDockAttached = false;
        m_isActive = false;
        GetEditorPanel().VisibleChanged -= new EventHandler(m_editorPanel_VisibleChanged);
      }
    }

    /// <summary>
    /// When the editor panel becomes visible, the view spec is told that the docked document was
    /// selected; hiding the panel sends nothing.
    /// </summary>
    void m_editorPanel_VisibleChanged(object sender, EventArgs e)
    {
      EditorPanel editor = GetEditorPanel();
      if (editor != null && editor.Visible)
      {
        ((DockableDocumentViewSpec)ViewSpec).FireSelectDockedDocument(true);
      }
    }

    public override void Add(IControlProxy child)
    {
      base.Add(child);
    }
    #endregion //Initialization
    public virtual EditorPanel GetEditorPanel()
    {
      if (GetEditorProxy() != null)
      {
        return GetEditorProxy().GetEditorPanel();
      }
      else
      {
        return null;
      }
    }
    public EditorContainerWinProxy GetEditorProxy()
    {
      // Only the first child is considered, and only when it is an editor container proxy;
      // otherwise the result is null, and GetEditorPanel then returns null as well.
      if (Children.Count > 0 && Children[0] is EditorContainerWinProxy)
      {
        return (EditorContainerWinProxy)Children[0];
      }
      else
      {
        return null;
      }
    }
    public override bool ActivateElement()
    {
      base.ActivateElement();
      // After the base activation sends the dock request, the editor's spacing is reset and the
      // view spec is asked to lay out again, which now reaches doLayout because the flag is set.
      GetEditorPanel().ResetSpacing();
      m_hasActivated = true;
      ViewSpec.PerformLayout(ViewSpec.CurrentContext, true);
      return true;
    }
    public override void Reset()
    {
      base.Reset();
      // Restores the undocked, fully anchored state that initializeControls set.
      m_doccontent.Dock = System.Windows.Forms.DockStyle.None;
      m_doccontent.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
    }
    public override void Refresh()
    {
      base.Refresh();
      if (GetEditorPanel() != null)
      {
        GetEditorPanel().SetName(ViewSpec.Label);
      }

    }

    public override void DoLayout()
    {
      // base.DoLayout already resumes the form's layout; once the proxy is activated and an editor
      // panel exists, the form and the editor panel are resumed here as well.
      m_doccontent.BeginUpdates();
      base.DoLayout();
      if (m_hasActivated && GetEditorPanel() != null)
      {
        ControlUtilities.MonitoredResumeLayout(m_doccontent, m_suspendId);
        ControlUtilities.MonitoredResumeLayout(GetEditorPanel());
      }
    }
    protected override void doLayout()
    {
      // Before activation, or without an editor panel, the whole pass is skipped, including the
      // base pass.
      if (m_hasActivated && GetEditorPanel() != null)
      {
        m_doccontent.Refresh();
        base.doLayout();
      }
    }

    #region IWindowUpdate Members
    public override void SuppressUpdates()
    {
      base.SuppressUpdates();
    }    
    #endregion
  }
}

/*
 * A GuiSpecSystem that exposes an online version string as a text state property, registers a
 * preference group before the base system initializes, and starts its searches at Root.
 */
using System.ComponentModel;
using System.Windows.Forms;

using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui;

namespace Welvoro.Comm.Gui.Extensions
{
  public class AppGuiSpecSystem : GuiSpecSystem
  {
    private string m_onlineVersion = string.Empty;

    [Category("AppSystem")]
    [Description("")]
    [StateProperty(FieldTypes.Text)]
    public virtual string LatestApplicationVersionOnline
    {
      get { return (m_onlineVersion); }
      set { m_onlineVersion = value; }
    }

    [LaunchableMethodAttribute("System")]
    public override void InitializeSystem(ICommContext context)
    {
      // The explicit cast throws InvalidCastException if the "Preferences" entry is another type.
      IPreferencesComm pref = (IPreferencesComm)context.CurrentApplication["Preferences"];
      // Registers the preference group that holds the dialogs' checkbox states.
      bool initial = false;
      // The group is added before base.InitializeSystem runs, so it exists during the base setup.
      pref.AddGroup("General/DialogAuxKeys", initial, context);

      base.InitializeSystem(context);
    }

    public override void CloseSystem(ICommContext context)
    {
      base.CloseSystem(context);
    }

    protected override ICommBase getSearchStart()
    {
      return (Root);
    }
  }
}

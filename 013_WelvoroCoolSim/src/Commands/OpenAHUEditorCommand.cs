/*
 * Opens the AHU editor for the geometry object at the command's DataPath. The run override looks
 * that object up in the current document and stores it in the context under "SelectedCRAC". Only
 * after that does it build an AHUEditor from the same context and load it.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Setup;
using Welvoro.Comm.AtomLists;
using Welvoro.CoolSimRSFLib;
using Welvoro.RSFLib;
using RF = Welvoro.RSFLib;

using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.ViewSpecs;
using System.Windows.Forms;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Forms;

namespace Welvoro.CoolSim.Commands
{
  /// <summary>
  /// Open AHU Editor Command
  /// </summary>
  public class OpenAHUEditorCommand : ModelCommand
  {
    #region Ctor
    /// <summary>
    /// Constructor
    /// </summary>
    public OpenAHUEditorCommand()
    {
      this.CommandKey = "OpenAHUEditor";
      this.m_dataArgPropertyNames = "TargetPaths";
    }
    #endregion Ctor

    #region Methods
    /// <summary>
    /// Runs the Open AHU Editor Command
    /// </summary> 
    protected override void run(ICommBase sender, CommandEventArgs args)
    {
      IGeometryComm m_target;
      m_target = args.Context.CurrentDocument.FindObject<IGeometryComm>(DataPath, args.Context);
      // The item is stored before the AHUEditor is built, so the editor's constructor and Load can
      // read it from the context. The lookup result is stored as returned, so a path that finds
      // nothing leaves nothing usable under this key.
      args.Context.AddDataItem("SelectedCRAC", m_target);
      AHUEditor ae = new AHUEditor(args.Context);
      ae.Load();
    }
    #endregion Methods
  }
}

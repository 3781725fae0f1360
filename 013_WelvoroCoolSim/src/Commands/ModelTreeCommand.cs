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
using System.Windows;
using System.IO.Compression;

namespace Welvoro.CoolSim.Commands
{
  /// <summary>
  /// Open Model Tree Command
  /// </summary>
  public class ModelTreeCommand : ModelCommand
  {
    #region Ctor
    /// <summary>
    /// Constructor
    /// </summary>
    public ModelTreeCommand()
    {
      // Key under which this command is registered and fired; it must match the key used by menus
      // and callers.
      CommandKey = "ModelTree";
      // The target path is read from the command data under "TargetPaths"; DataPath below is
      // resolved from it.
      this.m_dataArgPropertyNames = "TargetPaths";

    }
    #endregion Constructor

    #region Methods
    /// <summary>
    /// The actual tasks performed by the command, firing will subsequently cause this method to be called.
    /// </summary>
    /// <param name="caller"></param>
    /// <param name="args"></param>
    public override void Run(ICommBase caller, CommandEventArgs args)
    {
      IGeometryComm m_target;

      // The looked-up object is not used below, so the model tree opens whether or not DataPath
      // resolves.
      m_target = args.Context.CurrentDocument.FindObject<IGeometryComm>(DataPath, args.Context);

      // The cast assumes the application is a container with a "GraphicsEngine" child of type
      // GraphicsComm; otherwise it throws before the tree opens.
      GraphicsComm graphicsEngine = (GraphicsComm)((IContainerComm)args.Context.CurrentApplication)["GraphicsEngine"];
      // Must run before ModelTree.Open so the tree can find the graphics view in the context under
      // "GraphicsViewPort".
      args.Context.AddDataItem("GraphicsViewPort", graphicsEngine);
      ModelTree.Open(args.Context);

    }
    #endregion Methods
  }
}

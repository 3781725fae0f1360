#pragma warning disable 109

using Welvoro.Comm.DataTypes ;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Utils;
using Welvoro.Graphics.Interfaces;
using Welvoro.Graphics.Model;
using Welvoro.Graphics.SmartSetup;
using Welvoro.CoolSimRSFLib;
using static Welvoro.CoolSim.Comms.Crac;
using Welvoro.RSFLib;
using Welvoro.RSFLib.Units;
using Welvoro.RSFLib.Command;
using System.Windows.Forms;
using Welvoro.Comm;
using Welvoro.Comm.Context;
using Welvoro.Comm.CommInterface;
using Welvoro.Comm.Components.System;
using Welvoro.Comm.Components.Units;
using Welvoro.Comm.Components;
using Welvoro.Comm.Components.Other;
using Welvoro.Comm.Packets;
using Welvoro.Comm.STMPacketHandlers;
using Welvoro.Comm.Gui.Tasks;
using Welvoro.Comm.Gui;


namespace Welvoro.CoolSim.Scripts
{
    /// <summary>
    /// The attribute's name is the key the host uses to find and run this script, so renaming it
    /// changes how callers must refer to it; this part of the class adds nothing else.
    /// </summary>
    [CompiledScript("GeneratePara")]
    public partial class GeneratePara : CompiledScriptEntry
    {
    }
}

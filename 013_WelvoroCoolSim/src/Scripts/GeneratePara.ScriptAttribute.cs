#pragma warning disable 109

using Welvoro.Comm.Graphics;
using Welvoro.Comm.Utils;
using Welvoro.Graphics.Interfaces;
using Welvoro.CoolSimRSFLib;
using static Welvoro.CoolSim.Comms.Crac;
using Welvoro.RSFLib;
using System.Windows.Forms;
using Welvoro.Comm;
using Welvoro.Comm.Context;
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

using Microsoft.VisualBasic;
using Microsoft.CSharp;
using Welvoro.RSFLib;
using Welvoro.CoolSimRSFLib;
using Welvoro.Comm.Utils;
using Welvoro.Comm;
using Welvoro.Comm.AppSys;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.GlobalData;
using Welvoro.CoolSim;
using Welvoro.CoolSim.Scripts;
using Welvoro.CoolSim.Gui;
using static Welvoro.PublicUtility.VectorExtensions;


namespace Welvoro.CoolSim.Scripts
{
    public partial class SupplementalCoolerEditorRefresh : CompiledScriptEntry
    {
        /// <summary>
        /// Parameterless constructor that only chains to the CompiledScriptEntry base; any setup
        /// the refresh needs has to happen outside this constructor.
        /// </summary>
        public SupplementalCoolerEditorRefresh()
        : base()
        {
        }
    }
}

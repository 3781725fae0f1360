using Welvoro.Comm.Utils;
using Microsoft.CSharp.RuntimeBinder;
using Binder = Microsoft.CSharp.RuntimeBinder.Binder;
using System.Linq.Expressions;
using System.Reflection;
using System.Runtime.CompilerServices;
using Welvoro.Comm;
using Welvoro.Comm.CRI;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Renderers;
using Welvoro.Comm.Rsf;
using Welvoro.Gui;
using Welvoro.CoolSimRSFLib;
using Welvoro.RSFLib;
using Welvoro.Graphics;

namespace Welvoro.CoolSim.Scripts
{
    public partial class SupplementalCoolerEditorApply : CompiledScriptEntry
    {
        /// <summary>
        /// Kept public and parameterless; the script is registered by the attribute's string, so
        /// renaming this class leaves the registered name unchanged.
        /// </summary>
        public SupplementalCoolerEditorApply()
        {
            // default constructor
        }
    }
}

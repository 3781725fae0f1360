using System.Windows;
using System.Windows.Forms;
using Welvoro;
using Welvoro.Std;
using Welvoro.Graphics.Interfaces;
using Welvoro.Extensions.Graphics;
using Welvoro.Extensions.Graphics.Geometry;
using Welvoro.Comm;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Constants;
using Welvoro.Comm.Configuration;
using Welvoro.Comm.Context;
using Welvoro.Comm.EventModel;
using Welvoro.Comm.Log;
using Welvoro.Comm.Dependency;
using Welvoro.Comm.Drawing;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Views;
using Microsoft.VisualBasic;
using Welvoro.CoolSim;
using Welvoro.CoolSim.Constants;
using Welvoro.CoolSim.ClnParts;
using Welvoro.CoolSim.Measures;
using Welvoro.CoolSim.Resources;
using Welvoro.CoolSim.ModResults;
using Welvoro.CoolSim.FortStack;
using System.Windows.Media.Animation;
using System.Xaml;
using Microsoft.Win32;
using Welvoro.CoolSim.Utils;
using Welvoro.CoolSim.ChillerBdlDrawing;
using Welvoro.CoolSim.ChillerModePlot;
using Welvoro.CoolSim.Gui.Dialogs;
using Welvoro.CoolSim.Gui.Views;
using Welvoro.RSFLib;
using Welvoro.CoolSimRSFLib;
using System.Runtime.CompilerServices;
using Microsoft.CSharp.RuntimeBinder;



namespace Welvoro.CoolSim.Scripts
{
    public partial class RackEditorValidate : Welvoro.Comm.Utils.CompiledScriptEntry
    {
        /// <summary>
        /// Left empty; the script host creates the entry through this public constructor with no
        /// arguments, so it has to stay parameterless.
        /// </summary>
        public RackEditorValidate()
        {
            
        }
    }
}

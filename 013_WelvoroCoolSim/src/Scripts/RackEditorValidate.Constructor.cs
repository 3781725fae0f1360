/*
 * Supplies the public parameterless constructor for the partial RackEditorValidate script class,
 * which derives from CompiledScriptEntry.
 */
using System.Windows;
using System.Windows.Forms;
using Welvoro;
using Welvoro.Graphics.Interfaces;
using Welvoro.Comm;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Interfaces;
using Microsoft.VisualBasic;
using Welvoro.CoolSim;
using System.Windows.Media.Animation;
using System.Xaml;
using Microsoft.Win32;
using Welvoro.RSFLib;
using Welvoro.CoolSimRSFLib;
using System.Runtime.CompilerServices;
using Microsoft.CSharp.RuntimeBinder;



namespace Welvoro.CoolSim.Scripts
{
    public partial class RackEditorValidate : Welvoro.Comm.Utils.CompiledScriptEntry
    {
        /// <summary>
        /// The body is empty, so any setup on creation comes from field initializers or from the
        /// implicit call to the parameterless CompiledScriptEntry constructor.
        /// </summary>
        public RackEditorValidate()
        {
            
        }
    }
}

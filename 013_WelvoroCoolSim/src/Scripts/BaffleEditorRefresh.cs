/*
 * Decides whether the compiled script may run: the rule action must be PostRefreshValues, the
 * Target object must be an EditorViewSpec, and the front copy from that target's GUI aid must be a
 * Baffle. The checks run in that order, and once one fails the later ones are skipped.
 */
using Welvoro;
using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Graphics;
using Welvoro.Graphics.Interfaces;
using Welvoro.Comm.Utils;
using System.IO.Compression;
using System.Windows.Threading;
using System.Windows.Controls;
using System.Windows;
using System.Windows.Forms;
using System.Windows.Media.Media3D;
using Welvoro.CoolSimRSFLib;
using Welvoro.CoolSim;
using Welvoro.RSFLib;
using Microsoft.CSharp.RuntimeBinder;

namespace Welvoro.CoolSim.Scripts {
    [CompiledScript("BaffleEditorRefresh")]
    public partial class BaffleEditorRefresh : CompiledScriptEntry {
        public override bool CanRun(ICommContext context) {
            bool cancel = false;
            dynamic ruleAction = context.GetDataItem("RuleAction");
            // The static object.Equals compares strings by value, so a null or different rule
            // action cancels the run.
            if (!Equals(ruleAction, "PostRefreshValues")) {
                cancel = true;
            }
            dynamic target = context.GetObject("Target");
            if (!cancel && !CommFactory.IsOfType(target.GetType(), "EditorViewSpec")) {
                cancel = true;
            }
            // The target's GUI aid is only cast and queried once the target is known to be an
            // EditorViewSpec.
            if (!cancel) {
                dynamic frontCopy = ((IGuiSetupAid)target.GetGuiAid()).GetFrontCopy(context);
                if (!CommFactory.IsOfType(frontCopy.GetType(), "Baffle")) {
                    cancel = true;
                }
            }
            return !cancel;
        }
    }
}

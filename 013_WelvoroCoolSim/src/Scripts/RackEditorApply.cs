/*
 * Decides whether the script may run, requiring in order that the context's RuleAction is
 * "ApplyValues", the Target is an EditorViewSpec, and its GUI aid's front copy is a RackRow; once
 * one test fails, later type tests are skipped.
 */
using System.Windows.Forms;
using Welvoro.Comm;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Interfaces;
namespace Welvoro.CoolSim.Scripts
{
    [CompiledScript("RackEditorApply")]
    public partial class RackEditorApply : CompiledScriptEntry
    {
        public override bool CanRun(Welvoro.Comm.Context.ICommContext context)
        {
            bool cannotRun = false;
            dynamic action = context.GetDataItem("RuleAction");
            
            // A null or non-string action fails this comparison.
            if (!Equals(action, "ApplyValues")) {
                cannotRun = true;
            }
            
            dynamic target = context.GetObject("Target");
            if (!cannotRun && !CommFactory.IsOfType(target.GetType(), "EditorViewSpec")) {
                cannotRun = true;
            }

            if (!cannotRun) {
                IGuiSetupAid guiAid = target.GetGuiAid();
                // Reached only after Target passed the EditorViewSpec check.
                dynamic editor = guiAid.GetFrontCopy(context);
                if (!CommFactory.IsOfType(editor.GetType(), "RackRow")) {
                    cannotRun = true;
                }
            }
            return !cannotRun;
        }
        
    }
}

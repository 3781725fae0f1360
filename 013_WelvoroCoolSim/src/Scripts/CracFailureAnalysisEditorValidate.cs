/*
 * Validates editor changes for a crac failure analysis setup. CanRun lets the rule run only for
 * the "ValidateValues" action on an EditorViewSpec target. DoWork then reads which editor view
 * changed and, when the front copy is a CracFailureAnalysisComm, sets temporary GUI flags or
 * enables run settings for the matching crac and index.
 */
using System;
using Welvoro.CoolSim.Comms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Gui.Interfaces;
using static Welvoro.Comm.Utils.Py;
using System.Collections.Generic;
namespace Welvoro.CoolSim.Scripts
{
    [CompiledScript("CracFailureAnalysisEditorValidate")]
    public class CracFailureAnalysisEditorValidate : CompiledScriptEntry
    {
        public override bool CanRun(ICommContext context)
        {
            // Rule runs only when values are validated on an editor view spec.
            // Ignore other actions such as button click repaints.
            bool cannotRun = false;

            var action = context.GetDataItem("RuleAction");
            if (!Equals(action, "ValidateValues"))
            {
                cannotRun = true;
            }

            var target = context.GetObject("Target");     
            // The && short-circuit means the target's type is only checked when the action already
            // matched.
            if (!cannotRun && !CommFactory.IsOfType(target.GetType(), "EditorViewSpec"))
            {
                cannotRun = true;
            }

            return !cannotRun;
        }

        public override void DoWork(ICommContext context)
        {
            var currentApp = context.CurrentApplication;
            var currentMainApp = context.CurrentMainApplication;
            dynamic rootDocument = currentApp.Session.CurrentContext.CurrentRootDocument;
            dynamic target = context.GetObject("Target");
            IGuiSetupAid guiAid = target.GetGuiAid();
            context.GetObject("MainView");
            dynamic editorView = context.GetObject("ViewThatChanged");
            // The front copy's type decides whether anything below runs at all.
            var frontCopy = guiAid.GetFrontCopy(context);

            if (CommFactory.IsOfType(frontCopy.GetType(), "CracFailureAnalysisComm"))
            {
                if (editorView != null)
                {
                    var commName = editorView.Name;
                    if (Equals(commName, "Variations"))
                    {
                        // Changing variations only asks the editor to refresh everything.
                        EditorAid.Temp(guiAid, "RefreshAll", context).Value = true;
                    }
                    if (Equals(commName, "UseCracFailureAnalysis"))
                    {
                        // TurnedOn becomes true only when the raw value equals boxed true, so null
                        // or any other value gives false.
                        EditorAid.Temp(guiAid, "TurnedOn", context).Value = Equals(editorView.ProxyRawValue, true);
                        EditorAid.Temp(guiAid, "RefreshAll", context).Value = true;
                    }
                    // The explicit cast throws if the runtime result is not a List<Crac>.
                    var cracs = (List<Crac>)rootDocument.GetActiveChildrenUnderRoot<Crac>(context);
                    foreach (var crac in cracs)
                    {
                        // Each crac is matched against four names: its name followed by Str of
                        // index 0 to 3.
                        for (int Index = 0; Index < 4; Index++)
                        {
                            if (Equals(commName, crac.Name + Str(Index)))
                            {
                                // Settings are enabled unless the raw value equals false exactly,
                                // so a null value still enables them.
                                CracFailureAnalysisEditor.EnableRunSettings(guiAid, crac.Name, Index, !Equals(editorView.ProxyRawValue, false), context);
                            }
                        } // for Index...
                    } // foreach...
                }
            }
        }
    }
}

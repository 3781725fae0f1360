/*
 * Gates and runs a validation step for a grill editor. CanRun accepts only a "ValidateValues" rule
 * action on an EditorViewSpec target. DoWork reads the target's front copy and returns unless that
 * copy is a Grill. It then turns the name of the view that changed into flags set on the target's
 * setup aid through EditorAid.Temp.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Scripts {
    [CompiledScript("GrillEditorValidate")]
    public class GrillEditorValidate : CompiledScriptEntry {

        public override bool CanRun(ICommContext context) {

            bool Suppress = false;

            dynamic RuleAction = context.GetDataItem("RuleAction");

            if (!Equals(RuleAction, "ValidateValues")) {
                Suppress = true;
            }

            dynamic Target = context.GetObject("Target");

            // The type check runs only when the action matched, so Target.GetType is not called
            // for other actions.
            if (!Suppress && !CommFactory.IsOfType(Target.GetType(), "EditorViewSpec")) {
                Suppress = true;
            }

            return !Suppress;
        }

        public override void DoWork(ICommContext context) {

            dynamic Target = context.GetObject("Target");

            IGuiSetupAid Temp = (IGuiSetupAid)Target.GetGuiAid();
            dynamic Copy = Temp.GetFrontCopy(context);

            // Copies of any other type leave every flag untouched.
            if (!CommFactory.IsOfType(Copy.GetType(), "Grill")) {
                return;
            }

            dynamic ViewThatChanged = context.GetObject("ViewThatChanged");

            // With no changed view, no flag is set, not even RefreshAll.
            if (ViewThatChanged != null) {
                if (Equals(ViewThatChanged.Name, "GrilleLocation")) {
                    EditorAid.Temp(Temp, "GrilleLocationHasChanged", context).Value = true;
                    EditorAid.Temp(Temp, "DoRepair", context).Value = true;
                }
                else if (Equals(ViewThatChanged.Name, "GrillePlane")) {
                    EditorAid.Temp(Temp, "GrillePlaneHasChanged", context).Value = true;
                    EditorAid.Temp(Temp, "DoRepair", context).Value = true;
                }
                else {
                    // The six start and end coordinate names ask for a repair only, with no
                    // location or plane flag.
                    dynamic sx = Equals(ViewThatChanged.Name, "Start Point X") || Equals(ViewThatChanged.Name, "Start Point Y") || Equals(ViewThatChanged.Name, "Start Point Z");

                    dynamic ex = Equals(ViewThatChanged.Name, "End Point X") || Equals(ViewThatChanged.Name, "End Point Y") || Equals(ViewThatChanged.Name, "End Point Z");

                    if (sx || ex) {
                        EditorAid.Temp(Temp, "DoRepair", context).Value = true;
                    }
                }

                // Reached for every non-null changed view, including names that match none of the
                // cases above.
                EditorAid.Temp(Temp, "RefreshAll", context).Value = true;
            }
        }
    }
}

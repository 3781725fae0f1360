/*
 * Handles a change event from the rack-row editor by reading the changed control's name and
 * reacting to it. It fetches the target, its front copy and the changed view from the context, and
 * acts only when a view changed and the copy is a RackRow. Most branches set named temporary flags
 * on the target through EditorAid.Temp, chiefly RefreshAll. Some branches also edit the copy
 * directly: swapping alignment, flow or row direction, and recoloring ducts. The rack-number pick
 * and a cancelled Rack Builder set DiscontinueEventProcessing on the target.
 */
using System.Drawing;

using Welvoro.Comm.Gui.Interfaces;

using Welvoro.Comm.Base;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Graphics;

using Welvoro.Comm.Context;

namespace Welvoro.CoolSim.Scripts
{
    public partial class RackEditorValidate: CompiledScriptEntry
    {
        /// <summary>
        /// Returns nothing; its whole effect is the flags, data and properties it sets on the
        /// target and the changes it makes to the copy. It does nothing when no view changed or
        /// when the copy is not a RackRow.
        /// </summary>
        public override void DoWork(ICommContext context)
        {
            // Declared dynamic, so Session and the members below it are resolved at run time
            // rather than checked at compile time.
            dynamic current = context.CurrentApplication;
            var currentMain = context.CurrentMainApplication;

            var rootDocument = current.Session.CurrentContext.CurrentRootDocument;
            dynamic targetObject = context.GetObject("Target");
            IGuiSetupAid target = targetObject.GetGuiAid();
            var mainView = context.GetObject("MainView");
            dynamic viewThatChanged = context.GetObject("ViewThatChanged");
            // Several branches below change this copy, not the target itself, so their changes
            // live on the copy until the editor applies it.
            dynamic lSpec = target.GetFrontCopy(context);
            // The type is checked by name through CommFactory, so any other front-copy type makes
            // the event a no-op.
            if (viewThatChanged != null && CommFactory.IsOfType(lSpec.GetType(), "RackRow"))
            {
                context.CurrentApplication.IsRunningInAdminMode(context);
                context.CurrentApplication.IsRunningInDebugMode(context);
                context.CurrentApplication.IsRunningInBetaMode(context);
                var name = viewThatChanged.Name;
                // Names are matched exactly, case included. A name that no branch matches falls
                // through to the final else, which only handles size and point fields.
                if (Equals(name, "Rotate Clockwise"))
                {
                    // RotateNum counts clockwise quarter turns, so counter-clockwise is 3, since
                    // three clockwise quarters equal one counter-clockwise turn, and 180 degrees
                    // is 2.
                    EditorAid.Temp(target, "RotateNum", context).Value = 1;
                    EditorAid.Temp(target, "RefreshAll", context).Value = true;
                }
                else if (Equals(name, "Rotate Counter Clockwise"))
                {
                    EditorAid.Temp(target, "RotateNum", context).Value = 3;
                    EditorAid.Temp(target, "RefreshAll", context).Value = true;
                }
                else if (Equals(name, "Rotate 180"))
                {
                    EditorAid.Temp(target, "RotateNum", context).Value = 2;
                    EditorAid.Temp(target, "RefreshAll", context).Value = true;
                }
                else if (Equals(name, "Swap Alignment"))
                {
                    // The swap is applied to the copy at once. The pending flag records that it
                    // has happened, alongside the refresh request.
                    lSpec.SwapAlignment(context);
                    EditorAid.Temp(target, "RefreshAll", context).Value = true;
                    EditorAid.Temp(target, "Swap Alignment Pending", context).Value = true;
                }
                else if (Equals(name, "Swap Flow"))
                {
                    lSpec.ReverseFlowDirection(context);
                    EditorAid.Temp(target, "RefreshAll", context).Value = true;
                }
                else if (Equals(name, "Swap Row Direction"))
                {
                    lSpec.ReverseRowDirection(context);
                    EditorAid.Temp(target, "RefreshAll", context).Value = true;
                }
                else if (Equals(name, "Vertical Exhaust Duct"))
                {
                    EditorAid.Temp(target, "RefreshAll", context).Value = true;
                }
                else if (Equals(name, "Default Duct Color"))
                {
                    // Existing ducts are recolored only while the vertical exhaust duct option is
                    // truthy in the Python sense. Otherwise a new default color leaves every
                    // current duct unchanged.
                    if (Py.Truth(lSpec.VerticalExhaustDuct.Value))
                    {
                        foreach (var rack in lSpec.Racks)
                        {
                            foreach (var duct in rack.Ducts)
                            {
                                // All four channels, alpha included, are copied one by one, so
                                // every duct of every rack ends up with exactly the default color.
                                duct.Color.R.Value = lSpec.DefaultDuctColor.R.Value;
                                duct.Color.G.Value = lSpec.DefaultDuctColor.G.Value;
                                duct.Color.B.Value = lSpec.DefaultDuctColor.B.Value;
                                duct.Color.A.Value = lSpec.DefaultDuctColor.A.Value;
                            }
                        }
                    }
                }
                else if (Equals(name, "Cable Cutout Button"))
                {
                    // The cable-cutouts container is deactivated and then given a minimal reset.
                    // No refresh flag is set for this case.
                    dynamic cableCutouts = target.GetContainerViewSpec("Cable Cutouts", context);
                    cableCutouts.Activate(context, false);
                    cableCutouts.MinimalReset(context, true);
                }
                else if (Equals(name, "Rack Builder"))
                {
                    // The copy is put into the context under "Component" before the form is
                    // constructed and loaded, because the form receives only the context.
                    context.AddDataItem("Component", lSpec);
                    Forms.RackBuilder pan = new Forms.RackBuilder(context);
                    // Applied is read right after Load returns.
                    pan.Load();
                    // Flags are set only when the builder reports Applied; closed without applying,
                    // the event stops here, so the editor neither writes the row nor marks it.
                    target.DiscontinueEventProcessing = !pan.Applied;
                    if (pan.Applied)
                    {
                        EditorAid.Temp(target, "Rack Editor used", context).Value = true;
                        EditorAid.Temp(target, "Rack Builder Flag Check", context).Value = true;
                        EditorAid.Temp(target, "Individual Value Changed", context).Value = true;
                        // Individual specification is switched on in two places, on the copy and
                        // as target data, so both agree after a build.
                        lSpec.IndividualRackSpecification.Value = true;
                        target.SetData("Individual Rack Specification", true, context);
                        EditorAid.Temp(target, "RefreshAll", context).Value = true;
                        // The fields show the built racks before the edit is applied.
                        target.ScriptRequestsRefreshFromCopy = true;
                    }
                }
                else if (Equals(name, "Cable Cutouts Individual Rack Specification"))
                {
                    EditorAid.Temp(target, "Individual Cutout Value Changed", context).Value = true;
                    EditorAid.Temp(target, "RefreshAll", context).Value = true;
                }
                else if (Equals(name, "Individual Rack Specification"))
                {
                    EditorAid.Temp(target, "Individual Value Changed", context).Value = true;
                    EditorAid.Temp(target, "RefreshAll", context).Value = true;
                }
                else if (Equals(name, "Estimate Button"))
                {
                    // Requests an estimate. The heat-load and expected-temperature-rise fields
                    // below raise the same flag.
                    EditorAid.Temp(target, "Estimate Button Pressed", context).Value = true;
                    EditorAid.Temp(target, "RefreshAll", context).Value = true;
                }
                else if (Equals(name, "NumberOfRacks"))
                {
                    // A new rack count flags a translation change and a repair together with the
                    // refresh.
                    EditorAid.Temp(target, "TranslationChanged", context).Value = true;
                    EditorAid.Temp(target, "DoRepair", context).Value = true;
                    EditorAid.Temp(target, "RefreshAll", context).Value = true;
                }
                else if (Equals(name, "Rack Number"))
                {                      
                    // A pick only shows the picked rack: the fields still hold the last pick's values, so
                    // nothing is applied (or marked) and the fields are refreshed from the copy.
                    EditorAid.Temp(target, "Rack Number", context).Value = Py.Str(context.GetDataItem("ValueOfViewThatChanged"));
                    // The value picked is read from the control, and may be either a display label
                    // or a raw value.
                    dynamic pickedValue = context.GetDataItem("ValueOfViewThatChanged");
                    // A string pick is a display label; any other value is treated as a raw value.
                    if(pickedValue is string)
                    {
                        if (Equals(pickedValue, "All"))
                        {
                            // "All" maps to index 0, the same index as the label "1".
                            EditorAid.Temp(target, "LastRackNum", context).Value = 0;
                        }
                        else
                        {
                            // Labels are 1-based and LastRackNum is 0-based, so picking "3" stores
                            // 2. A label that is neither "All" nor numeric makes short.Parse
                            // throw.
                            EditorAid.Temp(target, "LastRackNum", context).Value = short.Parse(pickedValue) - 1;
                        }

                    }
                    else
                    {
                        // A non-string pick is stored unchanged, without the -1 shift.
                        EditorAid.Temp(target, "LastRackNum", context).Value = pickedValue;
                    }
                    
                    EditorAid.Temp(target, "RefreshAll", context).Value = true;
                    target.ScriptRequestsRefreshFromCopy = true;
                    // Stopping here means the pick is neither written to the row nor marked as an
                    // edit.
                    target.DiscontinueEventProcessing = true;
                }
                else if (Equals(name, "Local Heat Load"))
                {
                    // Editing the local heat load triggers the estimate as if the Estimate Button
                    // had been pressed.
                    EditorAid.Temp(target, "Estimate Button Pressed", context).Value = true;
                    EditorAid.Temp(target, "RefreshAll", context).Value = true;
                }
                else if (Equals(name, "heat rejected by liquid"))
                {
                    EditorAid.Temp(target, "RefreshAll", context).Value = true;
                }
                else if (Equals(name, "Local Temperature Rise"))
                {
                    EditorAid.Temp(target, "RefreshAll", context).Value = true;
                }
                else if (Equals(name, "Local Expected Temperature Rise"))
                {
                    EditorAid.Temp(target, "Estimate Button Pressed", context).Value = true;
                    EditorAid.Temp(target, "RefreshAll", context).Value = true;
                }
                else
                {
                    // Size and point fields only set a change flag, with no refresh request. Any
                    // other unmatched name is ignored.
                    if (Equals(name, "Local Rack Size X") || Equals(name, "Local Rack Size Y") || Equals(name, "Local Rack Size Z"))
                    {
                        EditorAid.Temp(target, "SizeChanged", context).Value = true;
                    }
                    else if (Equals(name, "Start Point X") || Equals(name, "Start Point Y") || Equals(name, "Start Point Z"))
                    {
                        // Start and end points both feed the same TranslationChanged flag, so a
                        // later reader cannot tell which end moved.
                        EditorAid.Temp(target, "TranslationChanged", context).Value = true;
                    }
                    else if (Equals(name, "End Point X") || Equals(name, "End Point Y") || Equals(name, "End Point Z"))
                    {
                        EditorAid.Temp(target, "TranslationChanged", context).Value = true;
                    }
                }
            }
        }
    }
}

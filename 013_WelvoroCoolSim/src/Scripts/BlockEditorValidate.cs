/*
 * Decides whether a block editor's value-validation rule applies, then reacts to whichever editor
 * view changed on a block front copy. CanRun gates the work: the rule action must be
 * "ValidateValues", the target must be an EditorViewSpec, and its GUI aid's front copy must not be
 * a PDU. DoWork reads the changed view's name, command and new value from the context and
 * dispatches on the name. Depending on the view, it refills a selected-point chart, replaces the
 * object with a new type built from type properties, rotates the copy, or sets temp flags. It ends
 * by setting the aid's refresh flags.
 */
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Utils;


namespace Welvoro.CoolSim.Scripts {
    [CompiledScript("BlockEditorValidate")]
    public class BlockEditorValidate : CompiledScriptEntry {

        /// <summary>
        /// The checks run in order and a single flag short-circuits them, so GetGuiAid and
        /// GetFrontCopy are reached only once the earlier checks pass. For example, a target that
        /// is not an EditorViewSpec never has its GUI aid touched.
        /// </summary>
        public override bool CanRun(ICommContext context) {
            bool notApplicable = false;
            dynamic scriptAction = context.GetDataItem("RuleAction");
            if (!Equals(scriptAction, "ValidateValues")) {
                notApplicable = true;
            }
            dynamic target = context.GetObject("Target");
            if (!notApplicable && !CommFactory.IsOfType(target.GetType(), "EditorViewSpec")) {
                notApplicable = true;
            }
            // The front copy is fetched only when the earlier checks passed; otherwise it stays
            // null and the PDU test below is skipped by the && short-circuit.
            dynamic frontCopy = notApplicable ? null : ((IGuiSetupAid)target.GetGuiAid()).GetFrontCopy(context);
            if (!notApplicable && CommFactory.IsOfType(frontCopy.GetType(), "PDU")) {
                notApplicable = true;
            }
            return !notApplicable;
        }

        public override void DoWork(ICommContext context) {
            dynamic app = context.CurrentApplication, currMainApp = context.CurrentMainApplication;
            dynamic rootDocument = app.Session.CurrentContext.CurrentRootDocument;
            dynamic inst = context.GetObject("Target");
            IGuiSetupAid guiAid = (IGuiSetupAid)inst.GetGuiAid();
            object target = context.GetObject("MainView");
            dynamic frontCopy = guiAid.GetFrontCopy(context);
            // Only block front copies are handled; any other type leaves the call with no effect.
            if (CommFactory.IsOfType(frontCopy.GetType(), "IBlock")) {
                dynamic viewThatChanged = context.GetObject("ViewThatChanged");
                dynamic valueOfViewThatChanged = context.GetDataItem("ValueOfViewThatChanged");
                dynamic viewCommandName = context.GetDataItem("ViewCommandName");
                // With no changed view in the context, nothing happens.
                if (viewThatChanged != null) {
                    dynamic viewName = viewThatChanged.Name;
                    if (Equals(viewName, "Vertex List Advanced")) {
                        // A "Selected" command replaces the selected-point chart's points with one
                        // duplicate of the list's current selection. It then asks for a refresh
                        // from the copy rather than a plain refresh.
                        if (Equals(viewCommandName, "Selected")) {
                            guiAid.GetCachedViewSpec("Vertex Display", context);
                            dynamic outputChart = guiAid.GetCachedViewSpec("Vertex Chart Selected Point", context);
                            dynamic vertexList = guiAid.GetCachedViewSpec("Vertex List Advanced", context);
                            dynamic lineData = outputChart.GetChartLineData();
                            // Clearing first keeps the chart holding only the latest selection
                            // instead of accumulating earlier ones.
                            lineData.Points.ClearAll();
                            dynamic points = vertexList.GetSelectedList(context);
                            lineData.Points.Add(points.Duplicate(points.Name));
                            guiAid.IsSynching(context);
                            guiAid.ScriptRequestsRefresh = false;
                            guiAid.ScriptRequestsRefreshFromCopy = true;
                        }
                        else if (Equals(viewCommandName, "ValueChanged")) {
                            guiAid.ScriptRequestsRefresh = false;
                            guiAid.ScriptRequestsRefreshFromCopy = false;
                        }
                    }
                    else {
                        if (Equals(viewName, "BlockType")) {
                            dynamic currentBlockType = frontCopy.BlockType.ToString();
                            dynamic refViewValue = valueOfViewThatChanged;
                            Dictionary<string, string> typePropValues = new Dictionary<string, string>();
                            // X and Z translations are always carried over to a replacement
                            // object, and Y is added per case below.
                            List<string> propertyNames = new List<string>();
                            propertyNames.Add("Transform.Translation.X");
                            propertyNames.Add("Transform.Translation.Z");

                            // Choosing "CableTrayOH" builds a RectangularBlock keyed by BlockType
                            // and carries X, Y and Z.
                            if (Equals(refViewValue, "CableTrayOH")) {
                                string newType = "Welvoro.CoolSim.Comms.RectangularBlock";
                                typePropValues[viewName] = refViewValue;
                                string newId = DefaultsStateApplier.GetIdForTypeProps(newType, typePropValues);
                                propertyNames.Add("Transform.Translation.Y");
                                guiAid.CreateAndAddNewObject(newId, typePropValues, propertyNames, context);
                            }
                            else if (Equals(refViewValue, "CableTrayUF")) {
                                string newType = "Welvoro.CoolSim.Comms.RectangularBlock";
                                typePropValues[viewName] = refViewValue;
                                string newId = DefaultsStateApplier.GetIdForTypeProps(newType, typePropValues);
                                guiAid.CreateAndAddNewObject(newId, typePropValues, propertyNames, context);
                            }
                            else {
                                // Any other new value replaces the object only when leaving a
                                // cable tray type. For example, going from "CableTrayOH" to
                                // another type creates a RectangularBlock with that BlockType and
                                // keeps X, Y and Z. Going between two non-tray types creates
                                // nothing.
                                if (Equals(currentBlockType, "CableTrayUF") || Equals(currentBlockType, "CableTrayOH")) {
                                    string newType = "Welvoro.CoolSim.Comms.RectangularBlock";
                                    typePropValues[viewName] = refViewValue;
                                    string newId = DefaultsStateApplier.GetIdForTypeProps(newType, typePropValues);
                                    propertyNames.Add("Transform.Translation.Y");
                                    guiAid.CreateAndAddNewObject(newId, typePropValues, propertyNames, context);
                                }
                            }
                            // This flag is set whether or not a replacement object was created.
                            EditorAid.Temp(guiAid, "DoImmediateRepair", context).Value = true;
                        }
                        else if (Equals(viewName, "BlockShape") || Equals(viewName, "Irregular") || Equals(viewName, "Regular")) {
                            dynamic shape;
                            // When BlockShape itself changed, its stored data may not yet hold the
                            // new value, so the changed value is used; the toggles read the stored
                            // shape instead.
                            if (Equals(viewName, "BlockShape")) {
                                shape = valueOfViewThatChanged;
                            }
                            else {
                                shape = EditorAid.Data(guiAid, "BlockShape", context).Value;
                            }
                            dynamic blockType = EditorAid.Data(guiAid, "BlockType", context).Value;
                            Dictionary<string, string> typePropValues = new Dictionary<string, string>();
                            // The current block type is kept on the rebuilt object, whichever
                            // shape is chosen.
                            typePropValues["BlockType"] = (string)blockType;
                            string newType = "";

                            if (Equals(shape, "Rectangular")) {
                                newType = "Welvoro.CoolSim.Comms.RectangularBlock";
                            }
                            else if (Equals(shape, "Cylindrical")) {
                                newType = "Welvoro.CoolSim.Comms.CylindricalBlock";
                                dynamic vertical = EditorAid.Data(guiAid, "Vertical", context);
                                EditorAid.Data(guiAid, "Horizontal", context);
                                dynamic plane = EditorAid.Data(guiAid, "Plane", context);
                                // The cylinder axis is Y when Vertical is truthy. Otherwise it is
                                // X for the "Y-Z" plane, and Z for any other plane.
                                if (Py.Truth(vertical.Value)) {
                                    typePropValues["CylinderAxis"] = "Y";
                                }
                                else if (Equals(plane.Value, "Y-Z")) {
                                    typePropValues["CylinderAxis"] = "X";
                                }
                                else {
                                    typePropValues["CylinderAxis"] = "Z";
                                }
                            }
                            else if (Equals(shape, "Polygonal")) {
                                dynamic isRegular;
                                // On a shape change, regularity comes from the stored Regular
                                // data. On a toggle, it follows which view was toggled: Regular
                                // gives a regular polygon and Irregular gives an irregular one,
                                // whatever the toggle's value.
                                if (Equals(viewName, "BlockShape")) {
                                    isRegular = EditorAid.Data(guiAid, "Regular", context).Value;
                                }
                                else {
                                    isRegular = Equals(viewName, "Regular");
                                }
                                if (Py.Truth(isRegular)) {
                                    newType = "Welvoro.CoolSim.Comms.RegularPolygonBlock";
                                }
                                else {
                                    newType = "Welvoro.CoolSim.Comms.IrregularPolygonBlock";
                                }
                            }
                            else {
                                // Any unrecognised or missing shape falls back to a rectangular
                                // block.
                                newType = "Welvoro.CoolSim.Comms.RectangularBlock";
                            }

                            List<string> propertyNames = new List<string>();
                            propertyNames.Add("Transform.Translation.X");
                            // Y translation is carried over in every case except an Irregular
                            // toggle, which keeps only X and Z.
                            if (!Equals(viewName, "Irregular")) {
                                propertyNames.Add("Transform.Translation.Y");
                            }
                            propertyNames.Add("Transform.Translation.Z");
                            string newId = DefaultsStateApplier.GetIdForTypeProps(newType, typePropValues);
                            guiAid.CreateAndAddNewObject(newId, typePropValues, propertyNames, context);
                            EditorAid.Temp(guiAid, "DoImmediateRepair", context).Value = true;
                            // After rebuilding, the editor is asked to refresh from the front copy
                            // so the new object's values show.
                            guiAid.ScriptRequestsRefreshFromCopy = true;
                        }
                        else if (Equals(viewName, "Rotate Clockwise")) {
                            // All three rotate buttons turn the front copy about the Y axis
                            // (0,1,0). Clockwise passes 270 degrees, counter clockwise passes 90,
                            // and "Rotate 180" passes 180.
                            frontCopy.RotateObject(new CBTriple<double>(0, 1, 0), 270.0, context);
                            // The aid is synched after the rotation and before the refresh
                            // request, so the refresh reads the rotated copy.
                            guiAid.IsSynching(context);
                            guiAid.ScriptRequestsRefreshFromCopy = true;
                        }
                        else if (Equals(viewName, "Rotate Counter Clockwise")) {
                            frontCopy.RotateObject(new CBTriple<double>(0, 1, 0), 90.0, context);
                            guiAid.IsSynching(context);
                            guiAid.ScriptRequestsRefreshFromCopy = true;
                        }
                        else if (Equals(viewName, "Rotate 180")) {
                            frontCopy.RotateObject(new CBTriple<double>(0, 1, 0), 180.0, context);
                            guiAid.IsSynching(context);
                            guiAid.ScriptRequestsRefreshFromCopy = true;
                        }
                        else if (Equals(viewName, "Absolute Values")) {
                            // Only a temp flag is raised here; the copy itself is not changed
                            // before the refresh request.
                            EditorAid.Temp(guiAid, "AbsoluteValueChanged", context).Value = true;
                            guiAid.ScriptRequestsRefreshFromCopy = true;
                        }
                    }
                }
            }
        }
    }

}

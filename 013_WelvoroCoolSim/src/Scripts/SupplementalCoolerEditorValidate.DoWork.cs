/*
 * Reacts to a single changed control in a supplemental cooler editor by checking the changed
 * view's Name and running the matching branch. Most branches only set flags such as DoRepair,
 * RefreshAll or ChangeDefaults on the setup aid's temporary values. Others edit the front-copy
 * editor directly and then set ScriptRequestsRefreshFromCopy, or change the Performance data and
 * call RefreshValues. A name that no branch matches falls through to a plain repair request.
 */
using System;
using Welvoro.CoolSim.Interfaces;
using Welvoro.Comm.Base;
using Welvoro.CoolSim.Comms;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Graphics.Interfaces;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Graphics;
using static Welvoro.CoolSim.Comms.SupplementalCooler;

namespace Welvoro.CoolSim.Scripts
{
    public partial class SupplementalCoolerEditorValidate : CompiledScriptEntry
    {
        //=====================================================================
        public override void DoWork(ICommContext context)
        {
            dynamic application = context.CurrentApplication;
            object mainApplication = context.CurrentMainApplication;
            dynamic rootDocument = application.Session.CurrentContext.CurrentRootDocument;
            dynamic target = context.GetObject("Target");
            IGuiSetupAid guiSetupAid = target.GetGuiAid();
            object mainView = context.GetObject("MainView");
            dynamic viewThatChanged = context.GetObject("ViewThatChanged");
            // Branches below that edit guiEditor directly (rotation, cooling method, maker/model)
            // finish by setting ScriptRequestsRefreshFromCopy on the same aid.
            dynamic guiEditor = guiSetupAid.GetFrontCopy(context);
            
            //Only handle changes made in a SupplementalCooler editor
            if ((viewThatChanged == null) || !CommFactory.IsOfType(guiEditor.GetType(), "SupplementalCooler"))
                return;

            // Comparisons below use the static object.Equals, so a null name matches no branch and
            // reaches the final DoRepair request.
            dynamic name = viewThatChanged.Name;
            
            //Rotate the cooler clockwise
            if (Equals(name, "Rotate Clockwise"))
            {
                // The rotation changes the front copy, so the refresh flag is set afterwards.
                guiEditor.RotateSupCool(RotateDirection.Clockwise, context);
                guiSetupAid.ScriptRequestsRefreshFromCopy = true;
                return;
            }
            
            //Handle change to Number of Performance Data Settings
            else if (Equals(name, "NumberOfPerformanceDataPoints"))
            {
                // The point count is changed on the Performance data item itself: with 5 existing
                // points and a new value of 3, it is trimmed to 3. With a new value of 8, it is
                // expanded to 8. Equal counts leave it unchanged.
                dynamic performanceData = EditorAid.Data(guiSetupAid, "Performance", context);
                var existingNum = performanceData.GetNumDataPoints();
                var newNum = EditorAid.Temp(guiSetupAid, "NumberOfPerformanceDataPoints", context).Value;
                if (existingNum > newNum)
                    performanceData.TrimPerformanceDataItems(newNum);
                
                else if (existingNum < newNum)
                    performanceData.ExpandPerformanceDataItems(newNum);
                
            
                // Values are refreshed from the target because the data was edited without going
                // through the front copy.
                target.RefreshValues(context, true);
                return;
            }
    
             //Handle make cooling capcity copy
            else if (Equals(name, "Cooling Capacity Copy"))
            {
                // The temporary copy's value is written into the stored Cooling Capacity data. No
                // repair or refresh flag is set for this change.
                EditorAid.Data(guiSetupAid, "Cooling Capacity", context).Value = EditorAid.Temp(guiSetupAid, "Cooling Capacity Copy", context).Value;
                return;
            }
            
            //Any change to an end point requests a repair
            else if (Equals(name, "End Point X") || Equals(name, "End Point Y") || Equals(name, "End Point Z"))
            {
                // Moving any one of the three end-point coordinates only flags a repair, and the
                // coordinates are left as entered.
                EditorAid.Temp(guiSetupAid, "DoRepair", context).Value = true;
                return;
            }

            else if (Equals(name, "Flow"))
            {
                EditorAid.Temp(guiSetupAid, "ChangeDefaults", context).Value = true;
                // The reference id is cleared both on the editor and in its temporary copy, so the
                // two stay consistent.
                guiEditor.ReferenceId = "";
                EditorAid.Temp(guiSetupAid, "ReferenceIdCopy", context).Value = "";
                EditorAid.Temp(guiSetupAid, "PlaceOnFloor", context).Value = true;
                return;
            }
            
            else if (Equals(name, "Auto Distribute Supplies"))
            {
                // Auto-distribution is requested together with a repair and a full refresh.
                EditorAid.Temp(guiSetupAid, "AutoDistributeSupplyBoundaries", context).Value = true;
                EditorAid.Temp(guiSetupAid, "DoRepair", context).Value = true;
                EditorAid.Temp(guiSetupAid, "RefreshAll", context).Value = true;
                return;
            }

            else if (Equals(name, "RepairBtn"))
            {
                EditorAid.Temp(guiSetupAid, "DoRepair", context).Value = true;
                EditorAid.Temp(guiSetupAid, "RefreshAll", context).Value = true;
                return;
            }
            
             else if (Equals(name, "Swap Alignment Button"))
            {
                EditorAid.Temp(guiSetupAid, "SwapAlignBtn", context).Value = true;
                EditorAid.Temp(guiSetupAid, "RefreshAll", context).Value = true;
                EditorAid.Temp(guiSetupAid, "DoRepair", context).Value = true;
                return;
            }
            
            else if (Equals(name, "Performance Button"))
            {
                dynamic performanceEditor = guiSetupAid.GetContainerViewSpec("Performance", context);
                // Opens the Performance container view; passing false is the only difference from
                // a plain activation call, and nothing else in the editor changes.
                performanceEditor.Activate(context, false);

                return;

            }
            
            else if (Equals(name, "Cooling Method Choice"))
            {
                dynamic coolingMethod = EditorAid.Data(guiSetupAid, "Cooling Method Choice", context);
                //Set the 'Specification Method' Data since this changed
                int specificationMethod;
                // The choice text maps to a number: "Cooling Capacity" is 0, "Temperature Drop" is
                // 1, "Performance Data" is 2 and "Supply Temperature" is 3. Any other text throws
                // before any data is written.
                if (Equals(coolingMethod.Value, "Cooling Capacity"))
                    specificationMethod = 0;
                
                else if (Equals(coolingMethod.Value, "Temperature Drop"))
                    specificationMethod = 1;
                
                else if (Equals(coolingMethod.Value, "Performance Data"))
                    specificationMethod = 2;
                
                else if (Equals(coolingMethod.Value, "Supply Temperature"))
                    specificationMethod = 3;
                
                else
                    throw new InvalidOperationException("Unrecognized Cooling Method Choice value: " + Py.Repr(coolingMethod.Value));

                EditorAid.Data(guiSetupAid, "Specification Method", context).Value = specificationMethod;
            
                //Call the function to make the settings consistent based on the Cooling Method
                dynamic rsf = guiEditor.Make;
                // Make and Model take the temporary maker and model names, so the editor matches
                // the current selection.
                rsf.Value = EditorAid.Temp(guiSetupAid, "MakerName", context).Value;
                guiEditor.Model.Value = EditorAid.Temp(guiSetupAid, "ModelName", context).Value;

                 guiEditor.SpecificationMethod.Value = specificationMethod;
                
                 // Binding runs only after Make, Model and SpecificationMethod are assigned, so it
                 // sees the new values.
                 guiEditor.BindCoolingSpecification(guiEditor);
                
                guiSetupAid.ScriptRequestsRefreshFromCopy = true;
                return;
            }
            
            //If the Maker/Model has been changed, we need to assign the list of Models
            else if (Equals(name, "MakerName") || Equals(name, "ModelName"))
            {
                var maker = EditorAid.Temp(guiSetupAid, "MakerName", context);
                var model = EditorAid.Temp(guiSetupAid, "ModelName", context);
                
                dynamic cachedMakerSpec = guiSetupAid.GetCachedViewSpec("MakerName", context);
                dynamic cachedModelSpec = guiSetupAid.GetCachedViewSpec("ModelName", context);

                // The model choice list is replaced only for the two recognised makers; for any
                // other maker the cached model choices stay as they were.
                if (Equals(maker.Value, "Liebert-XDV"))
                {
                    cachedModelSpec.Choices = "XDV8,XDV10";
                    cachedModelSpec.ChoiceLabels = "XDV8,XDV10";
                }
                else if (Equals(maker.Value, "Liebert-XDO"))
                {
                    cachedModelSpec.Choices = "XDO16,XDO20";
                    cachedModelSpec.ChoiceLabels = "XDO16,XDO20";
                }

                // The maker value is reset to the first maker choice here, and to the second maker
                // choice in every other case.
                if (Equals(maker.Value, "Liebert-XDV"))
                {
                    dynamic choicesArray;
                    
                    choicesArray = cachedMakerSpec.Choices.Split(new string[]{","}, StringSplitOptions.None);
                    maker.Value = choicesArray[0];

                    // The model is mapped by position in the model choice list. A model that
                    // matches neither listed name keeps its current value.
                    choicesArray = cachedModelSpec.Choices.Split(new string[]{","}, StringSplitOptions.None);
                    
                    if (Equals(model.Value, "XDV8"))
                        model.Value = choicesArray[0];
                    else if (Equals(model.Value, "XDV10"))
                        model.Value = choicesArray[1];
                }
                else
                {
                    dynamic choicesArray;
                    
                    // This branch also covers makers other than the two named above, and it still
                    // applies the second maker's model names.
                    choicesArray = cachedMakerSpec.Choices.Split(new string[]{","}, StringSplitOptions.None);
                    maker.Value = choicesArray[1];

                    choicesArray = cachedModelSpec.Choices.Split(new string[]{","}, StringSplitOptions.None);
                    
                    if (Equals(model.Value, "XDO16"))
                        model.Value = choicesArray[0];
                    else if (Equals(model.Value, "XDO20"))
                        model.Value = choicesArray[1];
                }

                guiEditor.Make.Value = maker.Value;
                guiEditor.Model.Value = model.Value;
                // The value 2 is the same number that "Performance Data" maps to in the cooling
                // method branch, so a maker/model change always switches to performance-data
                // specification.
                guiEditor.SpecificationMethod.Value = 2;
                guiEditor.BindCoolingSpecification(guiEditor);
                // ChangeType runs after binding. The refresh flag is then set so that the front
                // copy's new values are picked up.
                guiEditor.ChangeType(context);
                guiSetupAid.ScriptRequestsRefreshFromCopy = true;
                return;
            }

            //Any other change requests a repair
            EditorAid.Temp(guiSetupAid, "DoRepair", context).Value = true;
        }
        //=====================================================================
    }
    
}

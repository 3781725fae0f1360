/*
 * Builds the tabbed property editor for a supplemental cooler while an editor spec is being built.
 * CanRun admits the script only when the rule action is BuildSpec and the target is an editor view
 * spec. DoWork then gets the GUI setup aid from that target and goes on only if the aid's front
 * copy is a SupplementalCooler. It first maps field paths to display captions and registers
 * temporary bool, string, double and integer fields. It then assembles General, Geometry,
 * Specifications and Performance pages, plus an Advanced page that joins the editor only in beta
 * mode. Pages and editors refer to the temporary fields by path name, so those strings must match
 * in both halves of DoWork.
 */
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Scripts
{
    /// <summary>
    /// The class keeps no fields, so all state passes through the context. CanRun acts as the gate
    /// and DoWork does the building.
    /// </summary>
    [CompiledScript("SupplementalCoolerEditor")]
    public class SupplementalCoolerEditor : CompiledScriptEntry
    {
        /// <summary>
        /// Returns true only when RuleAction equals "BuildSpec" and Target is an EditorViewSpec.
        /// res works inverted: it becomes true on any reason to refuse, and the method returns its
        /// negation. Example: RuleAction "BuildSpec" with an EditorViewSpec target leaves res
        /// false, so the result is true. Any other action sets res at the first test.
        /// </summary>
        public override bool CanRun(ICommContext context)
        {
            bool res = false;
            dynamic ra = context.GetDataItem("RuleAction");
            
            // The static object.Equals compares by value, so a null or non-string RuleAction also
            // counts as a reason to refuse.
            if (!Equals(ra, "BuildSpec"))
            {
                res = true;
            }
            dynamic data = context.GetObject("Target");            
            // The res == false guard short-circuits, so Target's type is only inspected once the
            // action has already matched.
            if (res == false && !CommFactory.IsOfType(data.GetType(), "EditorViewSpec"))
            {
                res = true;
            }          
            
            return !res;
        }

        /// <summary>
        /// Treats Target as the editor spec being built and ga as its setup aid. Every caption,
        /// temporary field and view spec below is registered through ga, and each finished page is
        /// added to data. Nothing happens unless the front copy is a SupplementalCooler.
        /// </summary>
        public override void DoWork(ICommContext context)
        {
            dynamic app = context.CurrentApplication;      
            dynamic currentDocument = app.Session.CurrentContext.CurrentDocument;
            dynamic data = context.GetObject("Target");                       
            Welvoro.Comm.Gui.Interfaces.IGuiSetupAid ga = data.GetGuiAid();            
            // comp is used here only for the type check that decides whether this cooler editor
            // applies.
            dynamic comp = ga.GetFrontCopy(context);

            if (CommFactory.IsOfType(comp.GetType(), "SupplementalCooler") == true)
            {                
                // Each call maps a field path to the caption shown beside its editor. The End
                // Point paths are captioned Dimension (X), Dimension (Z) and Height. Two paths
                // share the caption Cooling Capacity, and two share Air Flow Rate.
                ga.AddLabel("ReferenceId", "Library Reference");
                ga.AddLabel("MakerName", "Make");
                ga.AddLabel("ModelName", "Model");
                ga.AddLabel("NumberOfSupCools", "Number of SupCools");
                ga.AddLabel("Start Point X", "Start (X)");
                ga.AddLabel("Start Point Z", "Start (Z)");
                ga.AddLabel("Start Point Y", "Start (Y)");
                ga.AddLabel("End Point X", "Dimension (X)");
                ga.AddLabel("End Point Z", "Dimension (Z)");
                ga.AddLabel("End Point Y", "Height");
                ga.AddLabel("Individual SupCool Specification", "Individual Supcool Specification");
                ga.AddLabel("SupCool Number", "SupCool Number");
                ga.AddLabel("Supply Temperature", "Supply Temperature");
                ga.AddLabel("Temperature Drop", "Temperature Drop");
                ga.AddLabel("Thermostat Temperature", "Thermostat Temperature");                
                ga.AddLabel("Flow Rate", "Air Flow Rate");
                ga.AddLabel("Cooling Capacity", "Cooling Capacity");
                ga.AddLabel("Cooling Capacity Copy", "Cooling Capacity");
                // These three status paths back the radio buttons in the status grid on the
                // Specifications page, captioned SupCool Off, SupCool On and Fan Only.
                ga.AddLabel("Local Coil Off", "SupCool Off");
                ga.AddLabel("Local Coil On", "SupCool On");
                ga.AddLabel("Local Fan On", "Fan Only");
                ga.AddLabel("NumberOfFans", "Number of Fans");
                ga.AddLabel("RatedFrequency", "Rated Frequency");
                ga.AddLabel("Cooling Method Choice", "Specification Method");

                ga.AddLabel("NumberOfPerformanceDataPoints", "Number of Data Points");
                ga.AddLabel("ThermostatSetting", "Thermostat Setting");
                ga.AddLabel("PerformanceFlow", "Air Flow Rate");
                ga.AddLabel("Color", "Color");
                
                //Temps
                string[] bools = new string[] { "Local Fan On", "Local Coil On", "Local Coil Off", "DoRepair", "DoFullRepair", "RefreshAll", "ChangeDefaults", "PlaceOnFloor", "RefreshGraphics" };
                for (int i = 0; i < bools.Length; i++)
                {
                    string name = bools[i];
                    dynamic cur = new BoolComm { 
                        Name = name, 
                        Value = false 
                    };
                    ga.AddToTemp(cur, context);
                }

                //Unit Quantities
                string lengthUnits = context.CurrentMainApplication.GetPreferredUnitsForQuantity("Length", context);
                string temperatureUnits = context.CurrentMainApplication.GetPreferredUnitsForQuantity("Temperature", context);
                string powerUnits = context.CurrentMainApplication.GetPreferredUnitsForQuantity("Power", context);
                string flowUnits = context.CurrentMainApplication.GetPreferredUnitsForQuantity("VolumeFlowRate", context);

                //Cycle Buttons    
                dynamic rotBut = new BoolComm(false) { Name = "RotateXDO", Value = false };
                ga.AddToTemp(rotBut, context);

                //Header Fields
                dynamic makeFld = new StringComm { Name = "MakerName"};
                ga.AddToTemp(makeFld, context);

                dynamic modFld = new StringComm { Name = "ModelName" };
                ga.AddToTemp(modFld, context);

                dynamic methChoiceFld = new StringComm { Name = "Cooling Method Choice" };
                ga.AddToTemp(methChoiceFld, context);

                dynamic freqFld = new StringComm { Name = "RatedFrequency" };
                ga.AddToTemp(freqFld, context);

                //General Fields
                string[] gens = new string[] { "Start Point X", "Start Point Z", "Start Point Y", "End Point X", "End Point Z", "End Point Y"};
                for (int i = 0; i < gens.Length; i++)
                {
                    string name = gens[i];
                    dynamic gen = new DoubleComm { 
                        Name = name, 
                        Quantity = "Length", 
                        PreferredUnits = lengthUnits 
                    };                    
                    ga.AddToTemp(gen, context);
                }
                
                // ThermostatSetting and PerformanceFlow belong to the Performance page. Supply
                // Temperature, Temperature Drop and Cooling Capacity back the matching entries on
                // the Specifications page.
                dynamic thermSetFld = new DoubleComm { 
                    Name = "ThermostatSetting", 
                    Quantity = "Temperature", 
                    PreferredUnits = temperatureUnits 
                };
                ga.AddToTemp(thermSetFld, context);

                dynamic tempDropFld = new DoubleComm { 
                    Name = "Temperature Drop", 
                    Quantity = "RelativeTemperature", 
                    PreferredUnits = temperatureUnits 
                };
                ga.AddToTemp(tempDropFld, context);
                
                dynamic supplyTempFld = new DoubleComm { 
                    Name = "Supply Temperature", 
                    Quantity = "Temperature", 
                    PreferredUnits = temperatureUnits 
                };
                ga.AddToTemp(supplyTempFld, context);

                dynamic coolingCapFld = new DoubleComm { 
                    Name = "Cooling Capacity", 
                    Quantity = "CoolingCapacity", 
                    PreferredUnits = powerUnits 
                };
                ga.AddToTemp(coolingCapFld, context);

                dynamic perfFlowFld = new DoubleComm { 
                    Name = "PerformanceFlow", 
                    Quantity = "VolumeFlowRate", 
                    PreferredUnits = flowUnits 
                };
                ga.AddToTemp(perfFlowFld, context);
                
                // NumberOfSupCools is limited to 1..200 and starts at 1.
                dynamic mainInt = new IntegerComm { 
                    Name = "NumberOfSupCools", 
                    RangeMax = 200, 
                    RangeMin = 1, 
                    Value = 1 
                };
                ga.AddToTemp(mainInt, context);

                // The data point count allows 2..20 and gets no starting value. Its RangeMax also
                // sets how many performance field pairs and table rows are built.
                dynamic perfPts = new IntegerComm { 
                    Name = "NumberOfPerformanceDataPoints", 
                    RangeMax = 20, 
                    RangeMin = 2 
                };
                ga.AddToTemp(perfPts, context);

                // Creates RangeMax pairs whatever count the user picks. With RangeMax 20, cnt runs
                // 0 to 19, producing PerformanceReturnTemperature_0 through _19 and
                // PerformanceData_0 through _19. The table loop further down rebuilds exactly
                // these names, so both loops must keep the same prefixes and bound.
                int cnt = 0;
                while (cnt < perfPts.RangeMax)
                {
                    string cnter = cnt.ToString();
                    //Performance
                    dynamic returnTempFld = new DoubleComm { 
                        Name = "PerformanceReturnTemperature_" + cnter, 
                        Quantity = "Temperature", 
                        PreferredUnits = temperatureUnits 
                    };
                    ga.AddToTemp(returnTempFld, context);

                    // Each data value is a cooling capacity in the preferred power units, paired
                    // with the return temperature of the same index.
                    dynamic perfVal = new DoubleComm { 
                        Name = "PerformanceData_" + cnter, 
                        Quantity = "CoolingCapacity", 
                        PreferredUnits = powerUnits 
                    };
                    ga.AddToTemp(perfVal, context);

                    cnt++;
                }
                
                // The fan count is limited to 1 or 2, and the Specifications page narrows its
                // editor to 50 wide.
                dynamic fansInt = new IntegerComm { 
                    Name = "NumberOfFans", 
                    RangeMax = 2, 
                    RangeMin = 1 
                };
                ga.AddToTemp(fansInt, context);

                //~~~
                //GENERAL PAGE
                //~~~
                EditorGroupViewSpec generalPage = new EditorGroupViewSpec();
                // Each page is an EditorGroupViewSpec added to data and then registered with ga.
                // Name identifies the page, Label is its caption, and it scrolls both ways.
                generalPage.Name = "General";
                generalPage.Label = "General";
                generalPage.ScrollType = ScrollTypes.Both;
                

                data.Add(generalPage);
                ga.UpdateContainerViewSpec(generalPage, context);
                // A vertical layout filling the page holds the header group and the color group,
                // with 15 of right padding and none elsewhere.
                VerticalLayoutViewSpec vlGM = new VerticalLayoutViewSpec();
                vlGM.Dock = Welvoro.Comm.Specs.AlignmentTypes.DockFill;
                vlGM.Name = "GeneralVertLayout";
                vlGM.LeftPadding = 0;
                vlGM.RightPadding = 15;
                vlGM.TopPadding = 0;
                vlGM.BottomPadding = 0;
                generalPage.Add(vlGM);

                LineGroupViewSpec lineGM = new LineGroupViewSpec();
                lineGM.Name = "Group1";
                lineGM.Label = "";
                lineGM.Height = -1;
                lineGM.ShowBorder = false;
                vlGM.Add(lineGM);
                
                // Choice editors are built by hand, and Choices and ChoiceLabels are parallel
                // comma-separated lists. Here the lists are identical, so each option's value and
                // caption are the same string. Each editor is registered for its path with
                // UpdateViewSpecForPath before it is placed in the group.
                ChoiceViewSpec makerChoice = new ChoiceViewSpec { Name = "MakerName", Choices = "Liebert-XDV,Liebert-XDO", ChoiceLabels = "Liebert-XDV,Liebert-XDO" };
                ga.UpdateViewSpecForPath("MakerName", makerChoice, context);
                lineGM.Add(makerChoice);
                
                ChoiceViewSpec modelChoice = new ChoiceViewSpec { Name = "ModelName", Choices = "XDV8,XDV10", ChoiceLabels = "XDV8,XDV10" };
                ga.UpdateViewSpecForPath("ModelName", modelChoice, context);
                lineGM.Add(modelChoice);                  

                //Color Group
                LineGroupViewSpec colGrp = new LineGroupViewSpec {
                    Name = "ColorGroup",
                    Label = "",
                    ShowBorder = false,
                    MaximumLabelWidth = 150,
                    MaximumWidth = 400
                };
                vlGM.Add(colGrp);
                // GetViewSpecForPath is handed the group for the Color editor. That group caps
                // labels at 150 and its overall width at 400.
                ga.GetViewSpecForPath("Color", colGrp, true, context);

                //~~~
                //GEOMETRY PAGE
                //~~~
                EditorGroupViewSpec geometryPage = new EditorGroupViewSpec();
                geometryPage.Name = "Geometry";
                geometryPage.Label = "Geometry";
                geometryPage.ScrollType = ScrollTypes.Both;
                data.Add(geometryPage);
                ga.UpdateContainerViewSpec(geometryPage, context);
                
                // Unlike the General layout, this one is registered with ga before it is added to
                // the page. It gets 5 of margin and padding on top, bottom and left, with wider
                // spacing on the right: padding 15 and margin 20.
                VerticalLayoutViewSpec vlGeo = new VerticalLayoutViewSpec();
                vlGeo.Dock = Welvoro.Comm.Specs.AlignmentTypes.DockFill;
                vlGeo.Name = "GeometryVertLayout";
                vlGeo.TopMargin = vlGeo.BottomMargin = vlGeo.LeftMargin = 5;
                vlGeo.TopPadding = vlGeo.BottomPadding = vlGeo.LeftPadding = 5;
                vlGeo.RightPadding = 15;
                vlGeo.RightMargin = 20;
                ga.UpdateContainerViewSpec(vlGeo, context);
                geometryPage.Add(vlGeo);

                FlowLayoutViewSpec flRota = new FlowLayoutViewSpec { Name = "Rotate Buttons" };
                vlGeo.Add(flRota);

                // The rotate button is 110 wide and registered under the path Rotate Clockwise,
                // the same string as its Name and caption.
                ButtonViewSpec rotFldx = new ButtonViewSpec();
                rotFldx.Name = "Rotate Clockwise";
                rotFldx.Label = "Rotate Clockwise";
                rotFldx.Width = 110;
                ga.UpdateViewSpecForPath("Rotate Clockwise", rotFldx, context);
                flRota.Add(rotFldx);
                
                LineGroupViewSpec startPointGroup = new LineGroupViewSpec();
                startPointGroup.Name = "Group2";
                startPointGroup.Label = "";
                startPointGroup.ShowBorder = false;
                vlGeo.Add(startPointGroup);
                // The six coordinate editors go into one borderless group, in the order their
                // fields were created.
                ga.GetViewSpecForPath("Start Point X", startPointGroup, true, context);
                ga.GetViewSpecForPath("Start Point Z", startPointGroup, true, context);
                ga.GetViewSpecForPath("Start Point Y", startPointGroup, true, context);
                ga.GetViewSpecForPath("End Point X", startPointGroup, true, context);
                ga.GetViewSpecForPath("End Point Z", startPointGroup, true, context);
                ga.GetViewSpecForPath("End Point Y", startPointGroup, true, context);

                //~~~
                //THERMAL PROPERTIES PAGE
                //~~~
                EditorGroupViewSpec thermalPropertiesPage = new EditorGroupViewSpec();
                // The page is named Thermal Properties, but its Label reads Specifications.
                thermalPropertiesPage.Name = "Thermal Properties";
                thermalPropertiesPage.Label = "Specifications";
                thermalPropertiesPage.ScrollType = ScrollTypes.Both;
                data.Add(thermalPropertiesPage);
                ga.UpdateContainerViewSpec(thermalPropertiesPage, context);
                
                VerticalLayoutViewSpec vlTPC = new VerticalLayoutViewSpec();
                vlTPC.Name = "ThermalPropertiesLayout";
                vlGM.Dock = Welvoro.Comm.Specs.AlignmentTypes.DockFill;
                // This layout has 5 of margin on every side and 5 of padding except on the right,
                // which gets 20.
                vlTPC.TopMargin = vlTPC.BottomMargin = vlTPC.LeftMargin = vlTPC.RightMargin = 5;
                vlTPC.TopPadding = vlTPC.BottomPadding = vlTPC.LeftPadding = 5;
                vlTPC.RightPadding = 20; 
                thermalPropertiesPage.Add(vlTPC);
                
                // The label width here widens to 200. The group receives, in order, the method
                // choice, four value fields, the performance button row, the fan count, the
                // frequency choice and the flow rate.
                LineGroupViewSpec lineTPC = new LineGroupViewSpec();
                lineTPC.Name = "ThermalGroup";
                lineTPC.Label = "";
                lineTPC.Height = -1;
                lineTPC.ShowBorder = false;
                lineTPC.MaximumLabelWidth = 200;
                vlTPC.Add(lineTPC);

                // Three of the four method names match field paths added just below, while
                // Performance Data has no field of its own in this group.
                ChoiceViewSpec coolingMethodChoice = new ChoiceViewSpec { 
                    Name = "Cooling Method Choice", 
                    Choices = "Cooling Capacity,Temperature Drop,Performance Data,Supply Temperature", 
                    ChoiceLabels = "Cooling Capacity,Temperature Drop,Performance Data,Supply Temperature" 
                };
                ga.UpdateViewSpecForPath("Cooling Method Choice", coolingMethodChoice, context);
                lineTPC.Add(coolingMethodChoice);
                
                ga.GetViewSpecForPath("Supply Temperature", lineTPC, true, context);
                ga.GetViewSpecForPath("Temperature Drop", lineTPC, true, context);
                ga.GetViewSpecForPath("Cooling Capacity", lineTPC, true, context);                
                ga.GetViewSpecForPath("Thermostat Temperature", lineTPC, true, context);

                FlowLayoutViewSpec flPerfLayout = new FlowLayoutViewSpec { Name = "Perf Buttons" };
                lineTPC.Add(flPerfLayout);

                // The performance button starts disabled and 140 wide, and nothing in this method
                // enables it.
                ButtonViewSpec performanceButton = new ButtonViewSpec();
                performanceButton.Name = "Performance Button";
                performanceButton.Label = "Edit Performance Data";
                performanceButton.Enabled = false;
                performanceButton.Width = 140;
                ga.UpdateViewSpecForPath("Performance Button", performanceButton, context);
                flPerfLayout.Add(performanceButton);

                // A bordered status box holds a one-row, three-column grid. The absolute column
                // widths 35, 35 and 30 size the coil-on, coil-off and fan-only columns.
                LineGroupViewSpec statusGroup = new LineGroupViewSpec();
                statusGroup.Name = "SupCoolStatus";
                statusGroup.Label = "SupCool Status";
                statusGroup.ShowBorder = true;
                statusGroup.MaximumLabelWidth = 150;
                
                vlTPC.Add(statusGroup);
                GridLayoutViewSpec statusGrid = new GridLayoutViewSpec();
                statusGrid.Name = "SupCoolStatus1";
                statusGrid.Label = "SupCool Status";
                statusGrid.Height = -1;
                statusGrid.NumRows = 1;
                statusGrid.NumCols = 3;
                statusGroup.Add(statusGrid);
                
                ColumnViewSpec colCoilOn = new ColumnViewSpec { Name = "CoilOnColumn", ColumnType = ColumnSizeType.Absolute, ColumnSize = 35 };
                statusGrid.Add(colCoilOn);
                ColumnViewSpec colCoilOff = new ColumnViewSpec { Name = "CoilOffColumn", ColumnType = ColumnSizeType.Absolute, ColumnSize = 35 };
                statusGrid.Add(colCoilOff);
                ColumnViewSpec colFanOn = new ColumnViewSpec { Name = "FanOnColumn", ColumnType = ColumnSizeType.Absolute, ColumnSize = 30 };
                statusGrid.Add(colFanOn);

                // Each radio button is added to the grid and registered for its bool path. It then
                // gets a GridCellViewSpec child whose Column (0, 1 or 2) picks its column. All
                // three cells share Row 1 and the name CellInfo.
                RadioButtonViewSpec coilOnButton = new RadioButtonViewSpec();
                coilOnButton.Name = "Local Coil On";                
                coilOnButton.TopPadding = 0;                
                statusGrid.Add(coilOnButton);
                ga.UpdateViewSpecForPath("Local Coil On", coilOnButton, context);

                GridCellViewSpec coilOnCell = new GridCellViewSpec { Name = "CellInfo", Row = 1, Column = 0 };
                coilOnButton.Add(coilOnCell);

                RadioButtonViewSpec coilOffButton = new RadioButtonViewSpec();
                coilOffButton.Name = "Local Coil Off";
                
                coilOffButton.TopPadding = 0;
                
                statusGrid.Add(coilOffButton);
                ga.UpdateViewSpecForPath("Local Coil Off", coilOffButton, context);

                GridCellViewSpec coilOffCell = new GridCellViewSpec { Name = "CellInfo", Row = 1, Column = 1 };
                coilOffButton.Add(coilOffCell);

                RadioButtonViewSpec fanOnButton = new RadioButtonViewSpec();
                fanOnButton.Name = "Local Fan On";                
                fanOnButton.TopPadding = 0;               
                statusGrid.Add(fanOnButton);
                ga.UpdateViewSpecForPath("Local Fan On", fanOnButton, context);

                GridCellViewSpec fanOnCell = new GridCellViewSpec { Name = "CellInfo", Row = 1, Column = 2 };
                fanOnButton.Add(fanOnCell);

                // Unlike most GetViewSpecForPath calls, this one keeps the returned editor so its
                // width can be capped at 50.
                dynamic nFd = ga.GetViewSpecForPath("NumberOfFans", lineTPC, true, context);
                nFd.MaximumWidth = 50;

                // The frequency options are 50 Hz and 60 Hz, and the choice editor is fixed at
                // height 30.
                ChoiceViewSpec frequencyChoice = new ChoiceViewSpec { Name = "RatedFrequency", Choices = "50 Hz,60 Hz", ChoiceLabels = "50 Hz,60 Hz"};
                frequencyChoice.Height = 30;
                ga.UpdateViewSpecForPath("RatedFrequency", frequencyChoice, context);
                lineTPC.Add(frequencyChoice);

                // The Flow Rate editor comes last in the group, below the frequency choice.
                ga.GetViewSpecForPath("Flow Rate", lineTPC, true, context);               

                //Table
                //-----
                EditorGroupViewSpec performancePage = new EditorGroupViewSpec();
                // The Performance page holds the count, thermostat and flow editors above the
                // table of data points.
                performancePage.Name = "Performance";
                performancePage.Label = "Performance";
                performancePage.ScrollType = ScrollTypes.Both;
                data.Add(performancePage);
                ga.UpdateContainerViewSpec(performancePage, context);

                // IgnoreLabels is set on this layout, which also scrolls both ways and holds the
                // editor group above the table.
                VerticalLayoutViewSpec vlPerf = new VerticalLayoutViewSpec();
                vlPerf.Name = "PerformanceVertLayout";
                vlPerf.IgnoreLabels = true;
                vlPerf.ScrollType = ScrollTypes.Both;
                performancePage.Add(vlPerf);

                LineGroupViewSpec linePerf = new LineGroupViewSpec();
                linePerf.Name = "PerformanceGroup";
                linePerf.Label = "";
                linePerf.ShowBorder = false;
                linePerf.MaximumLabelWidth = 200;

                vlPerf.Add(linePerf);
                ga.UpdateContainerViewSpec(linePerf, context);
                // The data point count editor is kept so its width can be capped at 100.
                dynamic perfDataPointsEditor = ga.GetViewSpecForPath("NumberOfPerformanceDataPoints", linePerf, true, context);
                perfDataPointsEditor.MaximumWidth = 100;
                ga.GetViewSpecForPath("ThermostatSetting", linePerf, true, context);
                ga.GetViewSpecForPath("PerformanceFlow", linePerf, true, context);

                // The table binds to ga.GUID as its data path. NumCols 3 matches the three header
                // labels and also each row, which is a row label plus two field paths. The table
                // is 475 high and shows at most 2 rows.
                TableInputListViewSpec performanceTable = new TableInputListViewSpec();
                performanceTable.Name = "PerformanceTable";
                performanceTable.DataPath = ga.GUID;
                performanceTable.HasHeader = true;
                performanceTable.NumCols = 3;
                performanceTable.Height = 475;
                performanceTable.MaximumVisibleRows = 2;
                ga.UpdateContainerViewSpec(performanceTable, context);
                List<string> headerLabels = new List<string> { "#", "Return Temperature","Cooling Measure" };
                performanceTable.AddHeaderLabels(headerLabels);
                // cnt is reset so the rows reuse the field names built earlier. Row labels are cnt
                // + 1, so row "1" binds PerformanceReturnTemperature_0 and PerformanceData_0, and
                // row "20" binds the _19 pair.
                cnt = 0;
                while (cnt < perfPts.RangeMax)
                {
                    string cnter = cnt.ToString();
                    //Performance
                    string pdrP = "PerformanceReturnTemperature_" + cnter;
                    string pdrQ = "PerformanceData_" + cnter;

                    List<string> hdr = new List<string> { pdrP, pdrQ };                    
                    performanceTable.AddRowData((cnt + 1).ToString(),hdr,context); 

                    cnt++;
                }            
                // The table joins the layout only after all its rows are filled.
                vlPerf.Add(performanceTable);

                //Advanced Mode Page
                bool Beta = ((IPreferencesComm)app["Preferences"]).GetPreferenceAsBool("Advanced", "Beta Mode", context);
                EditorGroupViewSpec advancedPage = new EditorGroupViewSpec();
                advancedPage.Name = "Advanced";
                advancedPage.Label = "Advanced";
                advancedPage.ScrollType = ScrollTypes.Both;
                
                // The Advanced page and its layout are built and registered either way, but they
                // become part of data only when Beta is true.
                if (Beta == true)
                {
                    data.Add(advancedPage);                    
                }                

                //Update Viewspecs
                ga.UpdateContainerViewSpec(advancedPage, context);
                VerticalLayoutViewSpec advancedVertLayout = new VerticalLayoutViewSpec();
                advancedVertLayout.Dock = Welvoro.Comm.Specs.AlignmentTypes.DockFill;
                advancedVertLayout.Name = "AdvancedVertLayout";
                advancedPage.Add(advancedVertLayout);
                
                ga.UpdateContainerViewSpec(advancedVertLayout, context);
                // In debug mode an analyzer spec is initialized against data through ga, and it is
                // not placed on any page here.
                if (context.CurrentApplication.IsRunningInDebugMode(context) == true)
                {
                    EditorAnalyzerViewSpec analyzer = new EditorAnalyzerViewSpec();
                    ga.InitializeAnalyzer(analyzer, data, context);
                }
            }
        }
        
    }
}

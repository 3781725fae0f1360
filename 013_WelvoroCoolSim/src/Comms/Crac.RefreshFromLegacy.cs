/*
 * Copies a legacy CRAC record into this cooling-unit object: size, placement, fan and coil state,
 * flow direction, returns, supplies, an optional turning vane, cooling settings and
 * performance-curve points. Everything is read from the Legacy container and from the
 * LegacyReturnModule and LegacySupplyModule sub-containers; any required key that is absent or of
 * another type fails at the cast. Archival items keep their own name, activity, position, coil and
 * ceiling-extension values, and finally have their cooling method forced to performance data. An
 * inactive or unnamed unit is detached and the method ends before anything else is mapped. The
 * base RefreshFromLegacy runs only after this class's own fields are set, and the return and
 * supply checks run after that.
 */
using System;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Graphics.Geometry;

namespace Welvoro.CoolSim.Comms
{
    public partial class Crac : GeometryBrickComm
    {
        #region Geometry
        /// <summary>
        /// Maps every legacy field of the unit onto this object; archival items skip activity,
        /// naming, position and status fields other than the fan's and keep their current values.
        /// </summary>
        [LaunchableMethod("Geometry")]
        public override void RefreshFromLegacy(ICommContext context)
        {
            if (!IsArchivalItem)
            {
                // IsGeometryActive is written before the name test, so a unit that leaves on the
                // next branch still ends up marked inactive.
                IsGeometryActive = ((BoolComm)Legacy["CRAC Active Flag"]).Value;
                var name = ((StringComm)Legacy["CRAC Name"]).Value;
                // An unnamed unit is dropped in the same way as an inactive one.
                if (!IsGeometryActive || string.IsNullOrEmpty(name))
                {
                    // The unit is taken out of its container first, then removed as a child from
                    // its geometry parent, and the parent reference is cleared.
                    RemoveFromParent();
                    if (!string.IsNullOrEmpty(GeometryParent))
                    {
                        GetGeometryParent(context).RemoveChildGeometry(GUID);
                        GeometryParent = "";
                    }
                    // In debug mode a duplicate named "<Name> Copy" goes to the recycle library,
                    // so the dropped unit can still be seen there.
                    if (context.CurrentMainApplication.IsRunningInDebugMode(context))
                    {
                        var copy = Duplicate($"{Name} Copy");
                        context.CurrentMainApplication.GetRecycleLibrary().RecycleObject((IGuidComm)copy, context);
                    }
                    // Returning here skips every later step, including the base refresh and the
                    // return and supply checks.
                    return;
                }
                // If the parent already holds an object with the legacy name, the parent's next
                // available name built from it is used instead, so two units never share a name
                // there.
                Name = string.IsNullOrEmpty(name) ? Parent.GetNextAvailableName(getCommonName()) : ((Parent.Contains(name)) ? Parent.GetNextAvailableName(name) : name);
                IsGeometryVisible = ((BoolComm)Legacy["CRAC Visibility Flag"]).Value;
            }

            // Legacy length, height and width become X, Y and Z, so height is the vertical axis.
            Size.X.Value = ((DoubleComm)Legacy["CRAC Length"]).Value;
            Size.Y.Value = ((DoubleComm)Legacy["CRAC Height"]).Value;
            Size.Z.Value = ((DoubleComm)Legacy["CRAC Width"]).Value;
            if (!IsArchivalItem)
            {
                // Translation is the box centre. For example, a start X of 2.0 and a length of 1.2
                // give a centre X of 2.6.
                Transform.Translation.X.Value = ((DoubleComm)Legacy["CRAC Start X Position"]).Value + 0.5 * Size.X.Value;
                // Half the height puts the unit's base at Y = 0, on the floor.
                Transform.Translation.Y.Value = 0.5 * Size.Y.Value;
                Transform.Translation.Z.Value = ((DoubleComm)Legacy["CRAC Start Z Position"]).Value + 0.5 * Size.Z.Value;
            }

            // The colour is always opaque blue (0, 0, 0.75, 1), whatever the legacy record holds.
            // The turning vane below copies it.
            Color.R.Value = 0.0;
            Color.G.Value = 0.0;
            Color.B.Value = 0.75;
            Color.A.Value = 1.0;

            // The legacy field stores "fan off", so it is negated; a library unit's .def holds it
            // too. The ceiling extension flag is likewise negated from the legacy value.
            FanOn.Value = !((BoolComm)Legacy["CRAC Fan Off Status"]).Value;
            if (!IsArchivalItem)
            {
                // For archival items CoilOn keeps its current value, which then feeds the fan/coil
                // resolution below.
                CoilOn.Value = ((BoolComm)Legacy["CRAC Coil On Status"]).Value;
                CeilingExtension.Value = !((BoolComm)Legacy["CRAC Ceiling Extensions Flag"]).Value;
            }
            // Only one of fan and coil is left on. Both on gives coil only, fan only gives fan
            // only, and anything else gives both off.
            if (FanOn.Value && CoilOn.Value)
            {
                CoilOn.Value = true;
                FanOn.Value = false;
            }
            else if (FanOn.Value)
            {
                FanOn.Value = true;
                CoilOn.Value = false;
            }
            else
            {
                FanOn.Value = false;
                CoilOn.Value = false;
            }
            // The direction is zeroed first so only the chosen flow case writes a component. An
            // unknown flow type leaves it at (0, 0, 0).
            FlowDirection.X.Value = 0.0;
            FlowDirection.Y.Value = 0.0;
            FlowDirection.Z.Value = 0.0;

            var flow = ((IntegerComm)Legacy["CRAC Flow Direction (Type)"]).Value;
            // A legacy flow type of -1 is read as downflow.
            if (flow == -1)
            {
                flow = (int)FlowType.Downflow;
            }

            // A maker name with the "TopFlow_" prefix has those 8 characters stripped and is
            // forced to upflow, overriding the legacy flow type.
            if (!string.IsNullOrEmpty(MakerName) && MakerName.StartsWith("TopFlow_"))
            {
                MakerName = MakerName.Substring(8);
                flow = (int)FlowType.Upflow;
            }

            // Flow is assigned from the resolved integer here, so any value outside the three
            // cases is stored as is and reported as an error, except on archival items.
            switch (Flow = (FlowType)flow)
            {
                case FlowType.Upflow:
                    FlowDirection.Y.Value = 1.0;
                    break;
                case FlowType.Downflow:
                    FlowDirection.Y.Value = -1.0;
                    // Only downflow asks for a raised floor. Upflow sets just the ceiling return,
                    // further down.
                    ExpectCeilingReturn = true;
                    ExpectRaisedFloor = true;
                    break;
                case FlowType.Frontflow:
                    TripletComm flowDirection = FlowDirection;
                    // For front flow the direction vector is parsed from the legacy direction
                    // string straight into FlowDirection.
                    stringToUnitVector(((StringComm)Legacy["CRAC Frontflow Direction"]).Value, ref flowDirection);
                    break;
                default:
                    if (!IsArchivalItem)
                    {
                        context.CurrentApplication.GetMessageLibrary().AddError("Invalid Flow Direction From Legacy Import", $"Name = {Name}, Flow = {Flow}, Flow_1 = {FlowDirection}, Flow_2 = {FrontFlowDirection} ", context);
                    }
                    break;
            }

            // flowDir stays empty unless the flow is front or up. It is written into the return
            // and supply descriptions below.
            var flowDir = "";
            // The frontflow direction string is parsed again here into a separate triplet. For
            // upflow it sets only the side direction; the main direction is reset to straight up.
            if (Flow == FlowType.Frontflow || Flow == FlowType.Upflow)
            {
                TripletComm dir = new TripletComm();
                flowDir = ((StringComm)Legacy["CRAC Frontflow Direction"]).Value;
                stringToUnitVector(flowDir, ref dir);
                if (Flow == FlowType.Frontflow)
                {
                    FrontFlowDirection.X.Value = dir.X.Value;
                    FrontFlowDirection.Y.Value = dir.Y.Value;
                    FrontFlowDirection.Z.Value = dir.Z.Value;
                    // A front-flow string that parses to a zero vector falls back to +X, so front
                    // flow always has a usable direction.
                    if (FrontFlowDirection.Length == 0.0)
                    {
                        FrontFlowDirection.X.Value = 1.0;
                    }
                }
                else if (Flow == FlowType.Upflow)
                {
                    ExpectCeilingReturn = true;
                    FlowDirection.X.Value = 0.0;
                    FlowDirection.Y.Value = 1.0;
                    FlowDirection.Z.Value = 0.0;
                    FrontFlowDirection.X.Value = dir.X.Value;
                    FrontFlowDirection.Y.Value = dir.Y.Value;
                    FrontFlowDirection.Z.Value = dir.Z.Value;
                }
            }
            else
            {
                // Down flow and unknown types get a side direction of straight down (0, -1, 0).
                FrontFlowDirection.X.Value = 0.0;
                FrontFlowDirection.Y.Value = -1.0;
                FrontFlowDirection.Z.Value = 0.0;
            }

            //Set up Returns
            int numReturns = 0;
            // With no return module numReturns stays 0 and no returns are placed.
            if (LegacyReturnModule != null)
            {
                numReturns = ((IntegerComm)LegacyReturnModule["Number of Returns"]).Value;
            }
            // The count only switches return setup on. Every entry in the Returns container is
            // placed, whatever the count says.
            if (numReturns > 0)
            {
                var returnLength = ((DoubleComm)LegacyReturnModule["CRAC Return Length"]).Value;
                var returnWidth = ((DoubleComm)LegacyReturnModule["CRAC Return Width"]).Value;
                var returnLengthUnits = ((DoubleComm)LegacyReturnModule["CRAC Return Length"]).PreferredUnits;
                var returnWidthUnits = ((DoubleComm)LegacyReturnModule["CRAC Return Width"]).PreferredUnits;
                var returns = (IContainerComm)LegacyReturnModule["Returns"];
                returns.Description = $"Original FlowDir: {flowDir}";
                // Returns are indexed 0, 1, 2… in container order. All share one length and width,
                // with each offset's preferred units passed along with it.
                var returnIdx = 0;
                foreach (IContainerComm r in returns)
                {
                    var x = ((DoubleComm)r["CRAC Return Offset X"]).Value;
                    var z = ((DoubleComm)r["CRAC Return Offset Z"]).Value;
                    var xunit = ((DoubleComm)r["CRAC Return Offset X"]).PreferredUnits;
                    var zunit = ((DoubleComm)r["CRAC Return Offset Z"]).PreferredUnits;
                    SetReturnPosition(returnIdx, x, xunit, z, zunit, returnLength, returnLengthUnits, returnWidth, returnWidthUnits, 0.0, context);
                    returnIdx++;
                }
            }

            //Set up Supplies
            int numSupplies = 0;
            if (LegacySupplyModule != null)
            {
                numSupplies = ((IntegerComm)LegacySupplyModule["Number of Supplies"]).Value;
            }
            // Supplies follow the same rules as returns: the count only switches setup on, every
            // entry is placed, and indices count up from 0.
            if (numSupplies > 0)
            {
                var supplyLength = ((DoubleComm)LegacySupplyModule["CRAC Supply Length"]).Value;
                var supplyWidth = ((DoubleComm)LegacySupplyModule["CRAC Supply Width"]).Value;
                var supplyLengthUnits = ((DoubleComm)LegacySupplyModule["CRAC Supply Length"]).PreferredUnits;
                var supplyWidthUnits = ((DoubleComm)LegacySupplyModule["CRAC Supply Width"]).PreferredUnits;
                var supplies = (IContainerComm)LegacySupplyModule["Supplies"];
                supplies.Description = $"Original FlowDir: {flowDir}";
                var supplyIdx = 0;
                foreach (IContainerComm r in supplies)
                {
                    var x = ((DoubleComm)r["CRAC Supply Offset X"]).Value;
                    var z = ((DoubleComm)r["CRAC Supply Offset Z"]).Value;
                    var xunit = ((DoubleComm)r["CRAC Supply Offset X"]).PreferredUnits;
                    var zunit = ((DoubleComm)r["CRAC Supply Offset Z"]).PreferredUnits;
                    SetSupplyPosition(supplyIdx, x, xunit, z, zunit, supplyLength, supplyLengthUnits, supplyWidth, supplyWidthUnits, 0.0, context);
                    supplyIdx++;
                }
            }

            // Starts false so a unit without the legacy vane flag never keeps an earlier vane
            // setting.
            UseTurningVane = false;
            if (((BoolComm)Legacy["CRAC Turning Vane Yes or No Flag"]).Value)
            {
                UseTurningVane = true;
                var tv = new TurningVane();
                tv.Size.X.Value = Size.X.Value;
                // A record without a vane height gets a height of 1.0. The vane's length and width
                // match the unit's.
                tv.Size.Y.Value = Legacy.Contains("CRAC Turning Vane Height") ? ((DoubleComm)Legacy["CRAC Turning Vane Height"]).Value : 1.0;
                tv.Size.Z.Value = Size.Z.Value;

                tv.Color.R.Value = Color.R.Value;
                tv.Color.G.Value = Color.G.Value;
                tv.Color.B.Value = Color.B.Value;
                tv.Color.A.Value = Color.A.Value;

                var dir = new TripletComm();
                stringToUnitVector(((StringComm)Legacy["CRAC Turning Vane Direction"]).Value, ref dir);

                tv.OutDirection.X.Value = dir.X.Value;
                tv.OutDirection.Y.Value = dir.Y.Value;
                tv.OutDirection.Z.Value = dir.Z.Value;

                // The vane is placed using the first supply, so it comes after the supply setup.
                // Without supplies its in-direction and position keep their defaults.
                if (Supplies.Count > 0)
                {
                    var sup = (ReturnSupply)Supplies[0];
                    tv.InDirection.X.Value = sup.Normal.X.Value;
                    tv.InDirection.Y.Value = sup.Normal.Y.Value;
                    tv.InDirection.Z.Value = sup.Normal.Z.Value;

                    // The vane sits next to the unit along the supply normal. For example, with a
                    // normal of (0, 1, 0), a unit height of 2 and a vane height of 1, the Y offset
                    // is (2 + 1) × 0.5 = 1.5.
                    tv.Transform.Translation.X.Value = sup.Normal.X.Value * (Size.X.Value + tv.Size.X.Value) * 0.5;
                    tv.Transform.Translation.Y.Value = sup.Normal.Y.Value * (Size.Y.Value + tv.Size.Y.Value) * 0.5;
                    tv.Transform.Translation.Z.Value = sup.Normal.Z.Value * (Size.Z.Value + tv.Size.Z.Value) * 0.5;
                }

                TurningVanes.Add(tv);
            }

            //Set up the Cooling Method
            ((IntegerComm)this["Cooling Method"]).Value = ((IntegerComm)Legacy["CRAC Cooling Method"]).Value;
            // Values are copied first and their preferred units after, field by field.
            FlowRate.Value = ((DoubleComm)Legacy["CRAC Flowrate"]).Value;
            ThermostatTemperature.Value = ((DoubleComm)Legacy["CRAC Thermostat Temperature"]).Value;
            CoolingCapacity.Value = ((DoubleComm)Legacy["CRAC Cooling Capacity"]).Value;
            TemperatureDrop.Value = ((DoubleComm)Legacy["CRAC Temperature Drop"]).Value;
            FlowRate.PreferredUnits = ((DoubleComm)Legacy["CRAC Flowrate"]).PreferredUnits;
            TemperatureDrop.PreferredUnits = ((DoubleComm)Legacy["CRAC Temperature Drop"]).PreferredUnits;
            CoolingCapacity.PreferredUnits = ((DoubleComm)Legacy["CRAC Cooling Capacity"]).PreferredUnits;
            ThermostatTemperature.PreferredUnits = ((DoubleComm)Legacy["CRAC Thermostat Temperature"]).PreferredUnits;
            if (TemperatureDrop.Value > 100.0)
            {
                //Must be incorrectly typed
                TemperatureDrop.Value = 11.11f; //20F from COOLSIM
            }
            if (IsArchivalItem && CoolingCapacity.DisplayValue == "60000 Btu/h")
            {
                //This is the std set value in CoolSim 5.4 when one is added.
                //This previous version always tried to attach the tag number to the name, so try to look it up that way
                var nm = Name;
                // The name is scanned for its first run of digits: leading non-digits are dropped,
                // then digits are gathered. For example, "CRAC 12-B" gives "12".
                while (!string.IsNullOrEmpty(nm) && !Char.IsDigit(nm[0]))
                {
                    nm = nm.Substring(1);
                }
                var value = "";
                while (!string.IsNullOrEmpty(nm) && Char.IsDigit(nm[0]))
                {
                    value += nm[0];
                    nm = nm.Substring(1);
                }
                // Only a number above 10 is used, in thousands: 12 gives a capacity of 12000. A
                // name without digits leaves the capacity unchanged.
                if (int.TryParse(value, out int result) && result > 10)
                {
                    CoolingCapacity.Value = result * 1000;
                }
            }
            SupplyTemperature.Value = ((DoubleComm)Legacy["CRAC Supply Temperature"]).Value;
            SupplyTemperature.PreferredUnits = ((DoubleComm)Legacy["CRAC Supply Temperature"]).PreferredUnits;

            // Without a performance curve module the existing performance data is left as is.
            if (Legacy.Contains("CRAC Performance Curve Module"))
            {
                var perfData = (IContainerComm)Legacy["CRAC Performance Curve Module"];
                var method = ((IntegerComm)perfData["CRAC PCurve Method"]).Value;
                var pointCount = ((IntegerComm)perfData["CRAC PCurve Number of Points"]).Value;
                var flowrate = (DoubleComm)perfData["CRAC PCurve Flowrate"];
                var thermostattemp = (DoubleComm)perfData["CRAC PCurve Thermostat Temp"];

                Performance.Flowrate.Value = flowrate.Value;
                Performance.Flowrate.Quantity = flowrate.Quantity;
                Performance.Flowrate.PreferredUnits = flowrate.PreferredUnits;
                Performance.ThermostatTemperature.Value = thermostattemp.Value;
                Performance.ThermostatTemperature.Quantity = thermostattemp.Quantity;
                Performance.ThermostatTemperature.PreferredUnits = thermostattemp.PreferredUnits;
                Performance.Method = (PerformanceDataMethod)method;
                // The three library override flags are copied only when a "pCurve" container is
                // present. Otherwise they keep their current values.
                if (Legacy.Contains("pCurve"))
                {
                    //Flags for PCurve override
                    var pCurve = (IContainerComm)Legacy["pCurve"];
                    Performance.LibraryCoolingCapacityFlag.Value = ((BoolComm)pCurve["CRAC Library Cooling Capacity Flag"]).Value;
                    Performance.LibraryTemperatureDropFlag.Value = ((BoolComm)pCurve["CRAC Library Temp Drop Flag"]).Value;
                    Performance.LibrarySupplyTemperatureFlag.Value = ((BoolComm)pCurve["CRAC Library Supply Temp Flag"]).Value;
                }

                // The points are cleared first so the imported curve replaces, not extends, the
                // existing one. A count of 0 leaves the curve empty.
                Performance.DataPoints.Clear<PerformanceDataItem>();
                for (int i = 0; i < pointCount; i++)
                {
                    // Points are named "Data", "Data 1", "Data 2"…, and each must hold at least
                    // five doubles, read by position 0–4.
                    var name = "Data";
                    if (i > 0)
                    {
                        name += " " + i;
                    }
                    var item = (IContainerComm)perfData[name];
                    var res = Performance.AddDefaultPerformanceDataItem();
                    res.Method = Performance.Method;
                    res.Data0.Value = ((DoubleComm)item[0]).Value;
                    res.Data0.PreferredUnits = ((DoubleComm)item[0]).PreferredUnits;
                    res.Data1.Value = ((DoubleComm)item[1]).Value;
                    res.Data1.PreferredUnits = ((DoubleComm)item[1]).PreferredUnits;
                    res.Data2.Value = ((DoubleComm)item[2]).Value;
                    res.Data2.PreferredUnits = ((DoubleComm)item[2]).PreferredUnits;
                    res.Data3.Value = ((DoubleComm)item[3]).Value;
                    res.Data3.PreferredUnits = ((DoubleComm)item[3]).PreferredUnits;
                    res.Data4.Value = ((DoubleComm)item[4]).Value;
                    res.Data4.PreferredUnits = ((DoubleComm)item[4]).PreferredUnits;
                }
            }

            //Base call is goin to try to convert Size and Translation so do it now.

            base.RefreshFromLegacy(context);

            //Fix Up Geometry based on the information in the CRAC
            IsReturnOk(context);
            // Both checks run after the base refresh, and their results are not used here.
            IsSupplyOk(context);
            if (IsArchivalItem)
            {
                // Archival items always end with the performance-data cooling method, overriding
                // the value copied from the legacy record.
                CoolingMethod.Value = (int)CracCoolingMethod.PerformanceData;
            }
        }
        #endregion
    }
}

/*
 * Backs the room editor dialog. It reads the document's room, converts its stored values into the
 * user's preferred units and sends them to the view, then takes edited values back, converts them
 * to stored units and writes them into the room. Commands from the view arrive in
 * HandleCommandEvent and are dispatched by name to private handlers, which answer by firing
 * model-property events that carry a command name and a value dictionary. Each unit-converted
 * field remembers the unit it is shown in, so a unit change converts from the unit the value was
 * actually in. A save also adjusts CRAC units, the toolbar grille button, the surface plot and
 * every geometry child.
 */
#region Using directives

using Welvoro.Comm;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Specs;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.CoolSim.Specs;
using Welvoro.Graphics.Interfaces;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Media;

using Welvoro.Comm.Graphics.Interfaces;
#endregion

#region Model Source

namespace Welvoro.CoolSim.Forms.Models
{
    /// <summary>
    /// Model side of the room editor. Its state is the room being edited, that room's external-flow
    /// object and one last-shown unit per convertible field.
    /// </summary>
    internal class RoomEditorModel : ModelBase
    {
        /// <summary>
        /// Keys that getLengthUnitString turns into the unit symbols passed to the conversions. The
        /// room stores lengths under the M entry, so every read and write here goes through metres.
        /// </summary>
        private enum LengthUnit
        {
            M,
            CM,
            MM,
            FT,
            IN,
            U
        }
        /// <summary>
        /// Density values in this class are stored and converted as kg/m3, given as a literal
        /// symbol rather than through this enum.
        /// </summary>
        private enum DensityUnit
        {
            Kg_M3,
            G_CM3,
            LBM_FT3,
            LBM_GAL,
            LBM_IN3,
            GRAIN_FT3
        }
        /// <summary>
        /// Symbols come from getTemperatureUnitString. Room temperatures are stored in K and
        /// converted to and from that unit.
        /// </summary>
        private enum TemperatureUnit
        {
            K,
            R,
            F,
            C,
        }
        /// <summary>
        /// Wall resistance is stored in m2-K/W, passed as a literal symbol rather than through this
        /// enum.
        /// </summary>
        private enum ThermalResistanceUnit
        {
            M2K_W,
            HFT2F_BTU,
            HFT2C_KCAL,
        }

        private LengthUnit m_lengthUnit;
        private TemperatureUnit m_tunit;
        private DensityUnit m_punit;
        private ThermalResistanceUnit m_runit;
        /// <summary>
        /// Each of these last-unit fields holds the unit its dialog field currently shows.
        /// populateData seeds it, the matching reload handler uses it as the unit to convert from
        /// and then replaces it with the newly chosen unit. If a field's unit changes without its
        /// reload command, the next conversion starts from the wrong unit.
        /// </summary>
        private string m_dimXLastUnit;
        private string m_dimZLastUnit;
        private string m_supplyPlenumHeightLastUnit;
        private string m_roomHeightLastUnit;
        private string m_ceilingPlenumLastHeightUnit;
        private string m_totalHeightLastUnit;
        private string m_tileOffsetXLastUnit;
        private string m_tileOffsetZLastUnit;
        private string m_altitudeLastUnit;
        private string m_densityLastUnit;
        private string m_adjacentRoomTemperatureLastUnit;
        private string m_wallResistanceLastUnit;

        /// <summary>
        /// The room every handler reads from and writes to. It is captured once in the constructor.
        /// </summary>
        private Room m_room = null;
        /// <summary>
        /// The room's external-flow object, captured with the room. loadExternalFlow, updateEngine
        /// and updateData refresh it, and two of them register it in the context as
        /// "ExternalFlowUtils".
        /// </summary>
        ExternalFlowUtils temp = null;

        /// <summary>
        /// The context's current root document must be a CoolSimDoc, or the cast throws and the
        /// model is never built. The room and its external-flow object are fetched here once, and
        /// every later handler works on these same instances.
        /// </summary>
        public RoomEditorModel(ICommContext context) : base(context)
        {
            this.m_room = ((CoolSimDoc)(object)context.CurrentRootDocument).GetRoom();
            this.temp = this.m_room.ExternalFLow;
        }

        /// <summary>
        /// Routes each view command by exact, case-sensitive name to one handler, passing args.Data
        /// through unchanged. A name with no case falls out of the switch and nothing happens.
        /// </summary>
        public override void HandleCommandEvent(IView sender, CommandEventArgs args)
        {
            try
            {
                switch (args.CommandName)
                {
                    // Resizes the room from raw values and refreshes its graphics. No other room
                    // setting is touched.
                    case "UpdateEngine":
                        this.updateEngine(args.Data);
                        break;

                    // Opens the external-flow settings for the shared external-flow object.
                    case "LoadExternalFlow":
                        this.loadExternalFlow(args.Data);
                        break;

                    case "LoadTileLeakage":
                        this.loadTileLeakage(args.Data);
                        break;

                    case "LoadCeilingLeakage":
                        this.loadCeilingLeakage(args.Data);
                        break;

                    // The save path, which writes every dialog value into the room. The Reload*
                    // commands below only convert one field for display and never write to the
                    // room.
                    case "UpdateData":
                        this.updateData(args.Data);
                        break;
                    // Each Reload* command converts a single field's shown value when the user
                    // switches its unit.
                    case "ReloadDimX":
                        this.reloadDimX(args.Data);
                        break;
                    case "ReloadDimZ":
                        this.reloadDimZ(args.Data);
                        break;
                    case "ReloadDimY":
                        this.reloadDimY(args.Data);
                        break;
                    case "ReloadSupplyPlenumHeight":
                        this.reloadSupplyPlenumHeight(args.Data);
                        break;
                    case "ReloadCeilingHeight":
                        this.reloadCeilingHeight(args.Data);
                        break;
                    case "ReloadTotalHeight":
                        this.reloadTotalHeight(args.Data);
                        break;
                    case "ReloadTileOffsetX":
                        this.reloadTileOffsetX(args.Data);
                        break;
                    case "ReloadTileOffsetZ":
                        this.reloadTileOffsetZ(args.Data);
                        break;
                    case "ReloadAltitudeFromSeaLevel":
                        this.reloadAltitudeFromSeaLevel(args.Data);
                        break;
                    case "ReloadAdjacentRoomTemperature":
                        this.reloadAdjacentRoomTemperature(args.Data);
                        break;
                    case "ReloadDensity":
                        this.reloadDensity(args.Data);
                        break;
                    case "ReloadWallThermalResistance":
                        this.reloadWallThermalResistance(args.Data);
                        break;
                    // Renames the room without refreshing geometry.
                    case "UpdateRoomName":
                        this.updateRoomName(args.Data);
                        break;
                }
            }
            catch (Exception ex)
            {
            }
        }

        /// <summary>
        /// Clears any graphics selection first. populateData then sends the whole room state to the
        /// view in one UpdateAndShowDialog event.
        /// </summary>
        public override void Load()
        {
            this.Context.GetDataItem("SelectedVelocityIO");
            this.CoolSimDocument.GraphicsEngine.DeselectAll();
            this.populateData();
        }

        private void populateData()
        {
            // Preferred units are looked up by quantity name. The same names ("Length",
            // "Temperature", "Density", "WallThermalResistance") are the quantity keys passed to
            // the conversions below.
            string preferredLengthUnit = this.CoolSimApplication.GetPreferredUnitsForQuantity("Length", this.Context);
            string preferredTemperatureUnit = this.CoolSimApplication.GetPreferredUnitsForQuantity("Temperature", this.Context);
            string preferredDensityUnit = this.CoolSimApplication.GetPreferredUnitsForQuantity("Density", this.Context);
            string preferredResistanceUnit = this.CoolSimApplication.GetPreferredUnitsForQuantity("WallThermalResistance", this.Context);
            bool RaisedFloor = this.m_room.RaisedFloor;
            double supplyPlenumHeight = this.m_room.SupplyPlenumHeight.Value;
            double returnPlenumHeight = this.m_room.ReturnPlenumHeight.Value;
            bool isExternalFlow = this.m_room.SetAirFlowDirection.Value;
            double floorTileSize = this.m_room.FloorTileSize.Value;
            // Room sizes are stored in metres and converted to the preferred length unit for
            // display. For example, a 6 m width is sent as 600 when the preferred unit is cm.
            double SizeX = this.GetDisplayStringForUnits(this.m_room.Size.X.Value, "Length", this.getLengthUnitString(LengthUnit.M), preferredLengthUnit);
            double SizeY = this.GetDisplayStringForUnits(this.m_room.Size.Y.Value, "Length", this.getLengthUnitString(LengthUnit.M), preferredLengthUnit);
            double SizeZ = this.GetDisplayStringForUnits(this.m_room.Size.Z.Value, "Length", this.getLengthUnitString(LengthUnit.M), preferredLengthUnit);
            double supplyPlenumDisplay = this.GetDisplayStringForUnits(this.m_room.SupplyPlenumHeight.Value, "Length", this.getLengthUnitString(LengthUnit.M), preferredLengthUnit);
            double returnPlenumDisplay = this.GetDisplayStringForUnits(this.m_room.ReturnPlenumHeight.Value, "Length", this.getLengthUnitString(LengthUnit.M), preferredLengthUnit);
            // Summed from the three values already in display units, so the total shares their
            // unit. For example, a 3 m room with two 0.5 m plenums gives 4 in metres, or 400 in
            // cm.
            double totalHeight = SizeY + supplyPlenumDisplay + returnPlenumDisplay;
            double tileOffsetX = this.GetDisplayStringForUnits(this.m_room.TileOffsetX.Value, "Length", this.getLengthUnitString(LengthUnit.M), preferredLengthUnit);
            double tileOffsetZ = this.GetDisplayStringForUnits(this.m_room.TileOffsetZ.Value, "Length", this.getLengthUnitString(LengthUnit.M), preferredLengthUnit);
            // The external-flow room's sizes go to the dialog in the same display unit as the
            // room's own sizes.
            double externalFlowRoomDimX = this.GetDisplayStringForUnits(this.m_room.ExternalFlowRoomDimX.Value, "Length", this.getLengthUnitString(LengthUnit.M), preferredLengthUnit);
            double externalFlowRoomDimY = this.GetDisplayStringForUnits(this.m_room.ExternalFlowRoomDimY.Value, "Length", this.getLengthUnitString(LengthUnit.M), preferredLengthUnit);
            double externalFlowRoomDimZ = this.GetDisplayStringForUnits(this.m_room.ExternalFlowRoomDimZ.Value, "Length", this.getLengthUnitString(LengthUnit.M), preferredLengthUnit);

            // A default of 0.5 m for each plenum is sent in display units alongside the current
            // heights.
            double returnPlenumDefault = this.GetDisplayStringForUnits(0.50, "Length", this.getLengthUnitString(LengthUnit.M), preferredLengthUnit);

            double supplyPlenumDefault = this.GetDisplayStringForUnits(0.50, "Length", this.getLengthUnitString(LengthUnit.M), preferredLengthUnit);
            // Every length field starts out shown in the preferred length unit, and the
            // adjacent-room temperature in the preferred temperature unit. The first reload for
            // any of these fields therefore converts from that unit.
            this.m_dimXLastUnit = preferredLengthUnit;
            this.m_dimZLastUnit = preferredLengthUnit;
            this.m_supplyPlenumHeightLastUnit = preferredLengthUnit;
            this.m_roomHeightLastUnit = preferredLengthUnit;
            this.m_ceilingPlenumLastHeightUnit = preferredLengthUnit;
            this.m_totalHeightLastUnit = preferredLengthUnit;
            this.m_tileOffsetXLastUnit = preferredLengthUnit;
            this.m_tileOffsetZLastUnit = preferredLengthUnit;
            this.m_altitudeLastUnit = preferredLengthUnit;
            this.m_adjacentRoomTemperatureLastUnit = preferredTemperatureUnit;
            // Density and wall resistance are shown in fixed units, kg/m3 and m2-K/W, so their
            // last-unit fields are seeded with those symbols rather than with preferred units.
            this.m_densityLastUnit = "kg/m3";
            this.m_wallResistanceLastUnit = "m2-K/W";
            // Converted from kg/m3 to kg/m3, so the stored value is sent unchanged in the unit its
            // last-unit field was seeded with.
            double density = this.GetDisplayStringForUnits(this.m_room.Density.Value, "Density", "kg/m3", "kg/m3");
            double altitude = this.GetDisplayStringForUnits(this.m_room.Altitude.Value, "Length", this.getLengthUnitString(LengthUnit.M), preferredLengthUnit);
            bool useAltitude = this.m_room.UseAltitude.Value;
            double floorTileSizeValue = this.m_room.FloorTileSize.Value;
            AxisLabelType xAxisLabelType = this.m_room.XAxisLabelType;
            int fromStartNumberForX = this.m_room.XAxisLabelStartIndex;
            AxisLabelType zAxisLabelType = this.m_room.ZAxisLabelType;
            int fromStartNumberForZ = this.m_room.ZAxisLabelStartIndex;
            bool showFloorTiles = this.m_room.ShowFloorTiles.Value;
            string name = this.m_room.Name;
            bool allWalls = m_room.AllWalls.Value;
            // Wall temperature is stored in K and shown in the preferred temperature unit. For
            // example, 293.15 K is sent as 20 when the preferred unit is C.
            double adjacentRoomTemperatureValue = this.GetDisplayStringForUnits(this.m_room.WallTemperature.Value, "Temperature", this.getTemperatureUnitString(TemperatureUnit.K), preferredTemperatureUnit);
            // Sent as stored, in m2-K/W, which matches the seeded m_wallResistanceLastUnit.
            double wallThermalResistance = this.m_room.WallThermalResistance.Value;
            // Dictionary.Add throws on a repeated key, so each key below must stay distinct. The
            // receiver reads values by these exact names, spellings included.
            Dictionary<string, object> dictionary = new Dictionary<string, object>();
            dictionary.Add("RaisedFloor", RaisedFloor);
            dictionary.Add("SupplyPlenumHeight", supplyPlenumDisplay);
            dictionary.Add("ReturnPlenumHeight", returnPlenumDisplay);
            dictionary.Add("TotalHeight", totalHeight);
            dictionary.Add("IsExternalFlow", isExternalFlow);
            dictionary.Add("SizeX", SizeX);
            dictionary.Add("SizeY", SizeY);
            dictionary.Add("SizeZ", SizeZ);
            dictionary.Add("TileOffsetX", tileOffsetX);
            dictionary.Add("TileOffsetZ", tileOffsetZ);
            dictionary.Add("UseAltitude", useAltitude);
            dictionary.Add("Density", density);
            dictionary.Add("Altitude", altitude);
            dictionary.Add("FloorTileSize", floorTileSizeValue);
            dictionary.Add("XAxisLabelType", xAxisLabelType);
            dictionary.Add("XAxisStartIndex", fromStartNumberForX);
            dictionary.Add("ZAxisLabelType", zAxisLabelType);
            dictionary.Add("ShowTiles", showFloorTiles);
            dictionary.Add("ZAxisStartIndex", fromStartNumberForZ);
            dictionary.Add("RoomAdjacentTemperature", adjacentRoomTemperatureValue);
            dictionary.Add("WallThermalResistance", wallThermalResistance);
            dictionary.Add("LengthPreferedUnit", preferredLengthUnit);
            dictionary.Add("TemperaturePrefferedUnit", preferredTemperatureUnit);
            dictionary.Add("ExternalFlowDimX", externalFlowRoomDimX);
            dictionary.Add("ExternalFlowDimY", externalFlowRoomDimY);
            dictionary.Add("ExternalFlowDimZ", externalFlowRoomDimZ);
            dictionary.Add("ReturnPlenumDefault", returnPlenumDefault);
            dictionary.Add("SupplyPlenumDefault", supplyPlenumDefault);
            dictionary.Add("RoomName", name);
            dictionary.Add("TileSize", floorTileSize);
            dictionary.Add("AllWalls", allWalls);
            // Sent once with every field, so the view can fill the whole dialog from a single
            // event.
            CommandEventArgs data = this.CreateCommandEventArgs("UpdateAndShowDialog", dictionary);
            FireModelPropertyChanged(this, data);
        }

        /// <summary>
        /// Converts the number a field shows from its previous unit to the newly chosen one,
        /// records the new unit and sends back only the converted number. For example, 6 shown in m
        /// with cm chosen sends 600 and sets m_dimXLastUnit to cm. A later switch to ft then
        /// converts 600 from cm. DimXValue must be a boxed double, or the unboxing cast throws.
        /// </summary>
        private void reloadDimX(Dictionary<string, object> data)
        {
            string unit = data["DimXUnit"].ToString();
            double value = (double)data["DimXValue"];
            double convertedValue = GetDisplayStringForUnits(value, "Length", this.m_dimXLastUnit, unit);
            // The unit is recorded only after converting. That order lets the conversion use the
            // old unit and the next change start from the new one.
            this.m_dimXLastUnit = unit;
            // The reply gets a fresh dictionary, so the caller's dictionary is not modified.
            data = new Dictionary<string, object>();
            data.Add("UpdatedDimXValue", convertedValue);
            CommandEventArgs eventArgs = this.CreateCommandEventArgs("UpdateDimXValue", data);
            FireModelPropertyChanged(this, eventArgs);
        }

        /// <summary>
        /// Same conversion for the room's Z size, using the DimZ keys and m_dimZLastUnit.
        /// </summary>
        private void reloadDimZ(Dictionary<string, object> data)
        {
            string unit = data["DimZUnit"].ToString();
            double value = (double)data["DimZValue"];
            double convertedValue = this.GetDisplayStringForUnits(value, "Length", this.m_dimZLastUnit, unit);
            this.m_dimZLastUnit = unit;
            data = new Dictionary<string, object>();
            data.Add("UpdatedDimZValue", convertedValue);
            CommandEventArgs eventArgs = this.CreateCommandEventArgs("UpdateDimZValue", data);
            FireModelPropertyChanged(this, eventArgs);
        }

        /// <summary>
        /// Same conversion for the supply plenum height, tracked in m_supplyPlenumHeightLastUnit.
        /// </summary>
        private void reloadSupplyPlenumHeight(Dictionary<string, object> data)
        {
            string unit = data["SupplyPlenumHeightUnit"].ToString();
            double value = (double)data["SupplyPlenumHeightValue"];
            double convertedValue = this.GetDisplayStringForUnits(value, "Length", this.m_supplyPlenumHeightLastUnit, unit);
            this.m_supplyPlenumHeightLastUnit = unit;
            data = new Dictionary<string, object>();
            data.Add("UpdatedSupplyPlenumHeightValue", convertedValue);
            CommandEventArgs eventArgs = this.CreateCommandEventArgs("UpdateSupplyPlenumHeightValue", data);
            FireModelPropertyChanged(this, eventArgs);
        }

        /// <summary>
        /// The room's Y size arrives under the RoomHeight keys and is tracked in
        /// m_roomHeightLastUnit, which populateData seeds with the preferred length unit.
        /// </summary>
        private void reloadDimY(Dictionary<string, object> data)
        {
            string unit = data["RoomHeightUnit"].ToString();
            double value = (double)data["RoomHeightValue"];
            double convertedValue = this.GetDisplayStringForUnits(value, "Length", this.m_roomHeightLastUnit, unit);
            this.m_roomHeightLastUnit = unit;
            data = new Dictionary<string, object>();
            data.Add("UpdatedRoomHeightValue", convertedValue);
            CommandEventArgs eventArgs = this.CreateCommandEventArgs("UpdateRoomHeightValue", data);
            FireModelPropertyChanged(this, eventArgs);
        }

        /// <summary>
        /// The ceiling plenum height uses m_ceilingPlenumLastHeightUnit and replies with
        /// UpdateCeilingHeight. updateData stores this height as the room's return plenum height.
        /// </summary>
        private void reloadCeilingHeight(Dictionary<string, object> data)
        {
            string unit = data["CeilingHeightUnit"].ToString();
            double value = (double)data["CeilingHeightValue"];
            double convertedValue = this.GetDisplayStringForUnits(value, "Length", this.m_ceilingPlenumLastHeightUnit, unit);
            this.m_ceilingPlenumLastHeightUnit = unit;
            data = new Dictionary<string, object>();
            data.Add("UpdatedCeilingHeightValue", convertedValue);
            CommandEventArgs eventArgs = this.CreateCommandEventArgs("UpdateCeilingHeight", data);
            FireModelPropertyChanged(this, eventArgs);
        }

        /// <summary>
        /// Density converts under the "Density" quantity. Its first conversion starts from kg/m3,
        /// the unit populateData shows density in.
        /// </summary>
        private void reloadDensity(Dictionary<string, object> data)
        {
            string unit = data["DensityUnit"].ToString();
            double value = (double)data["DensityValue"];
            double convertedValue = this.GetDisplayStringForUnits(value, "Density", this.m_densityLastUnit, unit);
            this.m_densityLastUnit = unit;
            data = new Dictionary<string, object>();
            data.Add("UpdatedDensityValue", convertedValue);
            CommandEventArgs eventArgs = this.CreateCommandEventArgs("UpdateDensity", data);
            FireModelPropertyChanged(this, eventArgs);
        }

        /// <summary>
        /// Resistance converts under the "WallThermalResistance" quantity. Its first conversion
        /// starts from m2-K/W, the unit populateData seeded.
        /// </summary>
        private void reloadWallThermalResistance(Dictionary<string, object> data)
        {
            string unit = data["WallThermalResistanceUnit"].ToString();
            double value = (double)data["WallThermalResistanceValue"];
            double convertedValue = this.GetDisplayStringForUnits(value, "WallThermalResistance", this.m_wallResistanceLastUnit, unit);
            this.m_wallResistanceLastUnit = unit;
            data = new Dictionary<string, object>();
            data.Add("UpdatedWallThermalResistanceValue", convertedValue);
            CommandEventArgs eventArgs = this.CreateCommandEventArgs("UpdateThermalResistance", data);
            FireModelPropertyChanged(this, eventArgs);
        }

        /// <summary>
        /// Converts the displayed total height on its own. The three heights it was summed from are
        /// not recomputed here.
        /// </summary>
        private void reloadTotalHeight(Dictionary<string, object> data)
        {
            string unit = data["RoomTotalHeightUnit"].ToString();
            double value = (double)data["RoomTotalHeightValue"];
            double convertedValue = this.GetDisplayStringForUnits(value, "Length", this.m_totalHeightLastUnit, unit);
            this.m_totalHeightLastUnit = unit;
            data = new Dictionary<string, object>();
            data.Add("UpdatedTotalHeightValue", convertedValue);
            CommandEventArgs eventArgs = this.CreateCommandEventArgs("UpdateTotalHeight", data);
            FireModelPropertyChanged(this, eventArgs);
        }

        /// <summary>
        /// Same conversion for the tile offset along X, tracked in m_tileOffsetXLastUnit.
        /// </summary>
        private void reloadTileOffsetX(Dictionary<string, object> data)
        {
            string unit = data["TileOffsetXUnit"].ToString();
            double value = (double)data["TileOffsetXValue"];
            double convertedValue = this.GetDisplayStringForUnits(value, "Length", this.m_tileOffsetXLastUnit, unit);
            this.m_tileOffsetXLastUnit = unit;
            data = new Dictionary<string, object>();
            data.Add("UpdatedTileOffsetXValue", convertedValue);
            CommandEventArgs eventArgs = this.CreateCommandEventArgs("UpdateTileOffsetX", data);
            FireModelPropertyChanged(this, eventArgs);
        }

        /// <summary>
        /// Same conversion for the tile offset along Z, tracked in m_tileOffsetZLastUnit.
        /// </summary>
        private void reloadTileOffsetZ(Dictionary<string, object> data)
        {
            string unit = data["TileOffsetZUnit"].ToString();
            double value = (double)data["TileOffsetZValue"];
            double convertedValue = this.GetDisplayStringForUnits(value, "Length", this.m_tileOffsetZLastUnit, unit);
            this.m_tileOffsetZLastUnit = unit;
            data = new Dictionary<string, object>();
            data.Add("UpdatedTileOffsetZValue", convertedValue);
            CommandEventArgs eventArgs = this.CreateCommandEventArgs("UpdateTileOffsetZ", data);
            FireModelPropertyChanged(this, eventArgs);
        }

        /// <summary>
        /// Altitude is a length, so it converts under "Length" and starts from the preferred length
        /// unit.
        /// </summary>
        private void reloadAltitudeFromSeaLevel(Dictionary<string, object> data)
        {
            string unit = data["AltitudeFromSeaLevelUnit"].ToString();
            double value = (double)data["AltitudeFromSeaLevelValue"];
            double convertedValue = this.GetDisplayStringForUnits(value, "Length", this.m_altitudeLastUnit, unit);
            this.m_altitudeLastUnit = unit;
            data = new Dictionary<string, object>();
            data.Add("UpdatedAltitudeFromSeaLevelValue", convertedValue);
            CommandEventArgs eventArgs = this.CreateCommandEventArgs("UpdateAltitudeFromSeaLevel", data);
            FireModelPropertyChanged(this, eventArgs);
        }

        /// <summary>
        /// Temperature scales have offsets, so the result is not a simple ratio. For example, 20 in
        /// C becomes 68 in F, not 36.
        /// </summary>
        private void reloadAdjacentRoomTemperature(Dictionary<string, object> data)
        {
            string unit = data["AdjacentRoomTempUnit"].ToString();
            double value = (double)data["AdjacentRoomTempValue"];
            double convertedValue = this.GetDisplayStringForUnits(value, "Temperature", this.m_adjacentRoomTemperatureLastUnit, unit);
            this.m_adjacentRoomTemperatureLastUnit = unit;
            data = new Dictionary<string, object>();
            data.Add("UpdatedAdjacentRoomTemperatureValue", convertedValue);
            CommandEventArgs eventArgs = this.CreateCommandEventArgs("UpdateAdjacentRoomTemperature", data);
            FireModelPropertyChanged(this, eventArgs);
        }

        /// <summary>
        /// Writes every dialog value into the room, then refreshes what depends on it. Each value
        /// arrives with the unit it was typed in and is converted to the stored unit: metres for
        /// lengths, kg/m3 for density, K for temperature and m2-K/W for resistance. The displayed
        /// sizes and total height are then sent back in the dialog's units.
        /// </summary>
        private void updateData(Dictionary<string, object> data)
        {
            try
            {
                double RoomDimensionX = Convert.ToDouble(data["RoomDimensionX"]);
                string roomDimensionXUnit = data["RoomDimensionXUnit"].ToString();
                RoomDimensionX = this.GetDisplayStringForUnits(RoomDimensionX, "Length", roomDimensionXUnit, this.getLengthUnitString(LengthUnit.M));
                double RoomDimensionY = Convert.ToDouble(data["RoomDimensionY"]);
                string roomDimensionYUnit = data["RoomDimensionYUnit"].ToString();
                RoomDimensionY = this.GetDisplayStringForUnits(RoomDimensionY, "Length", roomDimensionYUnit, this.getLengthUnitString(LengthUnit.M));
                double RoomDimensionZ = Convert.ToDouble(data["RoomDimensionZ"]);
                string roomDimensionZUnit = data["RoomDimensionZUnit"].ToString();
                RoomDimensionZ = this.GetDisplayStringForUnits(RoomDimensionZ, "Length", roomDimensionZUnit, this.getLengthUnitString(LengthUnit.M));
                double SupplyPlenumHeight = Convert.ToDouble(data["SupplyPlenumHeight"]);
                string plenumHeightUnit = data["SupplyPlenumHeightUnit"].ToString();
                SupplyPlenumHeight = this.GetDisplayStringForUnits(SupplyPlenumHeight, "Length", plenumHeightUnit, this.getLengthUnitString(LengthUnit.M));
                double CeilingPlenumHeight = Convert.ToDouble(data["CeilingPlenumHeight"]);
                string ceilingPlenumHeightUnit = data["CeilingPlenumHeightUnit"].ToString();
                CeilingPlenumHeight = this.GetDisplayStringForUnits(CeilingPlenumHeight, "Length", ceilingPlenumHeightUnit, this.getLengthUnitString(LengthUnit.M));
                double tileOffsetX = Convert.ToDouble(data["TileOffsetX"]);
                string tileOffsetXUnit = data["TileOffsetXUnit"].ToString();
                tileOffsetX = this.GetDisplayStringForUnits(tileOffsetX, "Length", tileOffsetXUnit, this.getLengthUnitString(LengthUnit.M));
                double tileOffsetZ = Convert.ToDouble(data["TileOffsetZ"]);
                string tileOffsetZUnit = data["TileOffsetZUnit"].ToString();
                tileOffsetZ = this.GetDisplayStringForUnits(tileOffsetZ, "Length", tileOffsetZUnit, this.getLengthUnitString(LengthUnit.M));
                // This unit is only used to convert the computed total back for display. No
                // total-height value is read from data.
                string roomHeightUnit = data["RoomTotalHeightUnit"].ToString();
                // (bool) and (int) unbox only values of exactly that type, and anything else
                // throws InvalidCastException. The catch below reports such failures through the
                // Messages library.
                bool useAltitude = (bool)data["IsAltitude"];
                double altitudevalue = Convert.ToDouble(data["Altitude"]);
                string altitudeUnit = data["AltitudeUnit"].ToString();
                double Altitude = this.GetDisplayStringForUnits(altitudevalue, "Length", altitudeUnit, this.getLengthUnitString(LengthUnit.M));
                double densityvalue = Convert.ToDouble(data["Density"]);
                string densityUnit = data["DensityUnit"].ToString();
                // Density is converted into kg/m3, the unit the room stores and populateData
                // shows.
                double Density = this.GetDisplayStringForUnits(densityvalue, "Density", densityUnit, "kg/m3");
                double AdjacentRoomTemperature = Convert.ToDouble(data["AdjacentRoomTemperature"]);
                string adjacentRoomTemperatureUnit = data["AdjacentRoomTemperatureUnit"].ToString();
                // The adjacent-room temperature is converted into K, matching the stored wall
                // temperature.
                AdjacentRoomTemperature = this.GetDisplayStringForUnits(AdjacentRoomTemperature, "Temperature", adjacentRoomTemperatureUnit, this.getTemperatureUnitString(TemperatureUnit.K));
                // Summed in metres from the converted entries, then converted to the unit the
                // total-height field shows. For example, 3 + 0.6 + 0.5 gives 4.1 m, which is 410
                // in cm.
                double RoomTotalHeight = RoomDimensionY + SupplyPlenumHeight + CeilingPlenumHeight;
                RoomTotalHeight = this.GetDisplayStringForUnits(RoomTotalHeight, "Length", this.getLengthUnitString(LengthUnit.M), roomHeightUnit);
                double wallResistanceValue = Convert.ToDouble(data["WallResistance"]);
                string wallResistanceUnit = data["WallResistanceUnit"].ToString();
                double wallThermalResistance = this.GetDisplayStringForUnits(wallResistanceValue, "WallThermalResistance", wallResistanceUnit, "m2-K/W");
                bool showFloorTiles = (bool)data["ShowTiles"];
                // Both axes go through the same lookup, so their label types are read and mapped
                // the same way.
                AxisLabelType xAxisLabelType = this.getxaxisLabelEnumType(data["XaxisLabelType"].ToString());
                AxisLabelType zAxisLabelType = this.getxaxisLabelEnumType(data["ZaxisLabelType"].ToString());
                bool isExternalFlow = (bool)data["IsExternalFlow"];
                int xaxisLabelStartNumber = (int)data["XaxisStartIndex"];
                int zaxisLabelStartNumber = (int)data["ZaxisStartIndex"];
                bool IsRaisedFloor = (bool)data["IsRaisedFloor"];
                // Room writes begin here. A failure in the reads above leaves the room unchanged.
                // AllWalls, TileSize and isGeometryChange are read later, after writes have
                // started, so a bad value there throws with the room partly updated.
                this.m_room.Size.X.Value = RoomDimensionX;
                this.m_room.Size.Y.Value = RoomDimensionY;
                this.m_room.Size.Z.Value = RoomDimensionZ;
                this.m_room.XAxisLabelType = xAxisLabelType;
                this.m_room.ZAxisLabelType = zAxisLabelType;
                this.m_room.TileOffsetX.Value = tileOffsetX;
                this.m_room.TileOffsetZ.Value = tileOffsetZ;
                this.m_room.SupplyPlenumHeight.Value = SupplyPlenumHeight;
                // The dialog's ceiling plenum height is stored as the room's return plenum height.
                this.m_room.ReturnPlenumHeight.Value = CeilingPlenumHeight;
                this.m_room.UseAltitude.Value = useAltitude;
                this.m_room.XAxisLabelStartIndex = xaxisLabelStartNumber;
                this.m_room.ZAxisLabelStartIndex = zaxisLabelStartNumber;
                this.m_room.ShowFloorTiles.Value = showFloorTiles;
                // Altitude and density are alternatives. Only the one the user chose is written,
                // and the other keeps its stored value.
                if (useAltitude)
                    this.m_room.Altitude.Value = Altitude;
                if (!useAltitude)
                    this.m_room.Density.Value = Density;
                this.m_room.WallTemperature.Value = AdjacentRoomTemperature;
                this.m_room.WallThermalResistance.Value = wallThermalResistance;
                bool allWalls = (bool)data["AllWalls"];
                this.m_room.AllWalls.Value = allWalls;
                // CRACs are adjusted for the floor choice before the flow direction is set and
                // before the refresh below. The refreshed graphics therefore already show any CRAC
                // that was moved or stripped.
                this.setCracUnits(IsRaisedFloor);
                this.m_room.SetAirFlowDirection.Value = isExternalFlow;
                // With external flow on, each room size is raised to at least the external-flow
                // room's size on that axis. For example, a 5 m X size with ExternalFlowRoomDimX of
                // 8 m becomes 8 m. Sizes that are already larger stay as they are.
                if (isExternalFlow)
                {
                    if ((double)this.m_room.Size.X.Value < (double)this.m_room.ExternalFlowRoomDimX.Value)
                        this.m_room.Size.X.Value = this.m_room.ExternalFlowRoomDimX.Value;
                    if ((double)this.m_room.Size.Y.Value < (double)this.m_room.ExternalFlowRoomDimY.Value)
                        this.m_room.Size.Y.Value = this.m_room.ExternalFlowRoomDimY.Value;
                    if ((double)this.m_room.Size.Z.Value < (double)this.m_room.ExternalFlowRoomDimZ.Value)
                        this.m_room.Size.Z.Value = this.m_room.ExternalFlowRoomDimZ.Value;
                }

                // Uses exact equality. Only a TileSize of exactly 0.6096 is stored as such, and
                // any other value, even one off by rounding, stores 0.6. The cast also needs a
                // boxed double.
                if ((double)data["TileSize"] == 0.6096)
                {
                    this.m_room.FloorTileSize.Value = 0.6096;
                }
                else
                {
                    this.m_room.FloorTileSize.Value = 0.6;
                }

                // ExternalFlowSimulation is set to the same flag as SetAirFlowDirection above.
                this.m_room.ExternalFlowSimulation.Value = isExternalFlow;
                // Sizes are read back from the room after the external-flow enlargement and
                // converted to each field's unit, so the dialog shows what was actually stored.
                RoomDimensionX = this.GetDisplayStringForUnits(this.m_room.Size.X.Value, "Length", this.getLengthUnitString(LengthUnit.M), roomDimensionXUnit);
                RoomDimensionY = this.GetDisplayStringForUnits(this.m_room.Size.Y.Value, "Length", this.getLengthUnitString(LengthUnit.M), roomDimensionYUnit);
                RoomDimensionZ = this.GetDisplayStringForUnits(this.m_room.Size.Z.Value, "Length", this.getLengthUnitString(LengthUnit.M), roomDimensionZUnit);
                // A geometry change rebuilds both the room and the external-flow object through
                // RefreshObject. Otherwise only the room's engine is updated, with false as its
                // flag.
                if ((bool)data["isGeometryChange"])
                {
                    this.m_room.RefreshObject(this.Context);
                    temp.RefreshObject(this.Context);
                }

                else
                {
                    this.m_room.UpdateEngine(this.Context, false);
                }
                // Marks the document changed on either path.
                this.Context.CurrentRootDocument.DocumentHasChanged(this.Context);


                // Walks the GUI spec tree by child name: Graphics, RootSpec, MainGraphicsLink,
                // Design, Main Graphics, MainToolbar and then Grille, checking each node's type.
                // If any node is missing or has another type, the button update is skipped without
                // error.
                ICommBase rootItem = this.Context.CurrentApplication.GetChildByName("Graphics");

                if (rootItem is IGuiSpecSystem)
                {
                    ICommBase rootBase = ((IGuiSpecSystem)rootItem).GetChildByName("RootSpec");

                    if (rootBase is RootNodeViewSpec)
                    {
                        ICommBase mainLink = ((CommBase)rootBase).GetChildByName("MainGraphicsLink");

                        if (mainLink is LinkRootViewSpec)
                        {
                            ICommBase design = ((CommBase)mainLink).GetChildByName("Design");

                            if (design is TabViewSpec)
                            {
                                ICommBase tabDesign = ((CommBase)design).GetChildByName("Main Graphics");

                                if (tabDesign is CoolSimGraphicsWinManViewSpec)
                                {
                                    ICommBase engineViewSpec = ((CommBase)tabDesign).GetChildByName("MainToolbar");

                                    if (engineViewSpec is ToolBarViewSpec)
                                    {
                                        ToolBarViewSpec toolViewSpec = (ToolBarViewSpec)engineViewSpec;
                                        ICommBase Diffuser_Grille_01 = toolViewSpec.GetChildByName("Grille");

                                        if (Diffuser_Grille_01 is ButtonViewSpec)
                                        {
                                            ButtonViewSpec Diff_Grille_Perforated = (ButtonViewSpec)Diffuser_Grille_01;

                                            if (Diff_Grille_Perforated != null)
                                            {
                                                // The grille button is enabled exactly when the room
                                                // has a ceiling return. The button and then its
                                                // toolbar are reset and refreshed so the new state
                                                // is drawn.
                                                if (m_room.CeilingReturn)
                                                    Diff_Grille_Perforated.Enabled = true;
                                                else
                                                    Diff_Grille_Perforated.Enabled = false;
                                                Diff_Grille_Perforated.Reset(this.Context, true);
                                                Diff_Grille_Perforated.RefreshValues(this.Context, true);
                                                Diff_Grille_Perforated.PerformLayout(this.Context, true);
                                                toolViewSpec.Reset(this.Context, true);
                                                toolViewSpec.RefreshValues(this.Context, true);
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }

                // The reply carries only the three sizes and the total height, all in the units
                // the dialog shows. The total comes from the entered heights.
                Dictionary<string, object> dictionary = new Dictionary<string, object>();
                dictionary.Add("updatedRoomDimX", RoomDimensionX);
                dictionary.Add("updatedRoomDimY", RoomDimensionY);
                dictionary.Add("updatedRoomDimZ", RoomDimensionZ);
                dictionary.Add("UpdatedRoomTotalHeight", RoomTotalHeight);
                CommandEventArgs eventArgs = this.CreateCommandEventArgs("UpdateRoomData", dictionary);
                FireModelPropertyChanged(this, eventArgs);

                // Children are gathered after the room writes, so the repairs below see the new
                // sizes.
                List<IGeometryComm> geometryChildren = this.m_room.GetAllGeometryChildren(this.Context);
                SurfacePlot instance = SurfacePlot.instance;
                // The surface plot's engine is updated only when SurfacePlot.getInstance is not
                // null.
                if (SurfacePlot.getInstance != null)
                {
                    instance.UpdateEngine(this.Context, true);
                }
                data = new Dictionary<string, object>();
                // Every child except NewDuct instances is repaired, and every child, ducts
                // included, has its engine updated. All repairs share the one empty dictionary
                // created just above.
                for (int index = 0; index < geometryChildren.Count; index++)
                {
                    if (!(geometryChildren.ElementAt(index) is NewDuct))
                        geometryChildren.ElementAt(index).Repair(data, this.Context);
                    geometryChildren.ElementAt(index).UpdateEngine(this.Context, true);
                }
                // Runs last, after every child is updated, so components are refreshed against the
                // density or altitude stored above.
                this.m_room.RefreshComponentDueToChangeInDesity(this.Context);
            }
            catch (Exception ex)
            {
                ((MessageLibrary)((ContainerComm)this.CoolSimApplication)["Messages"]).AddException(ex, this.Context);
            }
        }

        // Without a raised floor, CRACs with turning vanes are re-seated and
        // lifted as needed; CRACs with plug fans lose them. A warning is logged
        // for each change.
        private void setCracUnits(bool isRaisedFloor)
        {
            // The document comes from the session's current context rather than from this.Context,
            // and CRACs are listed from that document.
            RootDocumentComm doc =
                (RootDocumentComm)this.Context.CurrentApplication.Session.CurrentContext.CurrentRootDocument;

            // Still on the floor, so nothing to change.
            if (isRaisedFloor) return;

            // Only active CRACs under the root are considered. With none, there is nothing to
            // adjust.
            List<Crac> cracs = doc.GetActiveChildrenUnderRoot<Crac>(this.Context);
            if (cracs.Count == 0) return;

            for (int i = 0; i < cracs.Count; i++)
            {
                Crac crac = cracs[i];

                // A CRAC with turning vanes takes this branch even if it also has plug fans. Plug
                // fans are removed only from CRACs without vanes.
                TurningVaneContainer vaneBlocks = crac.TurningVanes;
                if (vaneBlocks.Count > 0)
                {
                    // Vanes are moved only when the first supply is a ReturnSupply. For any other
                    // supply type, this CRAC is left as it was.
                    ReturnSupply airflow = crac.Supplies[0] as ReturnSupply;
                    if (airflow != null)
                    {
                        // The CRAC's height is captured before any vane moves, so every lift is
                        // measured from its original position.
                        double floorY = crac.Transform.Translation.Y.Value;
                        double lift = 0.0;

                        // Reposition each vane, then find the largest lift any of them needs.
                        foreach (TurningVane vane in vaneBlocks)
                        {
                            vane.Transform.Translation.Y.Value = PlacementRules.VaneOffsetY(
                                airflow.Normal.Y.Value, crac.Size.Y.Value, vane.Size.Y.Value);

                            // lift starts at 0 and only grows, so a vane needing no lift, or a
                            // negative one, changes nothing. For example, vanes needing 0.1 and
                            // 0.25 give a lift of 0.25.
                            lift = Math.Max(lift, PlacementRules.SolidFloorLift(
                                floorY, crac.Size.Y.Value, vane.Transform.Translation.Y.Value, vane.Size.Y.Value));
                        }

                        if (lift > 0.0)
                        {
                            // The CRAC is raised once, by the largest lift. For example, it moves
                            // from 1.0 to 1.25.
                            crac.Transform.Translation.Y.Value = floorY + lift;

                            // Shorten the ceiling extension by the lift, or drop it if it cannot keep it.
                            if (crac.CeilingExtension.Value)
                            {
                                if (PlacementRules.KeepsExtension(crac.CeilingExtensionHeight.Value, lift))
                                {
                                    // The extension shrinks by the same amount the CRAC rose. For
                                    // example, a 0.6 extension with a 0.25 lift becomes 0.35.
                                    crac.CeilingExtensionHeight.Value -= lift;
                                }
                                else
                                {
                                    // When the extension cannot absorb the lift, it is switched
                                    // off and its height zeroed, and a warning naming the CRAC is
                                    // logged.
                                    crac.CeilingExtension.Value = false;
                                    crac.CeilingExtensionHeight.Value = 0.0;
                                    ((MessageLibrary)((ContainerComm)this.CoolSimApplication)["Messages"]).AddWarning("Ceiling extension removed", crac.Name + ": raising this CRAC to stand its turning vane on the solid floor put its top where the ceiling extension ended, so the extension was removed and the CRAC now takes its return air at its top. Check the CRAC's height and return before you run.", this.Context);
                                }
                            }
                        }
                    }
                }
                else if (crac.PlugFans.Count > 0)
                {
                    // Plug fans are cleared and the plug-fan flag is turned off together, so the
                    // CRAC's flag matches its now-empty fan list.
                    crac.PlugFans.ClearAll();
                    crac.UsePlugFan = false;

                    MessageLibrary messages =
                        (MessageLibrary)((ContainerComm)this.CoolSimApplication)["Messages"];
                    messages.AddWarning(
                        "Plug fan removed",
                        crac.Name + ": the room has no raised floor for its plug fan to sit in, so the plug fan was removed. This CRAC now supplies air through a plain opening.",
                        this.Context);
                }
            }
        }

        /// <summary>
        /// Used for both the X and Z axes. Any unrecognised text becomes Alphabet.
        /// </summary>
        private AxisLabelType getxaxisLabelEnumType(string axisType)
        {
            // Matching is exact and case-sensitive. For example, "integer" or " Integer" falls to
            // the default.
            switch (axisType)
            {
                case "Alphabet":
                    return AxisLabelType.Alphabet;
                case "AlphabetReverse":
                    return AxisLabelType.AlphabetReverse;
                case "IntegerReverse":
                    return AxisLabelType.IntegerReverse;
                case "Integer":
                    return AxisLabelType.Integer;
                default:
                    return AxisLabelType.Alphabet;
            }
        }

        /// <summary>
        /// The room is placed in the context under "Room" before the tile-leakage controller is
        /// built, and then the controller's Load runs.
        /// </summary>
        private void loadTileLeakage(Dictionary<string, object> data)
        {
            this.Context.AddDataItem("Room", this.m_room);
            new TileLeakage(this.Context).Load();
        }

        /// <summary>
        /// Same sequence as the tile-leakage handler, with the room under "Room", but it opens the
        /// ceiling-leakage controller.
        /// </summary>
        private void loadCeilingLeakage(Dictionary<string, object> data)
        {
            this.Context.AddDataItem("Room", this.m_room);
            new CeilingLeakage(this.Context).Load();
        }

        /// <summary>
        /// The name goes through ModelBase.paraAllignedName before it is stored. Only the
        /// document's changed flag is raised, with no graphics refresh here.
        /// </summary>
        private void updateRoomName(Dictionary<string, object> data)
        {
            string roomName = data["RoomUpdatedName"].ToString();
            string alignedName = ModelBase.paraAllignedName(roomName);
            this.m_room.Name = alignedName;
            this.Context.CurrentRootDocument.DocumentHasChanged(this.Context);
        }

        /// <summary>
        /// The shared external-flow object is registered as "ExternalFlowUtils" before its settings
        /// controller loads. It is refreshed only after Load returns, so the refresh reflects
        /// whatever that controller changed.
        /// </summary>
        private void loadExternalFlow(Dictionary<string, object> data)
        {
            this.Context.AddDataItem("ExternalFlowUtils", temp);
            new ExternalFlowSettingController(this.Context).Load();
            this.temp.RefreshObject(this.Context);
        }

        /// <summary>
        /// Sizes are written as given, without unit conversion, so SizeX, SizeY and SizeZ must
        /// already be in metres, the unit the room stores. The room is refreshed first, then the
        /// external-flow object is re-registered in the context and refreshed.
        /// </summary>
        private void updateEngine(Dictionary<string, object> data)
        {
            try
            {
                this.m_room.Size.X.Value = Convert.ToDouble(data["SizeX"]);
                this.m_room.Size.Y.Value = Convert.ToDouble(data["SizeY"]);
                this.m_room.Size.Z.Value = Convert.ToDouble(data["SizeZ"]);
                this.m_room.RefreshObject(this.Context);
                this.Context.AddDataItem("ExternalFlowUtils", temp);
                temp.RefreshObject(this.Context);
            }
            catch
            {
            }
        }

        /// <summary>
        /// Maps a length key to its unit symbol. This class converts only through the M entry. The
        /// default returns an empty string and is reached only by a value outside the enum.
        /// </summary>
        private string getLengthUnitString(LengthUnit unit)
        {
            switch (unit)
            {
                case LengthUnit.M:
                    return "m";
                case LengthUnit.CM:
                    return "cm";
                case LengthUnit.MM:
                    return "mm";
                case LengthUnit.FT:
                    return "ft";
                case LengthUnit.IN:
                    return "in";
                case LengthUnit.U:
                    return "U";
                default:
                    return "";
            }
        }

        /// <summary>
        /// Maps a temperature key to its symbol. K, the stored temperature unit, is the only entry
        /// this class converts through.
        /// </summary>
        private string getTemperatureUnitString(TemperatureUnit unit)
        {
            switch (unit)
            {
                case TemperatureUnit.K:
                    return "K";
                case TemperatureUnit.R:
                    return "R";
                case TemperatureUnit.F:
                    return "F";
                case TemperatureUnit.C:
                    return "C";
                default:
                    return "";
            }
        }
    }
}

#endregion

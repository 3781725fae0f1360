/*
 * Builds a pre-simulation assessment report for a cooling simulation document, shows it in a view
 * and exports it as HTML. Load and an accepted component edit both rebuild the report from
 * scratch. Both collections are cleared, then gatherer methods read the room and each component
 * container from CoolSimDocument, store derived values in a keyed dictionary and append display
 * rows to an ordered list. The air-flow and thermal sections read the keys stored by those
 * gatherers, so they must run after them. The finished list goes to the view through a
 * PopulateReport event, and ExportFile writes that same list to an HTML file, followed by RACK,
 * CRAC and PDU tables taken from DataViewerModel.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.DataComms;
using Welvoro.CoolSim.Forms.Controllers;
using System.IO;
using System.Data;

namespace Welvoro.CoolSim.Forms.Models
{
    /// <summary>
    /// Model behind the pre-simulation report view. It answers view commands and keeps the computed
    /// report rows between a load and a later export.
    /// </summary>
    public class PreSimulationReportModel : ModelBase
    {
        /// <summary>
        /// Computed values keyed by label constants. The air-flow and thermal sections read the
        /// values that the specification gatherers stored here. Dictionary.Add throws on a
        /// duplicate key, so a rebuild must clear this before any gatherer runs.
        /// </summary>
        private readonly Dictionary<string, ICommBase> m_propertyComm;
        /// <summary>
        /// Report rows in display order. Insertion order is the order the view receives and the
        /// order export writes. Several rows hold the same ICommBase instance that a dictionary
        /// entry holds, so renaming one renames the other.
        /// </summary>
        private readonly List<PreSimulationReportProperty> m_propertiesList;
        /// <summary>
        /// Supplies the label strings used in three roles: as dictionary keys, as row names, and as
        /// the values openComponentEditor matches to turn a clicked label back into a component
        /// type.
        /// </summary>
        private readonly PreSimulationReportConstant m_strConstant;
        /// <summary>
        /// Obtained by casting the context's current application. The CRAC Parameter Variation
        /// package is read through its current context.
        /// </summary>
        protected CoolSimApplication m_app;
        /// <summary>
        /// Kept so that the CRAC Parameter Variation container can refresh its run data against
        /// this context before the runs are counted.
        /// </summary>
        protected ICommContext m_context;

        public PreSimulationReportModel(ICommContext context) : base(context)
        {
            m_strConstant = new PreSimulationReportConstant();

            m_propertyComm = new Dictionary<string, ICommBase>();
            m_propertiesList = new List<PreSimulationReportProperty>();
            // A direct cast, so a context whose current application is not a CoolSimApplication
            // makes construction throw InvalidCastException.
            m_app = (CoolSimApplication)context.CurrentApplication;
            this.m_context = context;
        }

        /// <summary>
        /// Dispatches on the command name and passes the command's Data dictionary through. Names
        /// other than ExportFile and EditComponent are ignored without error.
        /// </summary>
        public override void HandleCommandEvent(IView sender, CommandEventArgs args)
        {
            switch (args.CommandName)
            {
                case "ExportFile":
                    exportFile(args.Data);
                    break;
                case "EditComponent":
                    editComponent(args.Data);
                    break;
            }
        }

        /// <summary>
        /// Rebuilds every row and pushes the new list to the view. Nothing is cached between loads.
        /// </summary>
        public override void Load()
        {
            loadModelData();
        }

        /// <summary>
        /// Empties both collections. Without this, each rebuild would append a second copy of every
        /// row, and the first Dictionary.Add of an existing key would throw.
        /// </summary>
        private void reassignedData()
        {
            m_propertyComm.Clear();
            m_propertiesList.Clear();
        }

        /// <summary>
        /// Acts only when the Data dictionary has an EditComponent entry holding a string. A
        /// missing entry, or one of another type, does nothing. Because of the type test, the
        /// editor is never opened with null.
        /// </summary>
        private void editComponent(Dictionary<string, object> data)
        {
            if (data.ContainsKey("EditComponent"))
            {
                if (data["EditComponent"] is string)
                {
                    var type = data["EditComponent"] as string;
                    openComponentEditor(type);
                }
            }
        }

        /// <summary>
        /// Maps a details-row label back to the short type token that the data viewer expects. For
        /// example, the View_Edit_SupCooler_Details label becomes "SUPPLEMENTAL COOLER". A label
        /// that matches no constant is passed on unchanged rather than rejected.
        /// </summary>
        private void openComponentEditor(string type)
        {            
            if (type== m_strConstant.View_Edit_CRAC_Details)
            {
                type = "CRAC";
            }
            
            else if (type == m_strConstant.View_Edit_VelocityIO_Details)
            {
                type = "VelocityIO";
            }
            else if (type == m_strConstant.View_Edit_RACK_Details)
            {
                type = "RACK";
            }

            else if (type == m_strConstant.View_Edit_PDU_Details)
            {
                type = "PDU";
            }

            else if (type == m_strConstant.View_Edit_BAFFLE_Details)
            {
                type = "BAFFLE";
            }
            
            else if (type == m_strConstant.View_Edit_GRILL_Details)
            {
                type = "GRILL";
            }
            else if (type == m_strConstant.View_Edit_CABLE_Details)
            {
                type = "CABLE";
            }

            else if (type == m_strConstant.View_Edit_DIFFUSER_Details)
            {
                type = "DIFFUSER";
            }

            else if (type == m_strConstant.View_Edit_SupCooler_Details)
            {
                type = "SUPPLEMENTAL COOLER";
            }

            else if (type == m_strConstant.View_Edit_Tile_Details)
            {
                type = "TILE";
            }

            else if (type == m_strConstant.View_CPV_Summary)
            {
                type = "CPV";
            }
             
            // No branch assigns null, so this path is taken only when the caller passed null. Any
            // other unmatched string continues to the viewer as it is.
            if (type == null)
            {
                throw new Exception("Component Type not Defined");
            }

            else {
                // The type is handed to the viewer through a shared context data item. The report
                // is rebuilt only when the viewer ends with EndType.Ok, so a cancelled edit leaves
                // the current rows and dictionary untouched.
                Context.AddDataItem("ComponentType", type);
                DataViewer dv = new DataViewer(Context);
                dv.Load();
                if (dv.getEndType() == EndType.Ok)
                {
                    loadModelData();
                }
            }

        }

        /// <summary>
        /// Order matters. The specification gatherers fill the dictionary first, then the two
        /// assessment sections read it. Header rows are added in between, so each section's rows
        /// follow their header.
        /// </summary>
        private void loadModelData()
        {
            // Clears both collections first. Every gatherer below uses Dictionary.Add, which
            // throws if a key from the previous build were still present.
            reassignedData();
          

            //Specification
            createAndStoreProperty(new StringComm("SPECIFICATION"), PreSimulationReportProperty.ValueType.HEADER);

            // Each container-based gatherer throws when the document lookup returns null, which
            // aborts the whole rebuild and skips the PopulateReport event.
            getRoomInfo();
            getCracInfo();
            getVelocityIoInfo();
            getRackRowInfo();
            getPDUInfo();
            getBaffleInfo();
            getGrillInfo();
            getCableInfo();
            getTileRowInfo();
            getSuplementalCoolerInfo();


            // Headers are ordinary rows of type HEADER with a StringComm value. Export writes them
            // as single highlighted cells.
            createAndStoreProperty(new StringComm("AIR FLOW ASSESEMENT"), PreSimulationReportProperty.ValueType.HEADER);
            // Reads keys stored by the CRAC, rack, PDU, tile and grill gatherers. A key is absent
            // when its component count was zero, and its row is then skipped.
            getAirFlowAssesmentInfo();
            createAndStoreProperty(new StringComm("THERMAL ASSESEMENT"), PreSimulationReportProperty.ValueType.HEADER);
            // Also adds the VIEW_IN_DETAIL link rows and the summed IT load, so it depends on
            // every gatherer having run.
            getThermalFlowAssesmentInfo();

            // The live list object is placed in the event data, so the view and a later export see
            // the same list. A later rebuild clears and refills that same object.
            var data = new Dictionary<string, object>
                {
                    {"Data", m_propertiesList}
                };

            // The view learns of the new rows only through this PopulateReport event.
            var eventArgs = CreateCommandEventArgs("PopulateReport", data);
            FireModelPropertyChanged(this, eventArgs);


        }

        /// <summary>
        /// Reads the single room and adds its specification rows. Each row value comes from
        /// Duplicate and is renamed, while the dictionary usually receives a separately built
        /// DoubleComm with the same value and quantity. A missing room or any missing measurement
        /// throws and ends the rebuild.
        /// </summary>
        private void getRoomInfo()
        {
            var rm = CoolSimDocument.GetRoom();
            if (rm == null)
            {
                throw new Exception("Room not found");
            }

            // The as-cast gives null when Duplicate returns something other than a DoubleComm, and
            // that case is reported as a missing value.
            var density = rm.Density.Duplicate(Context) as DoubleComm;
            if (density == null)
            {
                throw new Exception("Desity Not Found");
            }

            density.Name = m_strConstant.Room_Density;
            createAndStoreProperty(density, PreSimulationReportProperty.ValueType.SPECIFICATION);
            m_propertyComm.Add(m_strConstant.Room_Density, new DoubleComm(rm.Density.Value, rm.Density.Quantity));

           

            // Altitude is reported only when the room's UseAltitude flag is set. Otherwise no
            // altitude row or key exists.
            if (rm.UseAltitude.Value)
            {
                var altitude = rm.Altitude.Duplicate(Context) as DoubleComm;

                if (altitude == null)
                {
                    throw new Exception("Altitude Not Found");
                }

                altitude.Name = m_strConstant.Room_Altitude;
                createAndStoreProperty(altitude, PreSimulationReportProperty.ValueType.SPECIFICATION);
                m_propertyComm.Add(m_strConstant.Room_Altitude, new DoubleComm(rm.Altitude.Value, rm.Altitude.Quantity));
            }

            // Unlike density, the same duplicated triplet is both stored under its key and shown
            // as a row.
            TripletComm size = rm.Size.Duplicate(Context) as TripletComm;
            if (size == null)
            {
                throw new Exception("Room Size not found");
            }

            size.Name = m_strConstant.Room_dimensions;
            // Stored before its row is created. createAndStoreProperty takes the key from Name, so
            // Name must be set first, as it is here.
            m_propertyComm.Add(m_strConstant.Room_dimensions, size);
            createAndStoreProperty(size, PreSimulationReportProperty.ValueType.SPECIFICATION);

            // Floor area is X times Z rounded to two decimals, with Y left out. Example: 12.345 by
            // 8 gives 98.76. This is computed from the stored values, without converting units,
            // and tagged with the Area quantity.
            var area = new DoubleComm(Math.Round(rm.Size.X.Value * rm.Size.Z.Value,2))
            {
                Quantity = m_strConstant.Area,
                Name = m_strConstant.Room_floor_area
            };
            
            createAndStoreProperty(area, PreSimulationReportProperty.ValueType.SPECIFICATION);
            m_propertyComm.Add(m_strConstant.Room_floor_area, area);

            // Same pattern as density: a renamed duplicate becomes the row, and a fresh DoubleComm
            // with the plenum value and quantity is stored under the key.
            var supplyHeight = rm.SupplyPlenumHeight.Duplicate(Context) as DoubleComm;

            if (supplyHeight == null)
            {
                throw new Exception("Room Supply Plenum Not Found");
            }

            supplyHeight.Name = m_strConstant.Supply_plenum_height;
            createAndStoreProperty(supplyHeight, PreSimulationReportProperty.ValueType.SPECIFICATION);
            m_propertyComm.Add(m_strConstant.Supply_plenum_height, new DoubleComm(rm.SupplyPlenumHeight.Value, rm.SupplyPlenumHeight.Quantity));

            // The return plenum follows the supply plenum steps exactly, with its own label and
            // key.
            var returnHeight = rm.ReturnPlenumHeight.Duplicate(Context) as DoubleComm;

            if (returnHeight == null)
            {
                throw new Exception("Room Supply Plenum Not Found");
            }

            returnHeight.Name = m_strConstant.Return_plenum_height;
            createAndStoreProperty(returnHeight, PreSimulationReportProperty.ValueType.SPECIFICATION);
            m_propertyComm.Add(m_strConstant.Return_plenum_height, new DoubleComm(rm.ReturnPlenumHeight.Value, rm.ReturnPlenumHeight.Quantity));
        }

        /// <summary>
        /// Uses the first CracContainer match, so at least one container is expected. Units are
        /// counted and summed by flow direction. A unit whose Flow is neither Downflow nor
        /// Frontflow is counted as upflow.
        /// </summary>
        private void getCracInfo()
        {
            var cracList = (CoolSimDocument.GetCommChildrenByType("CracContainer", true) ?? throw new Exception("No CRAC Container Found"))[0];

            var cracCon = (CracContainer)cracList;
            var upCrac = 0;
            var frontCrac = 0;
            var downCrac = 0;
            double upCracFlowRate = 0;
            double frontCracFlowRate = 0;
            double downCracFlowRate = 0;
            double upCracCoolCap = 0;
            double frontCracCoolCap = 0;
            double downCracCoolCap = 0;

            // Each item is cast to Crac by the foreach, so a non-Crac child of the container
            // throws InvalidCastException. Supply flow is summed only for units whose coil is on,
            // but cooling capacity is summed for every unit.
            foreach (Crac item in cracCon)
            {
                switch (item.Flow)
                {
                    case Crac.FlowType.Downflow:
                        downCrac++;
                        if (item.CoilOn.Value)
                        {
                            downCracFlowRate += item.FlowRate.Value;
                        }
                        else
                        {
                            // A unit with its coil off writes an entry under the isCoilOn key.
                            // Later, only the presence of that key is read, not its value: any
                            // coil-off unit suppresses the CRAC Parameter Variation summary row.
                            m_propertyComm[m_strConstant.isCoilOn] = new BoolComm(true);
                        }

                        downCracCoolCap += item.CoolingCapacity.Value;
                        break;
                    case Crac.FlowType.Frontflow:
                        frontCrac++;
                        if (item.CoilOn.Value)
                        {
                            frontCracFlowRate += item.FlowRate.Value;
                        }

                        else
                        {
                            m_propertyComm[m_strConstant.isCoilOn] = new BoolComm(true);
                        }

                        frontCracCoolCap += item.CoolingCapacity.Value;
                        break;
                    default:
                        upCrac++;
                        if (item.CoilOn.Value)
                        {
                            upCracFlowRate += item.FlowRate.Value;
                        }
                        else
                        {
                            // The indexer assignment replaces an existing entry rather than
                            // throwing, so several coil-off units across directions leave a single
                            // key.
                            m_propertyComm[m_strConstant.isCoilOn] = new BoolComm(false);
                        }

                        upCracCoolCap += item.CoolingCapacity.Value;
                        break;
                }
            }

            var numberDc = new IntegerComm(downCrac)
            {
                Name = m_strConstant.Number_of_Downflow_CRAC_units
            };
            var numberFc = new IntegerComm(frontCrac)
            {
                Name = m_strConstant.Number_of_Frontflow_CRAC_units
            };
            var numberUc = new IntegerComm(upCrac)
            {
                Name = m_strConstant.Number_of_Upflow_CRAC_units
            };
            var numberTc = new IntegerComm(downCrac + frontCrac + upCrac)
            {
                Name = m_strConstant.Total_number_of_CRAC_units
            };
            

            // Only the three per-direction counts become rows. The total count is kept in the
            // dictionary, where the thermal section uses it to decide whether to add the CRAC
            // details link.
            createAndStoreProperty(numberDc, PreSimulationReportProperty.ValueType.SPECIFICATION);
            createAndStoreProperty(numberFc, PreSimulationReportProperty.ValueType.SPECIFICATION);
            createAndStoreProperty(numberUc, PreSimulationReportProperty.ValueType.SPECIFICATION);

            m_propertyComm.Add(m_strConstant.Number_of_Downflow_CRAC_units, new IntegerComm(downCrac));
            m_propertyComm.Add(m_strConstant.Number_of_Frontflow_CRAC_units, new IntegerComm(frontCrac));
            m_propertyComm.Add(m_strConstant.Number_of_Upflow_CRAC_units, new IntegerComm(upCrac));
            // Example: 2 downflow, 1 frontflow and 0 upflow units store 3 here.
            m_propertyComm.Add(m_strConstant.Total_number_of_CRAC_units, new IntegerComm(upCrac + frontCrac + downCrac));

            // A per-direction supply key exists only when that direction has units. If all of
            // those units have their coil off, the key holds 0.
            if (downCrac > 0)
            {
                var downCracFlow = new DoubleComm(downCracFlowRate)
                {
                    Quantity = m_strConstant.VolumeFlowRate
                };
                m_propertyComm.Add(m_strConstant.Supply_air_flow_rate_from_Downflow_CRACs, downCracFlow);
            }
            if (frontCrac > 0)
            {
                var frontCracFlow = new DoubleComm(frontCracFlowRate)
                {
                    Quantity = m_strConstant.VolumeFlowRate
                };
                m_propertyComm.Add(m_strConstant.Supply_air_flow_rate_from_Frontflow_CRACs, frontCracFlow);
            }
            if (upCrac > 0)
            {
                var upCracFlow = new DoubleComm(upCracFlowRate)
                {
                    Quantity = m_strConstant.VolumeFlowRate
                };
                m_propertyComm.Add(m_strConstant.Supply_air_flow_rate_from_Upflow_CRACs, upCracFlow);
            }

            // Sums only coil-on flow. Example: downflow units at 3000 and 2500 with coils on and a
            // frontflow unit at 1500 with its coil off give 5500.
            var total = downCracFlowRate + upCracFlowRate + frontCracFlowRate;


            // The total supply key is added only when some coil-on flow exists. When it is absent,
            // the air-flow section skips its return temperature index block entirely.
            if (total != 0)
            {
                var totalFlow = new DoubleComm(total, m_strConstant.VolumeFlowRate);
                m_propertyComm.Add(m_strConstant.Total_Supply_air_flow_rate, totalFlow);
            }

            // Capacity keys are added only for directions with a nonzero summed capacity. The
            // thermal section shows them in the order downflow, supplemental, frontflow, upflow.
            if (downCracCoolCap != 0)
            {
                var downCracCoolingCapacity = new DoubleComm(downCracCoolCap, m_strConstant.CoolingCapacity)
                {
                    Name = m_strConstant.Estimated_Downflow_CRAC_cooling_capacity
                };
                m_propertyComm.Add(m_strConstant.Estimated_Downflow_CRAC_cooling_capacity, downCracCoolingCapacity);
            }

            if (frontCracCoolCap != 0)
            {
                var frontCracCoolingCapacity = new DoubleComm(frontCracCoolCap, m_strConstant.CoolingCapacity)
                {
                    Name = m_strConstant.Estimated_Frontflow_CRAC_cooling_capacity
                };
                m_propertyComm.Add(m_strConstant.Estimated_Frontflow_CRAC_cooling_capacity, frontCracCoolingCapacity);
            }


            if (upCracCoolCap != 0)
            {
                var upCracCoolingCapacity = new DoubleComm(upCracCoolCap, m_strConstant.CoolingCapacity)
                {
                    Name = m_strConstant.Estimated_Upflow_CRAC_cooling_capacity
                };
                m_propertyComm.Add(m_strConstant.Estimated_Upflow_CRAC_cooling_capacity, upCracCoolingCapacity);
            }



        }

        /// <summary>
        /// Uses the first VelocityIOContainer match and counts its items by enumeration. A row and
        /// key appear only when the count is above zero.
        /// </summary>
        private void getVelocityIoInfo()
        {
            var velList = (CoolSimDocument.GetCommChildrenByType("VelocityIOContainer", true) ?? throw new Exception("No VelocityIO Container Found!!"))[0];

            var vel = (VelocityIOContainer)velList;
            var count = 0;

            // The foreach casts each element to VelocityIO, so a child of another type throws
            // instead of being skipped.
            foreach (VelocityIO item in vel)
            {
                count++;
            }

            if (count > 0)
            {
                var number = new IntegerComm(count)
                {
                    Name = m_strConstant.Number_of_VelocityIOs
                };
                createAndStoreProperty(number, PreSimulationReportProperty.ValueType.SPECIFICATION);
                m_propertyComm.Add(m_strConstant.Number_of_VelocityIOs, number);
            }
        }

        /// <summary>
        /// Uses the first RackRowContainer match. Rows, racks, demand airflow and heat load are
        /// totalled over every rack in every row. Example: rows holding 3 and 2 racks give 2 rows
        /// and 5 racks.
        /// </summary>
        private void getRackRowInfo()
        {
            var rackRowList = (CoolSimDocument.GetCommChildrenByType("RackRowContainer", true) ?? throw new Exception("No RackRow Container Found!!"))[0];

            var rackrow = (RackRowContainer)rackRowList;
            var rowNumber = 0;
            var rackNumber = 0;
            // Accumulated in place through its Value property. The same object is later stored
            // under the RACK demand key.
            var demandAirflow = new DoubleComm(0, m_strConstant.VolumeFlowRate);
            double heatLoad = 0;

            foreach (RackRow item in rackrow)
            {
                rowNumber++;
                rackNumber += item.Racks.Count;
                foreach (Rack itemRack in item.Racks)
                {
                    demandAirflow.Value += itemRack.FlowRate.Value;
                    heatLoad += itemRack.HeatLoad.Value;
                }
            }

            // Nothing is recorded when there are no racks, even if empty rack rows exist. Heat
            // load and demand airflow go only into the dictionary and become rows in the
            // assessment sections.
            if (rackNumber > 0)
            {
                var rackLoad = new DoubleComm(heatLoad, m_strConstant.Power)
                {
                    Name = m_strConstant.Heat_Load_RACK
                };
                    
                var rackRowCount = new IntegerComm(rowNumber)
                {
                    Name = m_strConstant.Number_of_RACK_rows
                };
                var rackCount = new IntegerComm(rackNumber)
                {
                    Name = m_strConstant.Total_number_of_RACK
                };

                createAndStoreProperty(rackRowCount, PreSimulationReportProperty.ValueType.SPECIFICATION);
                createAndStoreProperty(rackCount, PreSimulationReportProperty.ValueType.SPECIFICATION);

                m_propertyComm.Add(m_strConstant.Heat_Load_RACK, rackLoad);
                m_propertyComm.Add(m_strConstant.Number_of_RACK_rows, rackRowCount);
                m_propertyComm.Add(m_strConstant.Total_number_of_RACK, rackCount);
                m_propertyComm.Add(m_strConstant.Demand_air_flow_rate_from_RACK, demandAirflow);
                
            }
        }

        /// <summary>
        /// Uses the first TileRowContainer match and counts rows and tiles across all rows. The
        /// percentOpen values are also totalled.
        /// </summary>
        private void getTileRowInfo()
        {
            var tileRowList = (CoolSimDocument.GetCommChildrenByType("TileRowContainer", true) ?? throw new Exception("No TileRow Container found !!"))[0];

            var tileeRow = (TileRowContainer)tileRowList;
            var rowNumber = 0;
            var tileNumber = 0;
            double percentageTile = 0;

            foreach (TileRow item in tileeRow)
            {
                rowNumber++;
                tileNumber += item.Tiles.Count;
                foreach (Tile itemTileRow in item.Tiles)
                {
                    percentageTile += itemTileRow.PercentOpenArea.Value;
                }
            }

            // Keyed on the tile count, so rows that hold no tiles produce no row and no key. The
            // tile count key feeds the average tile flow calculation.
            if (tileNumber > 0)
            {
                var tilePercentage = new DoubleComm(percentageTile, m_strConstant.Power)
                {
                    Name = m_strConstant.Tile_Percentage_Opening
                };
                
                var tileRowCount = new IntegerComm(rowNumber)
                {
                    Name = m_strConstant.Number_of_TILE_rows
                };
                var tileCount = new IntegerComm(tileNumber)
                {
                    Name = m_strConstant.Total_number_of_TILE
                };
                createAndStoreProperty(tileRowCount, PreSimulationReportProperty.ValueType.SPECIFICATION);
                createAndStoreProperty(tileCount, PreSimulationReportProperty.ValueType.SPECIFICATION);

                
                m_propertyComm.Add(m_strConstant.Number_of_TILE_rows, tileRowCount);
                m_propertyComm.Add(m_strConstant.Total_number_of_TILE, tileCount);
            }

            
        }

        /// <summary>
        /// Unlike the container-based gatherers, this one takes every child the lookup returns and
        /// keeps only those whose Type string equals the class name. A null lookup result throws.
        /// </summary>
        private void getPDUInfo()
        {
            var pduList = CoolSimDocument.GetCommChildrenByType("PDU", true);

            if (pduList == null) {
                throw new Exception("No PDU Container Found!!");
            }

            var pdus = new List<PDU>();

            // nameof(PDU) is the literal "PDU", so the filter is an exact, case-sensitive string
            // comparison on each child's Type.
            foreach (var pdu in pduList.Where(lPdu => lPdu.Type == nameof(PDU)))
            {
                pdus.Add((PDU) pdu);
            }

            var count = 0;
            var demandAirflow = new DoubleComm(0, m_strConstant.VolumeFlowRate);
            double heatLoad = 0;

            // Totals airflow and heat over the filtered PDUs. Example: PDUs at 200 and 300 store
            // 500 under the PDU demand key.
            foreach (var item in pdus)
            {
                count++;
                demandAirflow.Value += item.FlowRate.Value;
                heatLoad += item.HeatLoad.Value;
            }

            // The count and heat rows are added and the three keys stored only when at least one
            // PDU passed the filter.
            if (count > 0)
            {
                var number = new IntegerComm(count)
                {
                    Name = m_strConstant.Number_of_PDUs
                };
                createAndStoreProperty(number, PreSimulationReportProperty.ValueType.SPECIFICATION);

                var pduLoad = new DoubleComm(heatLoad, m_strConstant.Power)
                {
                    Name = m_strConstant.Heat_Load_PDU
                };

                createAndStoreProperty(pduLoad, PreSimulationReportProperty.ValueType.SPECIFICATION);

                m_propertyComm.Add(m_strConstant.Heat_Load_PDU, pduLoad);
                m_propertyComm.Add(m_strConstant.Number_of_PDUs, number);
                m_propertyComm.Add(m_strConstant.Demand_air_flow_rate_from_PDU, demandAirflow);
            }
        }

        /// <summary>
        /// Uses the first BaffleContainer match. Only the baffle count becomes a row and a
        /// dictionary entry, and only when it is above zero.
        /// </summary>
        private void getBaffleInfo()
        {
            var baffleList = (CoolSimDocument.GetCommChildrenByType("BaffleContainer", true) ?? throw new Exception("No Baffle Container Found!"))[0];

            var baffle = (BaffleContainer)baffleList;
            var count = 0;
            double percentageBaffle = 0;

            foreach (Baffle item in baffle)
            {
                count++;
                percentageBaffle = item.PercentOpenArea.Value;
            }

            if (count > 0)
            {
                var number = new IntegerComm(count)
                {
                    Name = m_strConstant.Number_of_Baffles
                };
                createAndStoreProperty(number, PreSimulationReportProperty.ValueType.SPECIFICATION);
               
                var baffleyPercentage = new DoubleComm(percentageBaffle, m_strConstant.Baffle_Percentage_Opening)
                {
                    Name = m_strConstant.Baffle_Percentage_Opening
                };

                m_propertyComm.Add(m_strConstant.Number_of_Baffles, number);
            }
        }

        /// <summary>
        /// Filters children by their Type string, the same way as the PDU gatherer. A null lookup
        /// result throws.
        /// </summary>
        private void getGrillInfo()
        {
            var grillList = CoolSimDocument.GetCommChildrenByType("Grill", true);

            if (grillList == null)
            {
                throw new Exception("No Grill Container Found!!");
            }
            var grills = new List<Grill>();

            foreach (var grill in grillList.Where(lgrill => lgrill.Type == nameof(Grill)))
            {
                grills.Add((Grill) grill);
            }

            var count = 0;
            double grillPercentage = 0;

            foreach (var item in grills)
            {
                count++;
                grillPercentage = item.PercentOpenArea.Value;
            }

            // The grill count row and key are added when at least one grill passed the filter. The
            // air-flow section reads that key when deciding on the average grill flow row.
            if (count > 0)
            {
                var number = new IntegerComm(count)
                {
                    Name = m_strConstant.Number_of_Grills
                };
               
                createAndStoreProperty(number, PreSimulationReportProperty.ValueType.SPECIFICATION);

                m_propertyComm.Add(m_strConstant.Number_of_Grills, number);
                var grillyPercentage = new DoubleComm(grillPercentage, m_strConstant.Grill_Percentage_Opening) {
                    Name = m_strConstant.Grill_Percentage_Opening
                };
                
            }
        }

        /// <summary>
        /// Uses the first CableContainer match and enumerates its items as Cutout. A count above
        /// zero adds a row and a key.
        /// </summary>
        private void getCableInfo()
        {
            var cableList = (CoolSimDocument.GetCommChildrenByType("CableContainer", true) ?? throw new Exception("No Cable Container Found!!"))[0];

            var cable = (CableContainer)cableList;
            var count = 0;
            double cablePercentage = 0;

            foreach (Cutout item in cable)
            {
                count++;
                cablePercentage = item.PercentOpenArea.Value;
            }

            if (count > 0)
            {

                var number = new IntegerComm(count)
                {
                    Name = m_strConstant.Number_of_Cables
                };
                
                createAndStoreProperty(number, PreSimulationReportProperty.ValueType.SPECIFICATION);

                m_propertyComm.Add(m_strConstant.Number_of_Cables, number);

                var cablePercentageProperty = new DoubleComm(cablePercentage, m_strConstant.Cable_Percentage_Opening)
                {
                    Name = m_strConstant.Cable_Percentage_Opening
                };
            }
        }

        /// <summary>
        /// Uses the first SupplementalCoolingContainer match. A count above zero adds the count row
        /// and count key, plus the estimated capacity key that the thermal section later shows as a
        /// row.
        /// </summary>
        private void getSuplementalCoolerInfo()
        {
            var supCoolerList = (CoolSimDocument.GetCommChildrenByType("SupplementalCoolingContainer", true) ?? throw new Exception("No SupplementalCooling Container found"))[0];

            var supCooler = (SupplementalCoolingContainer)supCoolerList;
            var count = 0;
            double supCoolingCapacity = 0;
            double supCoolerSupplytemp = 0;
            double supCoolerThermostattemp = 0;
            double supCoolerflowRate = 0;

            foreach (SupplementalCooler item in supCooler)
            {
                count++;
                supCoolingCapacity = item.CoolingCapacity.Value;
                supCoolerSupplytemp = item.SupplyTemp.Value;
                supCoolerThermostattemp = item.ThermostatTemperature.Value;
                supCoolerflowRate = item.FlowRate.Value;
            }

            if (count > 0)
            {
                var number = new IntegerComm(count)
                {
                    Name = m_strConstant.Number_of_SupCooler
                };
                

                createAndStoreProperty(number, PreSimulationReportProperty.ValueType.SPECIFICATION);            

                m_propertyComm.Add(m_strConstant.Number_of_SupCooler, number);


                var supCoolingCapacityComm = new DoubleComm(supCoolingCapacity, m_strConstant.SupCooler_Cooling_Capacity) {
                    Name = m_strConstant.SupCooler_Cooling_Capacity
                };
                var estimatedsupCoolingCapacityComm = new DoubleComm(supCoolingCapacity, m_strConstant.Estimated_SupplementalCooler_Cooling_Capacity)
                {
                    Name = m_strConstant.Estimated_SupplementalCooler_Cooling_Capacity
                };

                m_propertyComm.Add(m_strConstant.Estimated_SupplementalCooler_Cooling_Capacity, estimatedsupCoolingCapacityComm);

                var supplyTemp = new DoubleComm(supCoolerSupplytemp, m_strConstant.SupCooler_Supply_Temperature)
                {
                    Name = m_strConstant.SupCooler_Supply_Temperature
                };
                

                var thermostatTemp = new DoubleComm(supCoolerThermostattemp, m_strConstant.SupCooler_Thermostat_Temperature)
                {
                    Name = m_strConstant.SupCooler_Thermostat_Temperature
                };
                

                var flowRate = new DoubleComm(supCoolerflowRate, m_strConstant.SupCooler_Flowrate)
                {
                    Name = m_strConstant.SupCooler_Flowrate
                };
                

            }
        }

        private void getDiffuserInfo()
        {
            var diffuserList = (CoolSimDocument.GetCommChildrenByType("DiffuserContainer", true) ?? throw new Exception("No Diffuser Container Found!!"))[0];

            var diffuser = (DiffuserContainer)diffuserList;
            var count = 0;
            double diffuserPercentage = 0;

            foreach (Diffuser item in diffuser)
            {
                count++;
                diffuserPercentage = item.PercentOpenArea.Value;
            }

            if (count > 0)
            {
                var number = new IntegerComm(count)
                {
                    Name = m_strConstant.Number_of_Diffusers
                };
                

                createAndStoreProperty(number, PreSimulationReportProperty.ValueType.SPECIFICATION);




                var diffuserPercent = new DoubleComm(diffuserPercentage, m_strConstant.Diffuser_Percentage_Opening)
                {
                    Name = m_strConstant.Diffuser_Percentage_Opening
                };
                createAndStoreProperty(diffuserPercent, PreSimulationReportProperty.ValueType.SPECIFICATION);

                m_propertyComm.Add(m_strConstant.Number_of_Diffusers, number);
                m_propertyComm.Add(m_strConstant.Diffuser_Percentage_Opening, diffuserPercent);
            }
        }

        /// <summary>
        /// Shows the stored per-direction supply flows and the RACK and PDU demand flows as
        /// air-flow rows. It then derives the total demand, the return temperature index, the
        /// average tile flow, the average grill flow and an optional CPV summary link. A present
        /// key holding a non-DoubleComm value throws.
        /// </summary>
        private void getAirFlowAssesmentInfo()
        {
            double demandAirFlow = 0;

            if (m_propertyComm.ContainsKey(m_strConstant.Supply_air_flow_rate_from_Downflow_CRACs))
            {
                if (!(m_propertyComm[m_strConstant.Supply_air_flow_rate_from_Downflow_CRACs] is DoubleComm downCracAirFlow))
                {
                    throw new Exception("Total air supplied from Downflow CRACs is not correct ");
                }
                downCracAirFlow.Name = m_strConstant.Supply_air_flow_rate_from_Downflow_CRACs;
                // The stored object itself is renamed and added, so the row and the dictionary
                // entry share one instance.
                createAndStoreProperty(downCracAirFlow, PreSimulationReportProperty.ValueType.AIR_FLOW_ASSESMENT);
            }
            if (m_propertyComm.ContainsKey(m_strConstant.Supply_air_flow_rate_from_Frontflow_CRACs))
            {
                if (!(m_propertyComm[m_strConstant.Supply_air_flow_rate_from_Frontflow_CRACs] is DoubleComm upCracAirFlow))
                {
                    throw new Exception("Total air supplied from Frontflow CRACs is not correct ");
                }
                upCracAirFlow.Name = m_strConstant.Supply_air_flow_rate_from_Frontflow_CRACs;
                createAndStoreProperty(upCracAirFlow, PreSimulationReportProperty.ValueType.AIR_FLOW_ASSESMENT);

            }
            if (m_propertyComm.ContainsKey(m_strConstant.Supply_air_flow_rate_from_Upflow_CRACs))
            {
                if (!(m_propertyComm[m_strConstant.Supply_air_flow_rate_from_Upflow_CRACs] is DoubleComm totalairSupply))
                {
                    throw new Exception("Total air supplied from Upflow CRACs is not correct ");
                }
                totalairSupply.Name = m_strConstant.Supply_air_flow_rate_from_Upflow_CRACs;
                createAndStoreProperty(totalairSupply, PreSimulationReportProperty.ValueType.AIR_FLOW_ASSESMENT);
            }


            if (m_propertyComm.ContainsKey(m_strConstant.Demand_air_flow_rate_from_RACK))
            {
                if (!(m_propertyComm[m_strConstant.Demand_air_flow_rate_from_RACK] is DoubleComm rackDemandAirFlow))
                {
                    throw new Exception("Demand Air Flow Rate from RACK is not correct ");
                }
                rackDemandAirFlow.Name = m_strConstant.Demand_air_flow_rate_from_RACK;
                createAndStoreProperty(rackDemandAirFlow, PreSimulationReportProperty.ValueType.AIR_FLOW_ASSESMENT);

            }

            if (m_propertyComm.ContainsKey(m_strConstant.Demand_air_flow_rate_from_PDU))
            {
                if (!(m_propertyComm[m_strConstant.Demand_air_flow_rate_from_PDU] is DoubleComm pduDemandAirFlow))
                {
                    throw new Exception("TDemand Air Flow Rate from PDU is not correct ");
                }
                pduDemandAirFlow.Name = m_strConstant.Demand_air_flow_rate_from_PDU;
                createAndStoreProperty(pduDemandAirFlow, PreSimulationReportProperty.ValueType.AIR_FLOW_ASSESMENT);

            }



            // Total demand is filled only when both the PDU and RACK keys exist and otherwise
            // stays 0. Example: PDU 500 plus RACK 4500 gives 5000.
            if (m_propertyComm.ContainsKey(m_strConstant.Demand_air_flow_rate_from_PDU) && m_propertyComm.ContainsKey(m_strConstant.Demand_air_flow_rate_from_RACK))
            {
                demandAirFlow = ((DoubleComm)m_propertyComm[m_strConstant.Demand_air_flow_rate_from_PDU]).Value + ((DoubleComm)m_propertyComm[m_strConstant.Demand_air_flow_rate_from_RACK]).Value;
            }

            var demandAirFlowRate = new DoubleComm(demandAirFlow, m_strConstant.VolumeFlowRate)
            {
                Name = m_strConstant.Total_Demand_air_flow_rate
            };
            // Always stored, even as 0, so later code may rely on this key after this point.
            m_propertyComm.Add(m_strConstant.Total_Demand_air_flow_rate, demandAirFlowRate);


            // The inner check on a nonzero value is met whenever this key exists, because the CRAC
            // gatherer stores total supply only when it is nonzero.
            if (m_propertyComm.ContainsKey(m_strConstant.Total_Supply_air_flow_rate))
            {
                var supplyAirFlowRate = (DoubleComm)m_propertyComm[m_strConstant.Total_Supply_air_flow_rate];

                if (supplyAirFlowRate.Value != 0 && m_propertyComm.ContainsKey(m_strConstant.Total_Demand_air_flow_rate))
                {
                    if (m_propertyComm.ContainsKey(m_strConstant.Demand_air_flow_rate_from_PDU))
                    {
                        // The index is PDU demand as a percentage of total supply, rounded to two
                        // decimals. Example: PDU 500 over supply 4000 gives 12.5.
                        var returnTemperatureIndex = Convert.ToString(Math.Round(((DoubleComm)m_propertyComm[m_strConstant.Demand_air_flow_rate_from_PDU]).Value * 100 / ((DoubleComm)m_propertyComm[m_strConstant.Total_Supply_air_flow_rate]).Value, 2));

                        // The suffix compares total supply with total demand. Continuing the
                        // example, supply 4000 against demand 5000 gives "12.5 % Net RACK
                        // Recirculation ". Supply above demand gives "Net Bypass Airflow", and
                        // equal values give "Balanced".
                        returnTemperatureIndex = supplyAirFlowRate.Value > demandAirFlow ? returnTemperatureIndex + " % Net Bypass Airflow" : supplyAirFlowRate.Value < demandAirFlow ? returnTemperatureIndex + " % Net RACK Recirculation " : returnTemperatureIndex + " % Balanced ";

                        var returnTemperatureIndexProperty = new StringComm(returnTemperatureIndex)
                        {
                            Name = m_strConstant.Return_Temperature_Index_Percentage
                        };
                        createAndStoreProperty(returnTemperatureIndexProperty, PreSimulationReportProperty.ValueType.AIR_FLOW_ASSESMENT);
                        
                        // The warning is added only when supply falls short of demand, after the
                        // index row. Its text contains line breaks, which export splits into
                        // separate table rows.
                        if (supplyAirFlowRate.Value < demandAirFlow)
                        {
                            var returnTemperatureWarning = new StringComm("Supply air flow rate is lower than demand air flow rate from the RACK.\nThis can cause hot spots in the data center due to air recirculation through the servers.\nServers located at the top or at the end of the RACK row may not receive adequate cooling.")
                            {
                                Name = m_strConstant.WARNING_Return_Temperature_Index
                            };
                            createAndStoreProperty(returnTemperatureWarning, PreSimulationReportProperty.ValueType.WARNING);
                            
                        }
                    }
                }
                else
                {
                    var noCoolingUnitWarning = new StringComm("No Coolling unit found.")
                    {
                        Name = m_strConstant.WARNING_Return_Temperature_Index
                    };
                    createAndStoreProperty(noCoolingUnitWarning,PreSimulationReportProperty.ValueType.WARNING);
                }
            }


            // The average tile flow uses only downflow CRAC supply divided by the tile count.
            // Example: 6000 over 40 tiles gives 150. It is skipped when either value is zero, so
            // there is no division by zero here.
            double airFlowForTile = 0;
            var supplyAirForTile = 0.0;
            if (m_propertyComm.ContainsKey(m_strConstant.Supply_air_flow_rate_from_Downflow_CRACs))
            {
                supplyAirForTile = ((DoubleComm)m_propertyComm[m_strConstant.Supply_air_flow_rate_from_Downflow_CRACs]).Value;
            }

            var totalTile = 0;
            if (m_propertyComm.ContainsKey(m_strConstant.Total_number_of_TILE))
            {
                totalTile = ((IntegerComm)m_propertyComm[m_strConstant.Total_number_of_TILE]).Value;
            }

            if (supplyAirForTile != 0 && totalTile != 0)
            {
                airFlowForTile = supplyAirForTile / totalTile;

                var avgFlowRate = new DoubleComm(airFlowForTile, m_strConstant.VolumeFlowRate)
                {
                    Name = m_strConstant.Estimated_average_flow_rate_through_perforated_tiles
                };
               
                createAndStoreProperty(avgFlowRate, PreSimulationReportProperty.ValueType.AIR_FLOW_ASSESMENT);
                m_propertyComm.Add(m_strConstant.Estimated_average_flow_rate_through_perforated_tiles, avgFlowRate);

            }


            var tilePercentage = 0.0;

            if (m_propertyComm.ContainsKey(m_strConstant.Tile_Percentage_Opening))
            {
                tilePercentage = ((DoubleComm)m_propertyComm[m_strConstant.Tile_Percentage_Opening]).Value;
            }
            tilePercentage = tilePercentage / (totalTile * 100);

            if (m_propertyComm.ContainsKey(m_strConstant.TileRow_Area))
            {
                var areaOfTile = ((DoubleComm)m_propertyComm[m_strConstant.TileRow_Area]).Value;

                areaOfTile = areaOfTile / totalTile;

                

                var overAllDischargeCoefficient = 1 / (tilePercentage * tilePercentage);

               

                var overAllDischargeCoefficient1 = Math.Pow(0.707 * Math.Pow(1 - tilePercentage, 0.375) + (1 - tilePercentage), 2);

               

                var airDensity = ((DoubleComm)m_propertyComm[m_strConstant.Room_Density]).Value;
                var pressDrop = Math.Pow(airFlowForTile / areaOfTile, 2);

                
            }


            // The average grill flow is total supply divided by the stored grill area value when
            // that value is positive, and 0 otherwise.
            var grillAvgSupplyAirFlow = new DoubleComm(0, m_strConstant.VolumeFlowRate);
            var totalSupply = 0.0;
            if (m_propertyComm.ContainsKey(m_strConstant.Grills_Area))
            {
               totalSupply = ((DoubleComm)m_propertyComm[m_strConstant.Grills_Area]).Value; 
            }
            
            if (totalSupply > 0)
            {
                grillAvgSupplyAirFlow.Value = ((DoubleComm)m_propertyComm[m_strConstant.Total_Supply_air_flow_rate]).Value / totalSupply;
            }
            else
            {
                grillAvgSupplyAirFlow.Value = 0;
            }

            var no = 0;
            if (m_propertyComm.ContainsKey(m_strConstant.Number_of_Grills))
            {
                no = ((IntegerComm)m_propertyComm[m_strConstant.Number_of_Grills]).Value;
            }

            // Shown only when grills exist and the grill area value is positive. The dictionary
            // entry and the row share one object, so renaming it after the Add still changes the
            // stored entry.
            if (no > 0 && totalSupply > 0 )
            {

                m_propertyComm.Add(m_strConstant.Estimated_average_flow_rate_through_Grills, grillAvgSupplyAirFlow);
                grillAvgSupplyAirFlow.Name = m_strConstant.Estimated_average_flow_rate_through_Grills;
                createAndStoreProperty(grillAvgSupplyAirFlow, PreSimulationReportProperty.ValueType.AIR_FLOW_ASSESMENT);
            }
           
            // Looks up the CRAC Parameter Variation package by name and casts it, so a package of
            // another type throws. Its run containers are refreshed before being counted, so the
            // count reflects the current document.
            var cpv = (CracFailureAnalysisComm)m_app.CurrentContext.CurrentPackage["CRAC Parameter Variation"];

            cpv.UpdateRunContainers(m_context);
            var cpvCount = cpv.RunDataContainer.Count;

            // The CPV summary link row is added only when failure analysis is enabled, at least
            // one run exists and no coil-off CRAC put the isCoilOn key in the dictionary.
            if (cpv.UseCracFailureAnalysis && cpvCount > 0 && !m_propertyComm.ContainsKey(m_strConstant.isCoilOn)) {
                var cpvSummary = new StringComm("");

                cpvSummary.Name = m_strConstant.View_CPV_Summary;
           
                createAndStoreProperty(cpvSummary, PreSimulationReportProperty.ValueType.VIEW_IN_DETAIL);
            }


        }

        /// <summary>
        /// Reads stored values with 0 defaults, derives heat density and total IT load, and adds
        /// the thermal rows and the VIEW_IN_DETAIL link rows. Those link rows carry an empty
        /// string; their names are the labels that openComponentEditor maps to component types.
        /// </summary>
        private void getThermalFlowAssesmentInfo()
        {

            double pduTotalHeatLoad = 0;

            if (m_propertyComm.ContainsKey(m_strConstant.Heat_Load_PDU))
            {
                pduTotalHeatLoad = ((DoubleComm)m_propertyComm[m_strConstant.Heat_Load_PDU]).Value;
            }

            double rackTotalHeatLoad = 0;

            if (m_propertyComm.ContainsKey(m_strConstant.Heat_Load_RACK))
            {
                rackTotalHeatLoad = ((DoubleComm)m_propertyComm[m_strConstant.Heat_Load_RACK]).Value;
            }

            var baffleP = 0.0;
            if (m_propertyComm.ContainsKey(m_strConstant.Baffle_Percentage_Opening))
            {
                baffleP = ((DoubleComm)m_propertyComm[m_strConstant.Baffle_Percentage_Opening]).Value;
            }

            var cableP = 0.0;
            if (m_propertyComm.ContainsKey(m_strConstant.Cable_Percentage_Opening))
            {
                cableP = ((DoubleComm)m_propertyComm[m_strConstant.Cable_Percentage_Opening]).Value;

            }
            var diffuserP = 0.0;
            if (m_propertyComm.ContainsKey(m_strConstant.Diffuser_Percentage_Opening))
            {
                diffuserP = ((DoubleComm)m_propertyComm[m_strConstant.Diffuser_Percentage_Opening]).Value;

            }

            var tileP = 0.0;
            if (m_propertyComm.ContainsKey(m_strConstant.Tile_Percentage_Opening))
            {
                tileP = ((DoubleComm)m_propertyComm[m_strConstant.Tile_Percentage_Opening]).Value;

            }
            var grillP = 0.0;
            if (m_propertyComm.ContainsKey(m_strConstant.Grill_Percentage_Opening))
            {
                grillP = ((DoubleComm)m_propertyComm[m_strConstant.Grill_Percentage_Opening]).Value;

            }
            var supCoolerCoolingCapacity = 0.0;
            if (m_propertyComm.ContainsKey(m_strConstant.SupCooler_Cooling_Capacity))
            {
                supCoolerCoolingCapacity = ((DoubleComm)m_propertyComm[m_strConstant.SupCooler_Cooling_Capacity]).Value;

            }
            var estimatedsupCoolerCoolingCapacity = 0.0;
            if (m_propertyComm.ContainsKey(m_strConstant.Estimated_SupplementalCooler_Cooling_Capacity))
            {
                estimatedsupCoolerCoolingCapacity = ((DoubleComm)m_propertyComm[m_strConstant.Estimated_SupplementalCooler_Cooling_Capacity]).Value;

            }
            var supCoolerSupplyTemp= 0.0;
            if (m_propertyComm.ContainsKey(m_strConstant.SupCooler_Supply_Temperature))
            {
                supCoolerSupplyTemp = ((DoubleComm)m_propertyComm[m_strConstant.SupCooler_Supply_Temperature]).Value;

            }
            var supCoolerThermostatTemp = 0.0;
            if (m_propertyComm.ContainsKey(m_strConstant.SupCooler_Thermostat_Temperature))
            {
                supCoolerThermostatTemp = ((DoubleComm)m_propertyComm[m_strConstant.SupCooler_Thermostat_Temperature]).Value;

            }
            var supCoolerFlowRate = 0.0;
            if (m_propertyComm.ContainsKey(m_strConstant.SupCooler_Flowrate))
            {
                supCoolerFlowRate = ((DoubleComm)m_propertyComm[m_strConstant.SupCooler_Flowrate]).Value;

            }



            // Total IT load is PDU heat plus RACK heat, each taken as 0 when its key is absent.
            // Example: 5000 and 45000 give 50000.
            var totalLoad = pduTotalHeatLoad + rackTotalHeatLoad;

            var room = CoolSimDocument.GetRoom();
            var units = CoolSimApplication.GetPreferredUnitsForQuantity(m_strConstant.Power, Context);
            // Heat density is formatted into the preferred power units, and the number is taken
            // back out of the display string by splitting on the first space. It is divided by the
            // floor area in the preferred area units it is labelled with. Example: 50 kW over a
            // 10 m x 5 m floor in m2 gives 1.0. A display string whose first token is not a number
            // makes Convert throw, and a zero-size room gives infinity.
            var area = Welvoro.Comm.Singletons.UnitsManager.Instance.ConvertDouble(room.Size.X.Value * room.Size.Z.Value, m_strConstant.Area, Welvoro.Comm.Singletons.UnitsManager.Instance.GetQuantityBaseUnits(m_strConstant.Area), CoolSimApplication.GetPreferredUnitsForQuantity(m_strConstant.Area, Context));
            var value = Math.Round(Convert.ToDouble(CoolSimApplication.GetDisplayStringForUnits(totalLoad, m_strConstant.Power, units, Context).Split(' ')[0]) / area, 2);
            // Built as text, so the row shows the rounded number followed by the preferred power
            // and area units, such as "1 kW/m2" for the documented example.
            var heatDensity = new StringComm(value + " " + CoolSimApplication.GetPreferredUnitsForQuantity(m_strConstant.Power, Context) + "/" + CoolSimApplication.GetPreferredUnitsForQuantity(m_strConstant.Area, Context))
            {
                Name = m_strConstant.Estimated_heat_density
            };
           
            // Stored before its row. Both the row and the entry use the same StringComm.
            m_propertyComm.Add(m_strConstant.Estimated_heat_density, heatDensity);

            createAndStoreProperty(heatDensity, PreSimulationReportProperty.ValueType.THERMAL_ASSESMENT);

            // Each present capacity key must hold a DoubleComm, or the method throws and the
            // rebuild stops part way through.
            if (m_propertyComm.ContainsKey(m_strConstant.Estimated_Downflow_CRAC_cooling_capacity))
            {
                if (!(m_propertyComm[m_strConstant.Estimated_Downflow_CRAC_cooling_capacity] is DoubleComm downCracCoolCap))
                {

                    throw new Exception();
                }

                downCracCoolCap.Name = m_strConstant.Estimated_Downflow_CRAC_cooling_capacity;
                createAndStoreProperty(downCracCoolCap, PreSimulationReportProperty.ValueType.THERMAL_ASSESMENT);

            }

            if (m_propertyComm.ContainsKey(m_strConstant.Estimated_SupplementalCooler_Cooling_Capacity))
            {
                if (!(m_propertyComm[m_strConstant.Estimated_SupplementalCooler_Cooling_Capacity] is DoubleComm estimatedSupsupCoolerCoolingCapacity))
                {

                    throw new Exception();
                }

                estimatedSupsupCoolerCoolingCapacity.Name = m_strConstant.Estimated_SupplementalCooler_Cooling_Capacity;
                createAndStoreProperty(estimatedSupsupCoolerCoolingCapacity, PreSimulationReportProperty.ValueType.THERMAL_ASSESMENT);

            }

            if (m_propertyComm.ContainsKey(m_strConstant.Estimated_Frontflow_CRAC_cooling_capacity))
            {
                if (!(m_propertyComm[m_strConstant.Estimated_Frontflow_CRAC_cooling_capacity] is DoubleComm frontCracCoolCap))
                {

                    throw new Exception();
                }

                frontCracCoolCap.Name = m_strConstant.Estimated_Frontflow_CRAC_cooling_capacity;
                createAndStoreProperty(frontCracCoolCap, PreSimulationReportProperty.ValueType.THERMAL_ASSESMENT);

            }
            if (m_propertyComm.ContainsKey(m_strConstant.Estimated_Upflow_CRAC_cooling_capacity))
            {
                if (!(m_propertyComm[m_strConstant.Estimated_Upflow_CRAC_cooling_capacity] is DoubleComm upCracCoolCap))
                {

                    throw new Exception(m_strConstant.Estimated_Upflow_CRAC_cooling_capacity + " undefined Data");
                }
                upCracCoolCap.Name = m_strConstant.Estimated_Upflow_CRAC_cooling_capacity;
                createAndStoreProperty(upCracCoolCap, PreSimulationReportProperty.ValueType.THERMAL_ASSESMENT);

            }
            // A CRAC details link is added only when the stored total CRAC count is an IntegerComm
            // above zero. The same pattern follows for each component kind, in a fixed order.
            if (m_propertyComm.ContainsKey(m_strConstant.Total_number_of_CRAC_units))
            {
                if (m_propertyComm[m_strConstant.Total_number_of_CRAC_units] is IntegerComm cracCount && cracCount.Value > 0)
                {
                    var cracDetails = new StringComm("")
                    {
                        Name = m_strConstant.View_Edit_CRAC_Details
                    };
           
                    createAndStoreProperty(cracDetails, PreSimulationReportProperty.ValueType.VIEW_IN_DETAIL);
                }
            }

            if (m_propertyComm.ContainsKey(m_strConstant.Number_of_VelocityIOs))
            {
                if (m_propertyComm[m_strConstant.Number_of_VelocityIOs] is IntegerComm velCount && velCount.Value > 0)
                {
                    var velDetails = new StringComm("");
                    velDetails.Name = m_strConstant.View_Edit_VelocityIO_Details;
                       
                    createAndStoreProperty(velDetails, PreSimulationReportProperty.ValueType.VIEW_IN_DETAIL);
                }
            }

            if (m_propertyComm.ContainsKey(m_strConstant.Number_of_Baffles))
            {
                if (m_propertyComm[m_strConstant.Number_of_Baffles] is IntegerComm bafCount && bafCount.Value > 0)
                {
                    var bafDetails = new StringComm(""){
                        Name = m_strConstant.View_Edit_BAFFLE_Details
                    };
                        
                    createAndStoreProperty(bafDetails, PreSimulationReportProperty.ValueType.VIEW_IN_DETAIL);
                }
            }

            if (m_propertyComm.ContainsKey(m_strConstant.Number_of_Grills))
            {
                if (m_propertyComm[m_strConstant.Number_of_Grills] is IntegerComm grillCount && grillCount.Value > 0)
                {
                    var grillDetails = new StringComm("");

                    grillDetails.Name = m_strConstant.View_Edit_GRILL_Details;

                    createAndStoreProperty(grillDetails, PreSimulationReportProperty.ValueType.VIEW_IN_DETAIL);
                }
            }
            if (m_propertyComm.ContainsKey(m_strConstant.Number_of_Cables))
            {
                if (m_propertyComm[m_strConstant.Number_of_Cables] is IntegerComm cableCount && cableCount.Value > 0)
                {
                    var cabDetails = new StringComm("");

                    cabDetails.Name = m_strConstant.View_Edit_CABLE_Details;

                    createAndStoreProperty(cabDetails, PreSimulationReportProperty.ValueType.VIEW_IN_DETAIL);
                }
            }
            // Tile details are keyed on the number of tile rows, not on the tile count.
            if (m_propertyComm.ContainsKey(m_strConstant.Number_of_TILE_rows))
            {
                if (m_propertyComm[m_strConstant.Number_of_TILE_rows] is IntegerComm TileCount && TileCount.Value > 0)
                {
                    var tileDetails = new StringComm("");

                    tileDetails.Name = m_strConstant.View_Edit_Tile_Details;

                    createAndStoreProperty(tileDetails, PreSimulationReportProperty.ValueType.VIEW_IN_DETAIL);
                }
            }
            if (m_propertyComm.ContainsKey(m_strConstant.Tile_Percentage_Opening))
            {
                if (m_propertyComm[m_strConstant.Tile_Percentage_Opening] is DoubleComm percentageTile)
                {


                    percentageTile.Name = m_strConstant.Tile_Percentage_Opening;
                    createAndStoreProperty(percentageTile, PreSimulationReportProperty.ValueType.THERMAL_ASSESMENT);
                }
            }

            if (m_propertyComm.ContainsKey(m_strConstant.Number_of_Diffusers))
            {
                if (m_propertyComm[m_strConstant.Number_of_Diffusers] is IntegerComm diffuserCount && diffuserCount.Value > 0)
                {
                    var diffuserDetails = new StringComm("");

                    diffuserDetails.Name = m_strConstant.View_Edit_DIFFUSER_Details;

                    createAndStoreProperty(diffuserDetails, PreSimulationReportProperty.ValueType.VIEW_IN_DETAIL);
                }
            }
            if (m_propertyComm.ContainsKey(m_strConstant.Number_of_SupCooler))
            {
                if (m_propertyComm[m_strConstant.Number_of_SupCooler] is IntegerComm supCoolerCount && supCoolerCount.Value > 0)
                {
                    var supCoolerDetails = new StringComm("");

                    supCoolerDetails.Name = m_strConstant.View_Edit_SupCooler_Details;

                    createAndStoreProperty(supCoolerDetails, PreSimulationReportProperty.ValueType.VIEW_IN_DETAIL);
                }
            }


            if (m_propertyComm.ContainsKey(m_strConstant.Number_of_RACK_rows))
            {
                if (m_propertyComm[m_strConstant.Number_of_RACK_rows] is IntegerComm rackCount && rackCount.Value > 0)
                {
                    var rackDetails = new StringComm("");

                    rackDetails.Name = m_strConstant.View_Edit_RACK_Details;

                    createAndStoreProperty(rackDetails, PreSimulationReportProperty.ValueType.VIEW_IN_DETAIL);
                }
            }

            // The RACK heat load stored by the rack gatherer is shown here, after the RACK details
            // link.
            if (m_propertyComm.ContainsKey(m_strConstant.Heat_Load_RACK))
            {
                if (!(m_propertyComm[m_strConstant.Heat_Load_RACK] is DoubleComm rackHeatLoad))
                {
                    throw new Exception(m_strConstant.Heat_Load_RACK + "Unknown Format");
                }

                rackHeatLoad.Name = m_strConstant.Heat_Load_RACK;
                createAndStoreProperty(rackHeatLoad, PreSimulationReportProperty.ValueType.THERMAL_ASSESMENT);
            }


            if (m_propertyComm.ContainsKey(m_strConstant.Number_of_PDUs))
            {
                if (m_propertyComm[m_strConstant.Number_of_PDUs] is IntegerComm pduCount && pduCount.Value > 0)
                {
                    var pduDetails = new StringComm("");

                    pduDetails.Name = m_strConstant.View_Edit_PDU_Details;

                    createAndStoreProperty(pduDetails, PreSimulationReportProperty.ValueType.VIEW_IN_DETAIL);
                }
            }

            if (m_propertyComm.ContainsKey(m_strConstant.Heat_Load_PDU))
            {
                if (!(m_propertyComm[m_strConstant.Heat_Load_PDU] is DoubleComm pduHeatLoad))
                {
                    throw new Exception(m_strConstant.Heat_Load_PDU + "Unknown Format");
                }

                pduHeatLoad.Name = m_strConstant.Heat_Load_PDU;
                createAndStoreProperty(pduHeatLoad, PreSimulationReportProperty.ValueType.THERMAL_ASSESMENT);
            }

            // The total IT load row is added on every rebuild that reaches this point, even when
            // the load is 0.
            var totalLoadProperty = new DoubleComm(totalLoad, m_strConstant.Power)
            {
                Name = m_strConstant.Total_IT_cooling_load
            };
           
            createAndStoreProperty(totalLoadProperty, PreSimulationReportProperty.ValueType.THERMAL_ASSESMENT);

            // Stored last. This is the final key added on each rebuild.
            m_propertyComm.Add(m_strConstant.Total_IT_cooling_load, totalLoadProperty);
        }


        /// <summary>
        /// Wraps a value as a report row and appends it. The row Key is copied from comm.Name at
        /// call time, so renaming the value afterwards changes its displayed value object but not
        /// the row's Key.
        /// </summary>
        private void createAndStoreProperty(ICommBase comm, PreSimulationReportProperty.ValueType value)
        {
            var preProperty = new PreSimulationReportProperty()
            {
                Key = comm.Name,
                Type = value,
                Value = comm,
            };
            m_propertiesList.Add(preProperty);
        }

        /// <summary>
        /// Writes the rows from the last rebuild without recomputing them. The Data dictionary must
        /// hold a FileName string, and its absence throws. A FileName entry of another type throws
        /// InvalidCastException.
        /// </summary>
        private void exportFile(Dictionary<string, object> data)
        {
            if (data.ContainsKey("FileName"))
            {
                var fileName = (string)data["FileName"];
           
                saveFile(fileName, m_propertiesList);
            }
            else
            {
                throw new Exception("File name with Path not Present");
            }
        }

        /// <summary>
        /// Turns a value into report text by matching its Type string to a class name. Unrecognised
        /// types fall back to ToString.
        /// </summary>
        string getObjectString(ICommBase commObject)
        {
            var typeReport = commObject.Type;
            var contentReport = commObject.ToString();

            switch (typeReport)
            {
                case nameof(TripletComm):
                    var triValue = (TripletComm)commObject;
                    // A triplet becomes three unit-formatted values joined by " X ", with every
                    // square bracket removed from the joined text.
                    contentReport = getDisplayValueWithUnit(triValue.X.Value, triValue.X.Quantity) + " X " + getDisplayValueWithUnit(triValue.Y.Value, triValue.Y.Quantity) + " X " + getDisplayValueWithUnit(triValue.Z.Value, triValue.Z.Quantity);
                    contentReport = contentReport.Replace("[", "");
                    contentReport = contentReport.Replace("]", "");
                    break;
                case nameof(DoubleComm):
                    var doubleValue = (DoubleComm)commObject;

                    contentReport = getDisplayValueWithUnit(doubleValue.Value, doubleValue.Quantity);

                    break;
                case nameof(IntegerComm):
                    var intValue = (IntegerComm)commObject;
                    contentReport = intValue.Value.ToString();
                    break;

                case nameof(StringComm):
                    var strValue = (StringComm)commObject;
                    contentReport = strValue.Value;
                    break;
                default:

                    break;
            }

            return contentReport;
        }
        /// <summary>
        /// Writes one table cell. A value containing line breaks is split, and each line is written
        /// as a nested row with an empty first cell. This terminates because the split lines
        /// contain no line breaks. Example: a warning with two line breaks produces three rows.
        /// </summary>
        private void writeInHtmlWithoutTable(StreamWriter writer, string value, double size, string font, string color = "#000000")
        {

            writer.WriteLine("<td width=400 valign=" + (char)34 + "center" + (char)34 + "align=" + (char)34 + "left" + (char)34 + ">");
            if (value.Contains("\n"))
            {

                var listOfValues = value.Split('\n');

                foreach (var item in listOfValues)
                {
                    writeInHtmlWithTable(writer, "", item, size, font, color); 

                }
            }

            else
            {
                
                // The size is printed with double.ToString, so 4.00 becomes 4 and 5.0 becomes 5.
                writer.WriteLine("<b><font face = " + font + " size=" + size.ToString() + " color = " + (char)34 + color + (char)34 + "><small> " + value + " </small></font></b>");


            }

            writer.WriteLine("</td>");

        }
        /// <summary>
        /// Writes one table row from two cells, both in the same font, size and colour.
        /// </summary>
        private void writeInHtmlWithTable(StreamWriter writer, string firstCell, string secondCell, double size, string font, string color = "#000000")
        {
            writer.WriteLine("<tr>");
          
            writeInHtmlWithoutTable(writer, firstCell, size, font,color);
            


            writeInHtmlWithoutTable(writer, secondCell, size, font,color);

            writer.WriteLine();
            writer.WriteLine("</tr>");

        }

        /// <summary>
        /// Creates or overwrites the file, since FileMode.Create truncates an existing file. It
        /// writes a page header, a two-column table of the rows, then three bordered tables built
        /// by DataViewerModel.
        /// </summary>
        private void saveFile(string fileName, List<PreSimulationReportProperty> m_populateList)
        {
            var writer = new StreamWriter(new FileStream(fileName, FileMode.Create));

            writer.WriteLine(" <!DOCTYPE HTML PUBLIC " + (char)34 + "-//W3C//DTD HTML 4.0//EN" + (char)34 + ">");
            writer.WriteLine("<html>");
            writer.WriteLine("<head>");
            writer.WriteLine("<title>CoolSim Data Center Assessment Report</title> ");
            writer.WriteLine(" <body>");
            writer.WriteLine("<font face=Tahoma size=5 color=" + (char)34 + "#000099" + (char)34 + "><b>CoolSim Data Center Assessment Report</b></font></br>");

            writer.WriteLine("<font face=Tahoma size=3 color=" + (char)34 + "#000099" + (char)34 + "><b>CoolSim : &copy 2019 Contoso Thermal Labs</b>");
            writer.WriteLine("</font>");

            writer.WriteLine("<hr width=" + (char)34 + "100%" + (char)34 + ">");
            writer.WriteLine("<table>");

            var i = 0;
         


            for (i = 0; i <= m_populateList.Count - 1; i++)
            {

                // Details-link rows are left out of the export. Headers become one large navy
                // cell, warnings get a red row labelled with the enum name, and every other row
                // shows its key and its formatted value.
                if (!m_populateList[i].Type.Equals(PreSimulationReportProperty.ValueType.VIEW_IN_DETAIL))
                {
                    if (m_populateList[i].Type.Equals(PreSimulationReportProperty.ValueType.HEADER))
                    {

                        writeInHtmlWithoutTable(writer, getObjectString(m_populateList[i].Value), 5.0, "Tahoma", "#000099");

                      
                    }

                    else if (m_populateList[i].Type.Equals(PreSimulationReportProperty.ValueType.WARNING))
                    {

                      

                        // ValueType.WARNING.ToString() yields the enum member name, so the first
                        // cell reads WARNING.
                        writeInHtmlWithTable(writer, PreSimulationReportProperty.ValueType.WARNING.ToString(), getObjectString(m_populateList[i].Value), 4.00, "Times New Roman", "#ff0000");
                      


                    }



                    else
                    {

                        writeInHtmlWithTable(writer, m_populateList[i].Key, getObjectString(m_populateList[i].Value), 4.00, "Times New Roman", "#000000");

                    }

                }




            }

            writer.WriteLine("</table>");

            // The component tables use the same type tokens that openComponentEditor produces,
            // such as RACK, CRAC and PDU.
            var datavwr = new DataViewerModel(Context);

            //Writing rack table
            writer.WriteLine("<hr width=" + (char)34 + "100%" + (char)34 + ">");
            writer.WriteLine("<td> <b><font face =  Tahoma  size=4 color=" + (char)34 + "#000099" + (char)34 + ">RACK Row Details</font></b>");
            writer.WriteLine("<table cellpadding=\"2\" cellspacing=\"2\" border=\"1\" style=\"word-break: break-all;\">");
            writer.WriteLine("<tbody>");

            // Writes a header cell for every column of the RACK table, then one cell per column
            // for each row.
            var tableRack = datavwr.createTable("RACK");
            writer.WriteLine("<tr>");
            foreach (DataColumn column in tableRack.Columns)
            {
                writer.WriteLine("<td><font face= Times New Roman  size=3 color=" + (char)34 + "#000000" + (char)34 + "> " + column.ColumnName + "</td>");
            }

            writer.WriteLine("</tr>");

            for (int j = 0; j < tableRack.Rows.Count; j++)
            {
                DataRow row = tableRack.Rows[j];
                writer.WriteLine("<tr>");

                for (int k = 0; k < tableRack.Columns.Count; k++)
                {
                    writer.WriteLine("<td><font face= Times New Roman  size=3 color=" + (char)34 + "#000000" + (char)34 + ">" + row[k].ToString());


                }

                writer.WriteLine("</font>");

                writer.WriteLine("</tr>");
            }
            writer.WriteLine("</tbody>");
            writer.WriteLine("</table>");

            //Writing CRAC table
            writer.WriteLine("<hr width=" + (char)34 + "100%" + (char)34 + ">");
            writer.WriteLine("<td> <b><font face =  Tahoma  size=4 color=" + (char)34 + "#000099" + (char)34 + ">CRAC Details</b>");
            writer.WriteLine("<table cellpadding=\"2\" cellspacing=\"2\" border=\"1\" style=\"word-break: break-all;\">");
            writer.WriteLine("<tbody>");

            // The CRAC table is written like the RACK table, except that its GUID column is left
            // out.
            var tableCRAC = datavwr.createTable("CRAC");
            writer.WriteLine("<tr>");
            foreach (DataColumn column in tableCRAC.Columns)
            {
                if (column.ColumnName != "GUID")
                {
                    writer.WriteLine("<td><font face= Times New Roman  size=3 color=" + (char)34 + "#000000" + (char)34 + "> " + column.ColumnName + "</td>");
                }
            }

            writer.WriteLine("</tr>");

            for (int j = 0; j < tableCRAC.Rows.Count; j++)
            {
                DataRow row = tableCRAC.Rows[j];
                writer.WriteLine("<tr>");

                for (int k = 0; k < tableCRAC.Columns.Count; k++)
                {
                    // The GUID column is skipped for CRAC rows, and its header cell is skipped
                    // above as well, so CRAC headers and values line up.
                    if (tableCRAC.Columns[k].ColumnName != "GUID")
                    {
                        writer.WriteLine("<td><font face= Times New Roman  size=3 color=" + (char)34 + "#000000" + (char)34 + ">" + row[k].ToString());
                    }
                    
                  

                }
                writer.WriteLine("</font>");
                writer.WriteLine("</tr>");
            }
            writer.WriteLine("</tbody>");
            writer.WriteLine("</table>");

            //Writing PDU table

            writer.WriteLine("<hr width=" + (char)34 + "100%" + (char)34 + ">");
            writer.WriteLine("<td> <b><font face =  Tahoma  size=4 color=" + (char)34 + "#000099" + (char)34 + ">PDU Details</b>");
            writer.WriteLine("<table cellpadding=\"2\" cellspacing=\"2\" border=\"1\" style=\"word-break: break-all;\">");
            writer.WriteLine("<tbody>");

            // The PDU table includes every column, GUID or not.
            var tablePDU = datavwr.createTable("PDU");
            writer.WriteLine("<tr>");
            foreach (DataColumn column in tablePDU.Columns)
            {
                writer.WriteLine("<td><font face= Times New Roman  size=3 color=" + (char)34 + "#000000" + (char)34 + "> " + column.ColumnName + "</td>");
            }

            writer.WriteLine("</tr>");

            for (int j = 0; j < tablePDU.Rows.Count; j++)
            {
                DataRow row = tablePDU.Rows[j];
                writer.WriteLine("<tr>");

                for (int k = 0; k < tablePDU.Columns.Count; k++)
                {
                    writer.WriteLine("<td><font face= Times New Roman  size=3 color=" + (char)34 + "#000000" + (char)34 + ">" + row[k].ToString());

                 

                }
                writer.WriteLine("</font>");

                writer.WriteLine("</tr>");

            }
            writer.WriteLine("</tbody>");
            writer.WriteLine("</table>");





            // Closing the writer flushes its buffered text and closes the FileStream. Until then
            // the file may be incomplete.
            writer.Close();

        }

        DataTable createTable(string component, string forwhichPurpose)
        {
            return null;
        }
    }
}

/*
 * Reshapes a freshly loaded TC2 document in place, so its legacy data sits where the current
 * CoolSim model reads it. AtDocumentLoaded works in a fixed order: it rescales tile, CRAC and room
 * sizes whose preferred units are not "ft", moves vane and performance curve entries into each
 * CRAC's legacy container, rebuilds generic legacy blocks as typed blocks or rack rows, attaches
 * rack builder data to matching rows, and copies wall, density, tile leakage and postprocessing
 * settings from the legacy modules. The rack builder step walks the rack rows that the block step
 * has just created, so these two steps must keep their order. Most lookups use direct casts, so an
 * entry of an unexpected type throws an InvalidCastException part way through. CheckVariable is
 * separate and only queries m_loopStack.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace Welvoro.CoolSim.Legacy
{
    public partial class ConverterUtils
    {
        /// <summary>
        /// Triggered when a new TC2 document is opened in CoolSim (It happens once, before all other things). This function is specific to TC2 convertion.
        /// </summary>
        public static void AtDocumentLoaded (CoolSimDoc doc)
        {
            // The room's "Legacy" container holds the room-level legacy values (tile size, room
            // length and width) that later steps read and rescale.
            Welvoro.CoolSim.Comms.Room room = doc.GetRoom();
            Welvoro.Comm.Graphics.Interfaces.ILegacyContainer pLegModule = (Welvoro.Comm.Graphics.Interfaces.ILegacyContainer)room["Legacy"];
            Welvoro.Comm.Base.IContainerComm units = (Welvoro.Comm.Base.IContainerComm)pLegModule["Units Module"];
            // pVaneData is the only lookup here that is checked for null before use, in the vane
            // step below.
            Welvoro.Comm.Base.IContainerComm pVaneData = (Welvoro.Comm.Base.IContainerComm)doc["Turning Vane Data"];
            Welvoro.Comm.Atoms.DoubleComm ftSize = (Welvoro.Comm.Atoms.DoubleComm)units["Floor Tile Size"];
            // The tile size is rescaled only when its preferred units are not "ft": Value becomes
            // PreferredValue / 3.2808398950131235, so a preferred value of 2 gives a Value of
            // about 0.6096.
            if (ftSize.PreferredUnits != "ft")
                ftSize.Value = ftSize.PreferredValue / 3.2808398950131235;
            // The tile size is added to the room's legacy container and then removed from the
            // units module, so afterwards it belongs to pLegModule rather than to units.
            pLegModule.Add(ftSize);
            units.Remove(ftSize);

            Welvoro.CoolSim.Comms.CracContainer cracContainer = (Welvoro.CoolSim.Comms.CracContainer)doc["Crac Container"];
            // cracIndex counts CRACs in enumeration order. It is incremented on every path through
            // the loop body, including both early continues, so it always equals the current
            // CRAC's position and selects the matching vane entry.
            int cracIndex = 0;
            foreach (Welvoro.CoolSim.Comms.Crac pCrac in cracContainer)
            {
                Welvoro.Comm.Graphics.Interfaces.ILegacyContainer cracLegacyContainer = (Welvoro.Comm.Graphics.Interfaces.ILegacyContainer)pCrac["Legacy"];
                // Vane entries are found by a name built from the CRAC position: index 0 gives
                // "Vane.CRAC Turning Vane Height" and index 2 gives "Vane 2.CRAC Turning Vane
                // Height".
                string turningVaneName = "CRAC Turning Vane Height";
                if (cracIndex > 0)
                    turningVaneName = string.Format("Vane {0}.{1}", cracIndex, turningVaneName);
                else
                    turningVaneName = "Vane." + turningVaneName;

                if (pVaneData != null && pVaneData.Contains(turningVaneName))
                {
                    Welvoro.Comm.Base.ICommBase pTempVaneComm = pVaneData[turningVaneName];
                    // The vane entry is added to the CRAC's legacy container whatever its type or
                    // value. Only a DoubleComm with a Value above zero also turns UseTurningVane
                    // on, so a height of 0 leaves the vane off.
                    cracLegacyContainer.Add(pTempVaneComm);
                    Welvoro.Comm.Atoms.DoubleComm pVaneHeight = pTempVaneComm as Welvoro.Comm.Atoms.DoubleComm;
                    if (pVaneHeight != null && pVaneHeight.Value > 0)
                        pCrac.UseTurningVane = true;
                }

                // Flags are copied only when the CRAC has both the numbered module 1 to copy from
                // and the unnumbered module to copy into. If either is missing, the CRAC is
                // skipped after cracIndex is incremented.
                if (cracLegacyContainer.Contains("CRAC Performance Curve Module 1") == false)
                {
                    //the CRAC's legacy container does not contain module 1, this is the usual case,
                    //no need to copy
                    cracIndex++;
                    continue;
                }
                if (cracLegacyContainer.Contains("CRAC Performance Curve Module") == false)
                {
                    // "CRAC Performance Curve Module" not found, nothing to copy into
                    cracIndex++;
                    continue;
                }
                // Both modules are cast to the concrete ContainerComm class, so another
                // IContainerComm implementation stored under these names would throw here.
                Welvoro.Comm.Base.IContainerComm cracPerformance = (Welvoro.Comm.Base.ContainerComm)cracLegacyContainer["CRAC Performance Curve Module"];
                Welvoro.Comm.Base.IContainerComm cracPerformanceModule1 = (Welvoro.Comm.Base.ContainerComm)cracLegacyContainer["CRAC Performance Curve Module 1"];

                // Each of the three library flags is copied only if module 1 holds it. A flag that
                // module 1 lacks leaves the target module unchanged for that flag.
                if (cracPerformanceModule1.Contains("CRAC Library Cooling Capacity Flag") == true)
                    cracPerformance.Add(cracPerformanceModule1["CRAC Library Cooling Capacity Flag"]);

                if (cracPerformanceModule1.Contains("CRAC Library Temp Drop Flag") == true)
                    cracPerformance.Add(cracPerformanceModule1["CRAC Library Temp Drop Flag"]);

                if (cracPerformanceModule1.Contains("CRAC Library Supply Temp Flag") == true)
                    cracPerformance.Add(cracPerformanceModule1["CRAC Library Supply Temp Flag"]);
                cracIndex++;
            }
            // A second pass over the same CRACs rescales each one's legacy length and width by the
            // same rule as the tile size. It covers every CRAC, including those the early
            // continues above skipped.
            foreach (Welvoro.CoolSim.Comms.Crac pCrac in cracContainer)
            {
                Welvoro.Comm.Graphics.Interfaces.ILegacyContainer legacyLibComm = (Welvoro.Comm.Graphics.Interfaces.ILegacyContainer)pCrac["Legacy"];
                Welvoro.Comm.Atoms.DoubleComm cracLengthComm = (Welvoro.Comm.Atoms.DoubleComm)legacyLibComm["CRAC Length"];
                if (cracLengthComm.PreferredUnits != "ft")
                    cracLengthComm.Value = cracLengthComm.PreferredValue / 3.2808398950131235;

                Welvoro.Comm.Atoms.DoubleComm cracWidthComm = (Welvoro.Comm.Atoms.DoubleComm)legacyLibComm["CRAC Width"];
                if (cracWidthComm.PreferredUnits != "ft")
                    cracWidthComm.Value = cracWidthComm.PreferredValue / 3.2808398950131235;
            }

            // Convert room length, width to ft
            {
                // Room Length and Room Width come from the room's legacy container, the same
                // container that received the tile size above.
                Welvoro.Comm.Atoms.DoubleComm roomLength = (Welvoro.Comm.Atoms.DoubleComm)pLegModule["Room Length"];
                // Like the tile size and CRAC sizes, only values not already in feet are divided.
                if (roomLength.PreferredUnits != "ft")
                    roomLength.Value = roomLength.PreferredValue / 3.2808398950131235;

                Welvoro.Comm.Atoms.DoubleComm roomWidth = (Welvoro.Comm.Atoms.DoubleComm)pLegModule["Room Width"];
                if (roomWidth.PreferredUnits != "ft")
                    roomWidth.Value = roomWidth.PreferredValue / 3.2808398950131235;
            }


            #region BlockContainer

            // Sub-containers of the block container, such as "Cylindrical Blocks", stay in place.
            // Every other child is moved into tempBlockContainer and then rebuilt as a new typed
            // block inside the matching sub-container.
            Welvoro.CoolSim.Comms.BlockContainer blockContainer = (Welvoro.CoolSim.Comms.BlockContainer)doc["Block Container"];
            Welvoro.CoolSim.Comms.BlockContainer tempBlockContainer = new Welvoro.CoolSim.Comms.BlockContainer();
            tempBlockContainer.Name = "Temp";

            // put all non-BlockContainors into tempBlockContainer
            List<Welvoro.Comm.Base.IContainerComm> allBlocks = new List<Welvoro.Comm.Base.IContainerComm>();
            // Children are first collected into allBlocks and only moved in a second loop, so
            // blockContainer is not changed while it is being enumerated.
            foreach (Welvoro.Comm.Base.IContainerComm iContainer in blockContainer)
            {
                if (!(iContainer is Welvoro.CoolSim.Comms.BlockContainer))
                    allBlocks.Add(iContainer);
            }
            foreach (Welvoro.Comm.Base.IContainerComm iContainer in allBlocks)
            {
                iContainer.RemoveFromParent();
                tempBlockContainer.Add(iContainer);
            }

            // cylinderBlocksContainer
            Welvoro.CoolSim.Comms.BlockContainer cylinderBlocksContainer = (Welvoro.CoolSim.Comms.BlockContainer)blockContainer["Cylindrical Blocks"];
            // irregularPolygonBlocksContainer
            Welvoro.CoolSim.Comms.BlockContainer irregularPolygonBlocksContainer = (Welvoro.CoolSim.Comms.BlockContainer)blockContainer["Irregular Polygon Blocks"];
            // rectangularBlocksContainer
            Welvoro.CoolSim.Comms.BlockContainer rectangularBlocksContainer = (Welvoro.CoolSim.Comms.BlockContainer)blockContainer["Rectangular Blocks"];
            // regularPolygonBlocksContainer
            Welvoro.CoolSim.Comms.BlockContainer regularPolygonBlocksContainer = (Welvoro.CoolSim.Comms.BlockContainer)blockContainer["Regular Polygon Blocks"];
            // Rack Container
            Welvoro.CoolSim.Comms.RackRowContainer rackContainer = (Welvoro.CoolSim.Comms.RackRowContainer)doc["Rack Container"];

            // Only entries whose runtime type is exactly Block are converted. Subclasses, other
            // entries and unknown block or polygon types remain only in the local temp container
            // and are not added back to the document.
            foreach (Welvoro.Comm.Base.IContainerComm iContainer in tempBlockContainer)
            {
                //All blocks in Legacy CoolSim are of type Block
                if (iContainer.GetType() == typeof(Welvoro.CoolSim.Comms.Block))
                {
                    Welvoro.Comm.Graphics.Interfaces.ILegacyContainer legacy = (Welvoro.Comm.Graphics.Interfaces.ILegacyContainer)iContainer["Legacy"];

                    int type = ((Welvoro.Comm.Atoms.IntegerComm)legacy["Block Type"]).Value;
                    switch (type)
                    {
                        case 0:     //rectangular block/rack
                            // A rectangular block whose "Block Location" is 3 becomes a RackRow in
                            // the rack container. Any other location makes it a RectangularBlock.
                            if (((Welvoro.Comm.Atoms.IntegerComm)legacy["Block Location"]).Value == 3)      //Block Location 3 <-> rack
                            {
                                //legacy rack

                                Welvoro.CoolSim.Comms.RackRow row = new Welvoro.CoolSim.Comms.RackRow();
                                // Each new object takes the old block's name, the room as its
                                // geometry parent and the old block's legacy container itself, so
                                // later steps read the legacy values through the new object.
                                row.Name = iContainer.Name;
                                row.SetParentGeometryComm(room);
                                row["Legacy"] = legacy;

                                rackContainer.Add(row);
                            }
                            else
                            {
                                Welvoro.CoolSim.Comms.RectangularBlock rec = new Welvoro.CoolSim.Comms.RectangularBlock();
                                rec.Name = iContainer.Name;
                                rec.SetParentGeometryComm(room);
                                rec["Legacy"] = legacy;

                                rectangularBlocksContainer.Add(rec);
                            }
                            break;
                        case 1: //cylindrical
                            Welvoro.CoolSim.Comms.CylindricalBlock cyl = new Welvoro.CoolSim.Comms.CylindricalBlock();
                            cyl.Name = iContainer.Name;
                            cyl.SetParentGeometryComm(room);
                            cyl["Legacy"] = legacy;

                            cylinderBlocksContainer.Add(cyl);
                            break;
                        case 2: //polygon
                            // Polygon blocks are split by the "Polygon type" in their polygon
                            // module: 0 gives a regular polygon block, 1 an irregular one, and any
                            // other value is not converted.
                            int polyType = ((Welvoro.Comm.Atoms.IntegerComm)((Welvoro.Comm.Base.IContainerComm)legacy["Polygon Block Module"])["Polygon type"]).Value;

                            switch (polyType)
                            {
                                case 0:     //regular
                                    Welvoro.CoolSim.Comms.RegularPolygonBlock reg = new Welvoro.CoolSim.Comms.RegularPolygonBlock();
                                    reg.Name = iContainer.Name;
                                    reg.SetParentGeometryComm(room);
                                    reg["Legacy"] = legacy;

                                    regularPolygonBlocksContainer.Add(reg);
                                    break;
                                case 1: //irregular
                                    Welvoro.CoolSim.Comms.IrregularPolygonBlock irreg = new Welvoro.CoolSim.Comms.IrregularPolygonBlock();
                                    irreg.Name = iContainer.Name;
                                    irreg.SetParentGeometryComm(room);
                                    irreg["Legacy"] = legacy;

                                    irregularPolygonBlocksContainer.Add(irreg);
                                    break;
                                default:
                                    break;
                            }
                            break;
                        default:
                            break;
                    }
                }
            }
            #endregion

            #region RackContainer

            // Rack builder data is attached only when the document holds the information array and
            // its total count is above zero. The rows walked here include those the block step
            // just added.
            if (doc.Contains("Rack Builder Information Array"))
            {
                Welvoro.Comm.Base.IContainerComm racksInfo = (Welvoro.Comm.Base.IContainerComm)doc["Rack Builder Information Array"];

                Welvoro.Comm.Atoms.IntegerComm totalRackNum = (Welvoro.Comm.Atoms.IntegerComm)racksInfo["Total RBT Rack Count"];

                if (totalRackNum.Value > 0)
                {
                    foreach (Welvoro.CoolSim.Comms.RackRow rows in rackContainer)
                    {
                        // Rows whose name starts with "Block Object" are skipped and receive no
                        // rack builder data.
                        if (string.IsNullOrEmpty(rows.Name) == false && rows.Name.StartsWith("Block Object"))
                        {
                            continue;
                        }

                        Welvoro.Comm.Graphics.Interfaces.ILegacyContainer rowLegacyContainer = (Welvoro.Comm.Graphics.Interfaces.ILegacyContainer)rows["Legacy"];

                        string rowRackName = ((Welvoro.Comm.Atoms.StringComm)rowLegacyContainer["Rack Name"]).Value;

                        for (int i = 0; i < totalRackNum.Value; i++)
                        {
                            // Entry names follow the loop count: i = 0 reads "RackBuilderRack
                            // Object Module" and i = 3 reads "RackBuilderRack Object Module 3", up
                            // to Total RBT Rack Count minus one.
                            string strRack = "RackBuilderRack Object Module";
                            if (i > 0)
                                strRack += string.Format(" {0}", i);

                            Welvoro.Comm.Base.IContainerComm rackInfo = (Welvoro.Comm.Base.IContainerComm)racksInfo[strRack];
                            if (rackInfo != null)
                            {
                                // An entry is attached only when its "Rack Count in Row with RBT
                                // On" is above zero and its nested rack builder's "Rack Unit Name"
                                // equals the row's "Rack Name". The comparison uses string.Equals,
                                // so it is exact and case sensitive.
                                if (((Welvoro.Comm.Atoms.IntegerComm)rackInfo["Rack Count in Row with RBT On"]).Value > 0)
                                {
                                    Welvoro.Comm.Atoms.StringComm unitRowRackName = (Welvoro.Comm.Atoms.StringComm)((Welvoro.Comm.Graphics.Interfaces.ILegacyContainer)((Welvoro.CoolSim.Comms.RackBuilder)rackInfo["RackBuilder Object Module"])["Legacy"])["Rack Unit Name"];

                                    if (rowRackName.Equals(unitRowRackName.Value) == true)
                                    {
                                        // The matched entry is renamed to the unnumbered module
                                        // name before it is added, so the row holds it under the
                                        // same name whatever its index in the array.
                                        rackInfo.Name = "RackBuilderRack Object Module";
                                        rowLegacyContainer.Add(rackInfo);
                                    }
                                }
                            }
                        }


                    }
                }
            }

            #endregion

            #region Adjacent Room Temperature & Wall HTC

            // The room-wide adjacent temperature takes the legacy Value, Quantity and
            // PreferredUnits together, so the number keeps the meaning of its legacy unit.
            Welvoro.Comm.Atoms.DoubleComm adjacentRoomTemp = (Welvoro.Comm.Atoms.DoubleComm)doc.GetRoom()["All Adjacent Wall Temperature"];
            Welvoro.Comm.Atoms.DoubleComm adjacentRoomTempLegacy = (Welvoro.Comm.Atoms.DoubleComm)((Welvoro.Comm.Base.IContainerComm)doc["Room Wall Thermal Module"])["Adjacent Room Temp"];
            adjacentRoomTemp.Value = adjacentRoomTempLegacy.Value;
            adjacentRoomTemp.Quantity = adjacentRoomTempLegacy.Quantity;
            adjacentRoomTemp.PreferredUnits = adjacentRoomTempLegacy.PreferredUnits;

            // The legacy "Wall Heat Trans Coeff" is copied in the same three parts into the room's
            // "All Adjacent Wall Resistance" entry, and "Same For All Walls" is then set to true.
            Welvoro.Comm.Atoms.DoubleComm adjacentWallResistance = (Welvoro.Comm.Atoms.DoubleComm)doc.GetRoom()["All Adjacent Wall Resistance"];
            Welvoro.Comm.Atoms.DoubleComm wallHTCLegacy = (Welvoro.Comm.Atoms.DoubleComm)((Welvoro.Comm.Base.IContainerComm)doc["Room Wall Thermal Module"])["Wall Heat Trans Coeff"];
            adjacentWallResistance.Value = wallHTCLegacy.Value;
            adjacentWallResistance.Quantity = wallHTCLegacy.Quantity;
            adjacentWallResistance.PreferredUnits = wallHTCLegacy.PreferredUnits;

            ((Welvoro.Comm.Atoms.BoolComm)doc.GetRoom()["Same For All Walls"]).Value = true;
            #endregion

            #region Density
            //Local Density Calculation
            if (((Welvoro.Comm.Atoms.BoolComm)((Welvoro.Comm.Base.IContainerComm)doc["Density Module"])["Density Specification Method"]).Value == true)
            {
                ((Welvoro.Comm.Atoms.DoubleComm)doc.GetRoom()["Density"]).Value = ((Welvoro.Comm.Atoms.DoubleComm)((Welvoro.Comm.Base.IContainerComm)doc["Density Module"])["Density"]).Value;
                ((Welvoro.Comm.Atoms.DoubleComm)doc.GetRoom()["Density"]).Quantity = ((Welvoro.Comm.Atoms.DoubleComm)((Welvoro.Comm.Base.IContainerComm)doc["Density Module"])["Density"]).Quantity;
                ((Welvoro.Comm.Atoms.DoubleComm)doc.GetRoom()["Density"]).PreferredUnits = ((Welvoro.Comm.Atoms.DoubleComm)((Welvoro.Comm.Base.IContainerComm)doc["Density Module"])["Density"]).PreferredUnits;
            }
            else //Calculated by COOLSIM using altitude
            {
                // When the density method flag is false, the room density is derived from the
                // altitude times 0.001 through Math.Pow((44.33 - altMetric) / 42.2665, 4.255). An
                // altitude of 0 gives about 1.225, and 1000 gives about 1.112. This branch sets
                // only Value, while the true branch above also copies Quantity and PreferredUnits.
                double altMetric = 0.001 * ((Welvoro.Comm.Atoms.DoubleComm)((Welvoro.Comm.Base.IContainerComm)doc["Density Module"])["Altitude from Sea Level"]).Value;

                ((Welvoro.Comm.Atoms.DoubleComm)doc.GetRoom()["Density"]).Value = Math.Pow((44.33 - altMetric) / 42.2665, 4.255);
            }

            #endregion

            #region Tile Leakage

            // tileLeakageRoom is fetched before the null check but used only when the legacy
            // object exists. Without that object, the room's leakage settings stay as they are.
            Welvoro.Comm.Base.IContainerComm tileLeakageLegacy = (Welvoro.Comm.Base.IContainerComm)doc["Tile Leakage Information Object"];
            Welvoro.Comm.Base.IContainerComm tileLeakageRoom = (Welvoro.Comm.Base.IContainerComm)doc.GetRoom()["Tile Leakage"];
            // Names differ between the two sides. The legacy flowrate flag sets the room's
            // "Percentage Flag" and the legacy flowrate sets "Tile Leakage Percent", while the
            // volumetric entries feed the room's flowrate entries. Only the volumetric flowrate
            // also brings its Quantity and PreferredUnits.
            if (tileLeakageLegacy != null)
            {
                ((Welvoro.Comm.Atoms.BoolComm)tileLeakageRoom["Tile Leakage Flag"]).Value = ((Welvoro.Comm.Atoms.BoolComm)tileLeakageLegacy["Tile Leakage Flag"]).Value;
                ((Welvoro.Comm.Atoms.BoolComm)tileLeakageRoom["Percentage Flag"]).Value = ((Welvoro.Comm.Atoms.BoolComm)tileLeakageLegacy["Tile Leakage Flowrate Flag"]).Value;
                ((Welvoro.Comm.Atoms.BoolComm)tileLeakageRoom["Flowrate Flag"]).Value = ((Welvoro.Comm.Atoms.BoolComm)tileLeakageLegacy["Tile Leakage Volumetric Flowrate Flag"]).Value;
                ((Welvoro.Comm.Atoms.DoubleComm)tileLeakageRoom["Tile Leakage Percent"]).Value = ((Welvoro.Comm.Atoms.DoubleComm)tileLeakageLegacy["Tile Leakage Flowrate"]).Value;
                ((Welvoro.Comm.Atoms.DoubleComm)tileLeakageRoom["Tile Leakage Flowrate"]).Value = ((Welvoro.Comm.Atoms.DoubleComm)tileLeakageLegacy["Tile Leakage Volumetric Flowrate"]).Value;

                ((Welvoro.Comm.Atoms.DoubleComm)tileLeakageRoom["Tile Leakage Flowrate"]).Quantity = ((Welvoro.Comm.Atoms.DoubleComm)tileLeakageLegacy["Tile Leakage Volumetric Flowrate"]).Quantity;
                ((Welvoro.Comm.Atoms.DoubleComm)tileLeakageRoom["Tile Leakage Flowrate"]).PreferredUnits = ((Welvoro.Comm.Atoms.DoubleComm)tileLeakageLegacy["Tile Leakage Volumetric Flowrate"]).PreferredUnits;
            }

            #endregion

            #region AdvancedPostprocessing
            // Reset/fix post processing settings

            Welvoro.Comm.Base.IContainerComm pActualRoomData = (Welvoro.Comm.Base.IContainerComm)doc["Advanced Postprocessing Module"];

            // The new StringComm takes the Name, Value and Description of the document's "Pathline
            // Density" entry and is added to the postprocessing module, so the document's own
            // entry stays where it is.
            Welvoro.Comm.Atoms.StringComm stringComm = new Welvoro.Comm.Atoms.StringComm();

            if (doc.Contains("Pathline Density") == true)
            {
                stringComm.Name = ((Welvoro.Comm.Atoms.StringComm)doc["Pathline Density"]).Name;
                stringComm.Value = ((Welvoro.Comm.Atoms.StringComm)doc["Pathline Density"]).Value;
                stringComm.Description = ((Welvoro.Comm.Atoms.StringComm)doc["Pathline Density"]).Description;

                // The flag inversions below run only when "Pathline Density" exists. Each one
                // toggles the stored value, so running this method twice on the same document
                // would flip the flags back.
                pActualRoomData.Add(stringComm);

                // Reset the FLAGS.... True means user defined, False means auto
                if (pActualRoomData.Contains("Temprature AutoRange Flag") == true)
                    ((Welvoro.Comm.Atoms.BoolComm)pActualRoomData["Temprature AutoRange Flag"]).Value = (!((Welvoro.Comm.Atoms.BoolComm)pActualRoomData["Temprature AutoRange Flag"]).Value);

                if (pActualRoomData.Contains("Pressure AutoRange Flag") == true)
                    ((Welvoro.Comm.Atoms.BoolComm)pActualRoomData["Pressure AutoRange Flag"]).Value = (!((Welvoro.Comm.Atoms.BoolComm)pActualRoomData["Pressure AutoRange Flag"]).Value);
            }

            #endregion
        }

        /// <summary>
        /// The check looks only at the entry returned by m_loopStack.Peek(), so a name held only by
        /// a lower entry of the stack is not found.
        /// </summary>
        public static bool CheckVariable(String name)
        {
            return m_loopStack.Peek().Contains(name);
        }
    }
}

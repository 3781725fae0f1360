/*
 * Turns one legacy variable name into a newly built comm object. An exact, case-sensitive match on
 * the full name picks the concrete type and sets the object's display name, tag, description and
 * defaults. The object is then recorded in the class-level m_variableToComm map under that same
 * name. Group names yield container objects and leaf names yield typed value holders, so a caller
 * builds a tree by passing each returned group back in as parent for the names beneath it.
 * Fourteen top-level counters and layout values are moved into a "Legacy" subgroup, which is
 * created inside the given parent on first use. Every created object is then added to the
 * resulting parent when that parent is not null, and is returned; a name that matches no case
 * returns null and touches neither the map nor any container.
 */
using System;
using System.Linq;
using System.Drawing;
using Microsoft.VisualBasic;
using System.Reflection;
using System.Windows.Forms;
using System.ComponentModel;
using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.AtomLists;
using WInform = System.Windows.Forms.Form;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.CoolSim;
using Welvoro.CoolSim.Comms;


namespace Welvoro.CoolSim.Legacy {
    public partial class ConverterUtils {
        /// <summary>
        /// Returns a COMM instance with the proper type and properties set
        /// per the definition of the given CoolSim variable.
        /// </summary>
        /// <param name="fullVarName">The full variable name e.g. RoomTempModule.WallRes</param>
        /// <returns>An COMM instance to representing this variable.</returns>
        public static ICommBase GetCommFromVar(string fullVarName, IContainerComm parent) {
            // Stays null when the name matches no case, so unknown legacy names fall through to
            // the final guard and are neither created, registered nor added to any parent.
            ICommBase retVal = null;
            // The match is exact and case-sensitive: "SupCoolobject(i).pcurve" and
            // "SupCoolobject(i).pCurve.data1(dts)" are different spellings and both must be passed
            // exactly as written here. A name that differs only in case matches nothing.
            switch (fullVarName) {
                #region COOLSIM
                // Each case below builds a new instance on every call and records it in
                // m_variableToComm under the same literal name it matched. A second call with the
                // same name replaces the earlier entry, so the map always points at the most
                // recently created instance for that name.
                case "RoomTempModule": {
                        // A plain SimpleContainerComm stands for the whole module. Its AdroomTemp
                        // and WallRes entries are built by later calls, and they sit inside this
                        // container only if the caller passes this returned object back as their
                        // parent. Otherwise they land beside it in whatever container the caller
                        // names.
                        retVal = new SimpleContainerComm();
                        // The map key is the template text, not a resolved index, so every element
                        // of an indexed family shares one key and only the last one created stays
                        // reachable through the map.
                        m_variableToComm["RoomTempModule"] = retVal;
                        // The display name is free text. The switch matches on fullVarName, and
                        // the Tag keeps that key, so editing this string changes what is shown but
                        // not which call builds the object or how it is registered in the map.
                        retVal.Name = "Room Wall Thermal Module";
                        // Tag is set to the same literal as the case label and the map key. This
                        // keeps the origin of each object readable after it has been placed in the
                        // tree, even where display names repeat across families.
                        retVal.Tag = "RoomTempModule";
                        // An empty description is stored as given; nothing here fills it in from
                        // the display name.
                        retVal.Description = @"";
                        // Breaking out hands retVal to the shared tail after the switch. The guard
                        // there adds it to parent and the method returns it, so no case adds its
                        // own object to a container directly. Only the Legacy group itself is
                        // added inside a case.
                        break;
                    }
                // Every DoubleComm case sets Default and PreferredValue to 0 and PreferredUnits to
                // an empty string. Only Quantity differs from case to case, and a case that leaves
                // it unset keeps whatever the DoubleComm constructor gives.
                case "RoomTempModule.AdroomTemp": {
                        // Traced call: "RoomTempModule.AdroomTemp" with the module container as
                        // parent creates a DoubleComm, replaces the map entry for that key, and
                        // fills Name, Tag and an empty Description. It then sets Default 0,
                        // Quantity "Temperature", PreferredUnits "" and PreferredValue 0, and the
                        // tail adds it to that container and returns it.
                        retVal = new DoubleComm();
                        m_variableToComm["RoomTempModule.AdroomTemp"] = retVal;
                        // The display name is written out in words while the key keeps the legacy
                        // abbreviation; only the key takes part in matching.
                        retVal.Name = "Adjacent Room Temp";
                        retVal.Tag = "RoomTempModule.AdroomTemp";
                        retVal.Description = @"";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Temperature";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                // Unlike most DoubleComm cases, this one sets Quantity and Default but leaves
                // PreferredUnits and PreferredValue untouched.
                case "RoomTempModule.WallRes": {
                        // Quantity is set before Default here, the reverse of the other DoubleComm
                        // cases. Nothing between the two assignments reads either value, so within
                        // this method the order has no effect on the result.
                        retVal = new DoubleComm();
                        m_variableToComm["RoomTempModule.WallRes"] = retVal;
                        retVal.Name = "Wall Heat Trans Coeff";
                        retVal.Tag = "RoomTempModule.WallRes";
                        retVal.Description = @"";
                        ((DoubleComm)retVal).Quantity = "WallThermalResistance";
                        ((DoubleComm)retVal).Default = 0;
                        break;
                    }
                // The version number goes into the Legacy group rather than the caller's
                // container. The same redirect is repeated for every counter and for the layout
                // values that follow.
                case "ver_num": {
                        // The version is held as a DoubleComm with only Default set. No Quantity
                        // and no preferred values are assigned to it, so it carries just a number
                        // and its text fields.
                        retVal = new DoubleComm();
                        // The map entry is written before parent is consulted. If the Legacy
                        // lookup or the cast below throws, the map already holds this instance
                        // even though no container does, and the exception leaves the method
                        // without a return value.
                        m_variableToComm["ver_num"] = retVal;
                        retVal.Name = "CoolSim Version Number";
                        // The tag is the bare key "ver_num" with no group prefix, even though the
                        // object ends up inside the Legacy group; the group membership is not
                        // reflected in the tag.
                        retVal.Tag = "ver_num";
                        retVal.Description = @"";
                        ((DoubleComm)retVal).Default = 0;
                        // parent is dereferenced here before any null check, so these legacy cases
                        // need a non-null parent even though the final guard allows null. The
                        // group is created lazily on first use, and later legacy names reuse the
                        // same instance.
                        if (parent["Legacy"] == null) {
                            // The group is added under the key "Legacy" so that the indexer lookup
                            // above finds it on the next call. Renaming either string would create
                            // a fresh group for each variable.
                            parent.Add("Legacy", new LegacyContainer());
                        }
                        // Rebinding the parameter only changes where the final Add places retVal.
                        // The caller's reference is untouched. The cast throws
                        // InvalidCastException if an entry named "Legacy" already exists and is
                        // not an ILegacyContainer.
                        parent = (ILegacyContainer)parent["Legacy"];
                        // After the break the guard sees the rebound parent, so the version number
                        // ends up inside the Legacy group and not among the caller's other direct
                        // children.
                        break;
                    }
                // Counters are IntegerComm with Default 0, although the stored description says 1
                // is usual. The description is text only and does not change the default.
                case "room_count": {
                        // Worked example: on a fresh root the first legacy call, say "ver_num",
                        // creates the group. A following "room_count" call on the same root finds
                        // that group through the indexer, skips the Add and places this counter
                        // next to the version inside it.
                        retVal = new IntegerComm();
                        m_variableToComm["room_count"] = retVal;
                        retVal.Name = "Room Count Total";
                        retVal.Tag = "room_count";
                        retVal.Description = @"By default always 1";
                        ((IntegerComm)retVal).Default = 0;
                        // The same lookup, Add and cast appear in each of the fourteen redirected
                        // cases. Any change to how the group is found or created has to be made in
                        // every copy, or some legacy values would be kept apart from the rest.
                        if (parent["Legacy"] == null) {
                            parent.Add("Legacy", new LegacyContainer());
                        }
                        parent = (ILegacyContainer)parent["Legacy"];
                        break;
                    }
                // The legacy name here uses "crack", while the display name uses "CRAC". The match
                // depends on the legacy spelling.
                case "crack_count": {
                        // Only the Default of each counter is set. No case in this method assigns
                        // a current value, so every holder built here leaves with its defaults and
                        // whatever its constructor provides.
                        retVal = new IntegerComm();
                        m_variableToComm["crack_count"] = retVal;
                        retVal.Name = "CRAC Count Total";
                        retVal.Tag = "crack_count";
                        retVal.Description = @"Total Number of Cracks in room";
                        ((IntegerComm)retVal).Default = 0;
                        if (parent["Legacy"] == null) {
                            parent.Add("Legacy", new LegacyContainer());
                        }
                        parent = (ILegacyContainer)parent["Legacy"];
                        break;
                    }
                case "rack_count": {
                        // rack_count follows the same steps as the other counters: IntegerComm,
                        // Default 0, a description string, then redirection into the shared Legacy
                        // group under the parent passed in.
                        retVal = new IntegerComm();
                        m_variableToComm["rack_count"] = retVal;
                        retVal.Name = "Rack Count Total";
                        retVal.Tag = "rack_count";
                        retVal.Description = @"Total Number of Racks in room";
                        ((IntegerComm)retVal).Default = 0;
                        if (parent["Legacy"] == null) {
                            parent.Add("Legacy", new LegacyContainer());
                        }
                        parent = (ILegacyContainer)parent["Legacy"];
                        break;
                    }
                case "block_count": {
                        // The block counter is another Legacy-group IntegerComm. It is independent
                        // of the "blockObject(i)" cases, which create the Block objects themselves
                        // and add them to whatever parent the caller gives.
                        retVal = new IntegerComm();
                        m_variableToComm["block_count"] = retVal;
                        retVal.Name = "Block Count Total";
                        retVal.Tag = "block_count";
                        retVal.Description = @"Total Number of Blocks in room";
                        ((IntegerComm)retVal).Default = 0;
                        if (parent["Legacy"] == null) {
                            parent.Add("Legacy", new LegacyContainer());
                        }
                        parent = (ILegacyContainer)parent["Legacy"];
                        break;
                    }
                case "tile_count": {
                        // tile_count sits in the Legacy group, while the TileRow objects built for
                        // "tileobject(i)" go to the caller's parent. The count and the rows are
                        // never linked here, and nothing compares one with the other.
                        retVal = new IntegerComm();
                        m_variableToComm["tile_count"] = retVal;
                        retVal.Name = "Tile Count Total";
                        retVal.Tag = "tile_count";
                        retVal.Description = @"Total Number of Tiles in room";
                        ((IntegerComm)retVal).Default = 0;
                        if (parent["Legacy"] == null) {
                            parent.Add("Legacy", new LegacyContainer());
                        }
                        parent = (ILegacyContainer)parent["Legacy"];
                        break;
                    }
                case "baffle_count": {
                        // baffle_count is redirected like the others. The Baffle objects from
                        // "arlBaffleObject" and "tempBaffleObject" are not, so the count and the
                        // baffles end up in different containers of the same tree.
                        retVal = new IntegerComm();
                        m_variableToComm["baffle_count"] = retVal;
                        retVal.Name = "Baffle Count Total";
                        retVal.Tag = "baffle_count";
                        retVal.Description = @"Total Number of baffles in room";
                        ((IntegerComm)retVal).Default = 0;
                        if (parent["Legacy"] == null) {
                            parent.Add("Legacy", new LegacyContainer());
                        }
                        parent = (ILegacyContainer)parent["Legacy"];
                        break;
                    }
                case "cable_count": {
                        // The cable counter pairs by name with the "cableObject(i)" family, whose
                        // Cutout objects are added to the caller's parent rather than to the
                        // Legacy group.
                        retVal = new IntegerComm();
                        m_variableToComm["cable_count"] = retVal;
                        retVal.Name = "Cable Cutout Count Total";
                        retVal.Tag = "cable_count";
                        retVal.Description = @"Total Number of cables in room";
                        ((IntegerComm)retVal).Default = 0;
                        if (parent["Legacy"] == null) {
                            parent.Add("Legacy", new LegacyContainer());
                        }
                        parent = (ILegacyContainer)parent["Legacy"];
                        break;
                    }
                case "gril_count": {
                        // The key is spelled "gril_count" with one l, the same spelling the
                        // "grilobject(i)" family uses. Only that spelling matches; a call with
                        // "grill_count" returns null.
                        retVal = new IntegerComm();
                        m_variableToComm["gril_count"] = retVal;
                        retVal.Name = "Ceiling Grill Count Total";
                        retVal.Tag = "gril_count";
                        retVal.Description = @"Total Number of Grills in room";
                        ((IntegerComm)retVal).Default = 0;
                        if (parent["Legacy"] == null) {
                            parent.Add("Legacy", new LegacyContainer());
                        }
                        parent = (ILegacyContainer)parent["Legacy"];
                        break;
                    }
                // This flag is not redirected to the Legacy group; it is added directly to the
                // given parent, unlike the counters around it.
                case "supcoolOn": {
                        // supcoolOn is a BoolComm with Default false and, unlike the surrounding
                        // counters, no redirect. A null parent is therefore accepted here, and the
                        // guard simply skips the final Add and still returns the new flag.
                        retVal = new BoolComm();
                        m_variableToComm["supcoolOn"] = retVal;
                        retVal.Name = "Supplemental Cooling On-Off Flag";
                        retVal.Tag = "supcoolOn";
                        retVal.Description = @"This flag is used to display SupCool icon";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                case "SupCool_count": {
                        // The key mixes case as "SupCool_count". Because matching is exact, a call
                        // with "supcool_count" or "SupCool_Count" finds no case and returns null
                        // without registering anything.
                        retVal = new IntegerComm();
                        m_variableToComm["SupCool_count"] = retVal;
                        retVal.Name = "Supplemental Cooling Count Total";
                        retVal.Tag = "SupCool_count";
                        retVal.Description = @"Total Number of SupCool in room";
                        ((IntegerComm)retVal).Default = 0;
                        if (parent["Legacy"] == null) {
                            parent.Add("Legacy", new LegacyContainer());
                        }
                        parent = (ILegacyContainer)parent["Legacy"];
                        break;
                    }
                // This is the last counter in this run that is redirected to the Legacy group.
                case "gridObjectCount": {
                        // The key uses camel case, "gridObjectCount", unlike the underscore style
                        // of the counters before it; only this exact spelling is matched.
                        retVal = new IntegerComm();
                        m_variableToComm["gridObjectCount"] = retVal;
                        retVal.Name = "Grid Object Count Total";
                        retVal.Tag = "gridObjectCount";
                        retVal.Description = @"Total Number of gridObjects in room";
                        ((IntegerComm)retVal).Default = 0;
                        if (parent["Legacy"] == null) {
                            parent.Add("Legacy", new LegacyContainer());
                        }
                        parent = (ILegacyContainer)parent["Legacy"];
                        break;
                    }
                // The conversion factor is typed as a Length quantity, although the stored
                // description calls it a factor. Any unit conversion applied to Length values will
                // also apply to it.
                case "convertGraphLength": {
                        // convertGraphLength sets Default, Quantity, PreferredUnits and
                        // PreferredValue and then joins the Legacy group. It is the first
                        // redirected case that carries a Quantity, since the counters are
                        // IntegerComms and the version has none.
                        retVal = new DoubleComm();
                        m_variableToComm["convertGraphLength"] = retVal;
                        retVal.Name = "Graphics Length Conversion Factor";
                        retVal.Tag = "convertGraphLength";
                        retVal.Description = @"Graphics length conversion factor";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        if (parent["Legacy"] == null) {
                            parent.Add("Legacy", new LegacyContainer());
                        }
                        parent = (ILegacyContainer)parent["Legacy"];
                        break;
                    }
                // Origin coordinates are layout values and go into the Legacy group together with
                // the counters.
                case "Origin_x": {
                        // Origin_x gets the full DoubleComm set with a Length quantity and, like
                        // the counters, is placed in the Legacy group, not inside the Room built
                        // for "objRoom".
                        retVal = new DoubleComm();
                        m_variableToComm["Origin_x"] = retVal;
                        retVal.Name = "Origin X";
                        retVal.Tag = "Origin_x";
                        retVal.Description = @"X co-ordinate for Origin";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        if (parent["Legacy"] == null) {
                            parent.Add("Legacy", new LegacyContainer());
                        }
                        parent = (ILegacyContainer)parent["Legacy"];
                        break;
                    }
                // The tag and description refer to Y, and the display name is stored exactly as
                // written.
                case "Origin_y": {
                        // Origin_y is the last redirected case. Every case after it adds its
                        // object to the parent exactly as the caller passed it, so null is
                        // accepted for all of them.
                        retVal = new DoubleComm();
                        m_variableToComm["Origin_y"] = retVal;
                        retVal.Name = "Origin Z";
                        retVal.Tag = "Origin_y";
                        retVal.Description = @"Y co-ordinate for Origin";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        if (parent["Legacy"] == null) {
                            parent.Add("Legacy", new LegacyContainer());
                        }
                        parent = (ILegacyContainer)parent["Legacy"];
                        break;
                    }
                // SimpleContainerComm is used for groups that have no dedicated model type. Their
                // child entries are separate cases and are attached wherever the caller passes
                // them.
                case "SimUserModule": {
                        // Traced call: "SimUserModule" with the root as parent yields this
                        // container inside the root. The map entry "SimUserModule" points at it
                        // until the same name is requested again.
                        retVal = new SimpleContainerComm();
                        m_variableToComm["SimUserModule"] = retVal;
                        retVal.Name = "Simulation Folder Module";
                        retVal.Tag = "SimUserModule";
                        retVal.Description = @"";
                        break;
                    }
                case "SimUserModule.SimName": {
                        // The simulation name is a StringComm whose Default is the empty string.
                        // Every StringComm case in this method sets Default to "" rather than
                        // leaving it unset.
                        retVal = new StringComm();
                        m_variableToComm["SimUserModule.SimName"] = retVal;
                        retVal.Name = "Simulation Name";
                        retVal.Tag = "SimUserModule.SimName";
                        retVal.Description = @"Simulation name";
                        ((StringComm)retVal).Default = "";
                        break;
                    }
                case "SimUserModule.SimLoc": {
                        // The folder location is kept as plain text. Nothing here checks that it
                        // names an existing directory or changes its form; it is only a holder
                        // with an empty default.
                        retVal = new StringComm();
                        m_variableToComm["SimUserModule.SimLoc"] = retVal;
                        retVal.Name = "Simulation Folder Location";
                        retVal.Tag = "SimUserModule.SimLoc";
                        retVal.Description = @"Simulation location directory";
                        ((StringComm)retVal).Default = "";
                        break;
                    }
                // Here the group maps to the model's Room type instead of a generic container, so
                // later code can treat it as a room.
                case "objRoom": {
                        // Room is the model type created for "objRoom". Every objRoom.* leaf below
                        // is built by a separate call, so the Room's children come only from the
                        // calls that the caller makes with this Room as parent.
                        retVal = new Room();
                        m_variableToComm["objRoom"] = retVal;
                        retVal.Name = "Room Object Module";
                        retVal.Tag = "objRoom";
                        retVal.Description = @"";
                        break;
                    }
                case "objRoom.RoomName": {
                        // RoomName is a StringComm with an empty Default, and its description is
                        // the same text as its display name.
                        retVal = new StringComm();
                        m_variableToComm["objRoom.RoomName"] = retVal;
                        retVal.Name = "Room Name";
                        retVal.Tag = "objRoom.RoomName";
                        retVal.Description = @"Room Name";
                        ((StringComm)retVal).Default = "";
                        break;
                    }
                case "objRoom.RoomLength": {
                        // Length, width and height of the room share one pattern: DoubleComm,
                        // Default 0, Quantity "Length", PreferredUnits "" and PreferredValue 0.
                        // Only the three text fields differ between them.
                        retVal = new DoubleComm();
                        m_variableToComm["objRoom.RoomLength"] = retVal;
                        retVal.Name = "Room Length";
                        retVal.Tag = "objRoom.RoomLength";
                        retVal.Description = @"Room Length";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "objRoom.RoomWidth": {
                        // Room width repeats the four numeric assignments of RoomLength. A caller
                        // that passes the Room as parent for both gets two separate Length holders
                        // inside it.
                        retVal = new DoubleComm();
                        m_variableToComm["objRoom.RoomWidth"] = retVal;
                        retVal.Name = "Room Width";
                        retVal.Tag = "objRoom.RoomWidth";
                        retVal.Description = @"Room Width";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "objRoom.RoomHeight": {
                        // Traced call: "objRoom.RoomHeight" with the Room as parent creates a
                        // DoubleComm with Quantity "Length" and adds it to that Room. A second
                        // identical call makes a second holder, and the map then names the newer
                        // one.
                        retVal = new DoubleComm();
                        m_variableToComm["objRoom.RoomHeight"] = retVal;
                        retVal.Name = "Room Height";
                        retVal.Tag = "objRoom.RoomHeight";
                        retVal.Description = @"Room Height";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "objRoom.PlenumHeight": {
                        // The plenum height uses the same Length pattern as the room dimensions.
                        // It stays a separate value and is not derived from RoomHeight or any
                        // other holder here.
                        retVal = new DoubleComm();
                        m_variableToComm["objRoom.PlenumHeight"] = retVal;
                        retVal.Name = "Supply Plenum Height";
                        retVal.Tag = "objRoom.PlenumHeight";
                        retVal.Description = @"Room Plenum Height";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "objRoom.RaisedFloor": {
                        // The raised floor flag is a BoolComm with Default false, so in its
                        // default state the flag is off.
                        retVal = new BoolComm();
                        m_variableToComm["objRoom.RaisedFloor"] = retVal;
                        retVal.Name = "Raised Floor Flag";
                        retVal.Tag = "objRoom.RaisedFloor";
                        retVal.Description = @"Room RaisedFloor flag";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                case "objRoom.Retplenum": {
                        // The return plenum flag and the ceiling return height below are separate
                        // objects. Setting one neither creates nor changes the other, and the
                        // height is built whatever the flag holds.
                        retVal = new BoolComm();
                        m_variableToComm["objRoom.Retplenum"] = retVal;
                        retVal.Name = "Room Return Plenum Flag";
                        retVal.Tag = "objRoom.Retplenum";
                        retVal.Description = @"Room Retplenum flag";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                case "objRoom.RetPlenumhtinput": {
                        // The ceiling return height carries a Length quantity. Its unit selector
                        // in the next case is a separate IntegerComm, and nothing in this method
                        // ties the two together.
                        retVal = new DoubleComm();
                        m_variableToComm["objRoom.RetPlenumhtinput"] = retVal;
                        retVal.Name = "Ceiling Return Height";
                        retVal.Tag = "objRoom.RetPlenumhtinput";
                        retVal.Description = @"Ceiling Return Plenum Height";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                // Unit selectors are stored as raw integers with Default 0. No Quantity is
                // attached, so they are not converted along with the values they describe.
                case "objRoom.RetPlenumhtunit": {
                        retVal = new IntegerComm();
                        m_variableToComm["objRoom.RetPlenumhtunit"] = retVal;
                        retVal.Name = "Ceiling Return Height Units";
                        retVal.Tag = "objRoom.RetPlenumhtunit";
                        retVal.Description = @"Ceiling Return Plenum Height Unit";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                // ColorComm cases set no Default. The value is whatever the ColorComm constructor
                // provides.
                case "objRoom.Roomcolor": {
                        // Traced call: "objRoom.Roomcolor" with the Room as parent adds a
                        // ColorComm that carries only Name, Tag and Description to the Room.
                        retVal = new ColorComm();
                        m_variableToComm["objRoom.Roomcolor"] = retVal;
                        retVal.Name = "Room Color";
                        retVal.Tag = "objRoom.Roomcolor";
                        retVal.Description = @"Room color";
                        break;
                    }
                case "objRoom.IsroomFill": {
                        // The fill flag is a BoolComm with Default false. It is independent of
                        // Roomcolor, which is built by its own call, and neither refers to the
                        // other.
                        retVal = new BoolComm();
                        m_variableToComm["objRoom.IsroomFill"] = retVal;
                        // The display name repeats the legacy identifier as it stands.
                        retVal.Name = "IsroomFill";
                        retVal.Tag = "objRoom.IsroomFill";
                        retVal.Description = @"Room color fill flag";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                case "objRoom.IsroomVisibility": {
                        // Room visibility defaults to false, as do all the visibility flags built
                        // in this method.
                        retVal = new BoolComm();
                        m_variableToComm["objRoom.IsroomVisibility"] = retVal;
                        retVal.Name = "Room Visibility Flag";
                        retVal.Tag = "objRoom.IsroomVisibility";
                        retVal.Description = @"Room Visibility flag";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                case "objRoom.RoomLayout": {
                        // RoomLayout is an IntegerComm code with Default 0. Its display name
                        // repeats the last part of the key as it stands.
                        retVal = new IntegerComm();
                        m_variableToComm["objRoom.RoomLayout"] = retVal;
                        retVal.Name = "RoomLayout";
                        retVal.Tag = "objRoom.RoomLayout";
                        retVal.Description = @"Room Layout type";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "objRoom.Tileoffsetx": {
                        // The tile offsets inside objRoom use Length like the room size. They are
                        // separate from OFF_X and OFF_Z further down, which are top-level names
                        // with their own keys.
                        retVal = new DoubleComm();
                        m_variableToComm["objRoom.Tileoffsetx"] = retVal;
                        retVal.Name = "Tile Offset X";
                        retVal.Tag = "objRoom.Tileoffsetx";
                        retVal.Description = @"x offset of Tile";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "objRoom.Tileoffsetz": {
                        // The z offset mirrors Tileoffsetx with its own key. There is no objRoom
                        // y-offset case, so a call with such a name finds nothing and returns
                        // null.
                        retVal = new DoubleComm();
                        m_variableToComm["objRoom.Tileoffsetz"] = retVal;
                        retVal.Name = "Tile Offset Z";
                        retVal.Tag = "objRoom.Tileoffsetz";
                        retVal.Description = @"z offset of Tile";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                // Tile size is typed as Length, so it follows the same unit handling as the room
                // dimensions.
                case "TILE_SIZE": {
                        retVal = new DoubleComm();
                        m_variableToComm["TILE_SIZE"] = retVal;
                        retVal.Name = "Floor Tile Size";
                        retVal.Tag = "TILE_SIZE";
                        retVal.Description = @"Tile size";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                // The stored unit selections below are integer codes. Their meaning is not defined
                // here.
                case "UnitModule": {
                        // Traced call: "UnitModule" with the root as parent adds this group to the
                        // root. The seven unit selectors below are then built by calls that pass
                        // this group as parent.
                        retVal = new SimpleContainerComm();
                        m_variableToComm["UnitModule"] = retVal;
                        retVal.Name = "Units Module";
                        retVal.Tag = "UnitModule";
                        retVal.Description = @"stores default units";
                        break;
                    }
                case "UnitModule.cpUnit": {
                        // Each unit selector is an IntegerComm with Default 0 and no Quantity, so
                        // the module holds codes only. None of the quantity-carrying DoubleComms
                        // elsewhere is built or changed by these cases.
                        retVal = new IntegerComm();
                        m_variableToComm["UnitModule.cpUnit"] = retVal;
                        retVal.Name = "Cooling Capacity Unit";
                        retVal.Tag = "UnitModule.cpUnit";
                        retVal.Description = @"Cooling Capacity unit";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "UnitModule.frUnit": {
                        // The flow rate unit code sits apart from the VolumeFlowRate values
                        // elsewhere. No link between this selector and those values is made in
                        // this method.
                        retVal = new IntegerComm();
                        m_variableToComm["UnitModule.frUnit"] = retVal;
                        retVal.Name = "Flowrate Units";
                        retVal.Tag = "UnitModule.frUnit";
                        retVal.Description = @"Flow rate unit";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "UnitModule.ldUnit": {
                        // The length unit code is another IntegerComm with Default 0 in the same
                        // group; its description text is stored exactly as given.
                        retVal = new IntegerComm();
                        m_variableToComm["UnitModule.ldUnit"] = retVal;
                        retVal.Name = "Length Units";
                        retVal.Tag = "UnitModule.ldUnit";
                        retVal.Description = @"Lenght unit";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "UnitModule.presUnit": {
                        retVal = new IntegerComm();
                        m_variableToComm["UnitModule.presUnit"] = retVal;
                        retVal.Name = "Pressure Units";
                        retVal.Tag = "UnitModule.presUnit";
                        retVal.Description = @"pressure unit";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "UnitModule.pwUnit": {
                        // The key says pw while the display name says heat load. Only the key
                        // "UnitModule.pwUnit" takes part in matching.
                        retVal = new IntegerComm();
                        m_variableToComm["UnitModule.pwUnit"] = retVal;
                        retVal.Name = "Heat Load Units";
                        retVal.Tag = "UnitModule.pwUnit";
                        retVal.Description = @"power unit";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "UnitModule.tmUnit": {
                        // The temperature unit code follows the same pattern. A Temperature
                        // quantity is attached only to the DoubleComm values, never to this
                        // integer selector.
                        retVal = new IntegerComm();
                        m_variableToComm["UnitModule.tmUnit"] = retVal;
                        retVal.Name = "Temperature Units";
                        retVal.Tag = "UnitModule.tmUnit";
                        retVal.Description = @"temprature unit";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "UnitModule.velUnit": {
                        retVal = new IntegerComm();
                        m_variableToComm["UnitModule.velUnit"] = retVal;
                        retVal.Name = "Velocity Units";
                        retVal.Tag = "UnitModule.velUnit";
                        retVal.Description = @"velocity unit";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                // The snap flag defaults to false like every other BoolComm in this map, except
                // the two auto-range flags further down.
                case "DO_TILE_SNAP": {
                        // Tile snapping is a BoolComm keyed in upper case. "DO_TILE_SNAP" must be
                        // passed exactly, since the switch does no case folding.
                        retVal = new BoolComm();
                        m_variableToComm["DO_TILE_SNAP"] = retVal;
                        retVal.Name = "Tile Snap Flag";
                        retVal.Tag = "DO_TILE_SNAP";
                        retVal.Description = @"Tile Snap flag";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                // The display name "Tile Offset X" is shared with objRoom.Tileoffsetx. Tags stay
                // distinct, so lookups by tag keep the two apart.
                case "OFF_X": {
                        // OFF_X and OFF_Z are top-level names added to the caller's parent. The
                        // objRoom offsets go wherever the Room-level calls put them, so the two
                        // pairs can sit in different containers.
                        retVal = new DoubleComm();
                        m_variableToComm["OFF_X"] = retVal;
                        retVal.Name = "Tile Offset X";
                        retVal.Tag = "OFF_X";
                        retVal.Description = @"X Offset";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "OFF_Z": {
                        // The z offset takes the same four numeric assignments as OFF_X; only its
                        // text fields differ.
                        retVal = new DoubleComm();
                        m_variableToComm["OFF_Z"] = retVal;
                        retVal.Name = "Tile Offset Z";
                        retVal.Tag = "OFF_Z";
                        retVal.Description = @"Z Offset";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                // The "(i)" suffix is part of the literal key. The caller is expected to strip the
                // real index before calling, because a name such as "crackObject(3)" matches
                // nothing.
                case "crackObject(i)": {
                        // Crac is the dedicated model type for this group. Its child fields arrive
                        // as separate calls with the "crackObject(i)." prefix.
                        retVal = new Crac();
                        m_variableToComm["crackObject(i)"] = retVal;
                        // The Name describes the module and the Description calls it a container.
                        // Both are plain text and have no effect on which type is built or on how
                        // it is registered.
                        retVal.Name = "CRAC Object Module";
                        // Every field of this family is keyed with the "crackObject(i)." prefix,
                        // so its Tag and theirs share the same leading text.
                        retVal.Tag = "crackObject(i)";
                        retVal.Description = @"Crac Container";
                        break;
                    }
                // The legacy key is spelled "visiblility", and only that spelling matches.
                case "crackObject(i).visiblility": {
                        // Only Default false is set for this flag. A separate
                        // "crackObject(i).Visible" flag exists later in the same family under a
                        // different key, and each call builds its own object.
                        retVal = new BoolComm();
                        m_variableToComm["crackObject(i).visiblility"] = retVal;
                        retVal.Name = "CRAC Visiblility On-Off Flag";
                        retVal.Tag = "crackObject(i).visiblility";
                        retVal.Description = @"";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                case "crackObject(i).name": {
                        // The CRAC name is a StringComm with an empty Default and an empty
                        // Description.
                        retVal = new StringComm();
                        m_variableToComm["crackObject(i).name"] = retVal;
                        retVal.Name = "CRAC Name";
                        retVal.Tag = "crackObject(i).name";
                        retVal.Description = @"";
                        ((StringComm)retVal).Default = "";
                        break;
                    }
                case "crackObject(i).remove_ext": {
                        // remove_ext is a BoolComm with Default false. The display name and the
                        // description word it differently, but both are stored exactly as given.
                        retVal = new BoolComm();
                        m_variableToComm["crackObject(i).remove_ext"] = retVal;
                        retVal.Name = "CRAC Ceiling Extensions Flag";
                        retVal.Tag = "crackObject(i).remove_ext";
                        retVal.Description = @"Downflow crack extention flag";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                case "crackObject(i).XPos": {
                        // The start positions XPos and YPos are Length DoubleComms. Both keys sit
                        // under the same Crac prefix and are added to whatever parent the caller
                        // passes.
                        retVal = new DoubleComm();
                        m_variableToComm["crackObject(i).XPos"] = retVal;
                        retVal.Name = "CRAC Start X Position";
                        retVal.Tag = "crackObject(i).XPos";
                        retVal.Description = @"Crack X position";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "crackObject(i).YPos": {
                        retVal = new DoubleComm();
                        m_variableToComm["crackObject(i).YPos"] = retVal;
                        retVal.Name = "CRAC Start Z Position";
                        retVal.Tag = "crackObject(i).YPos";
                        retVal.Description = @"Crack Y position";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "crackObject(i).Len": {
                        // Len, Wid and Hgh give the CRAC footprint and height as three separate
                        // Length values with Default 0. Each needs its own call and its own
                        // parent.
                        retVal = new DoubleComm();
                        m_variableToComm["crackObject(i).Len"] = retVal;
                        retVal.Name = "CRAC Length";
                        retVal.Tag = "crackObject(i).Len";
                        retVal.Description = @"Crack Length";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "crackObject(i).Wid": {
                        retVal = new DoubleComm();
                        m_variableToComm["crackObject(i).Wid"] = retVal;
                        retVal.Name = "CRAC Width";
                        retVal.Tag = "crackObject(i).Wid";
                        retVal.Description = @"Crack Width";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "crackObject(i).Hgh": {
                        retVal = new DoubleComm();
                        m_variableToComm["crackObject(i).Hgh"] = retVal;
                        retVal.Name = "CRAC Height";
                        retVal.Tag = "crackObject(i).Hgh";
                        retVal.Description = @"Crack Height";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                // The display name says "Fan Off Status" while the tag says CrackStatus. Both are
                // kept exactly as given.
                case "crackObject(i).CrackStatus": {
                        retVal = new BoolComm();
                        m_variableToComm["crackObject(i).CrackStatus"] = retVal;
                        retVal.Name = "CRAC Fan Off Status";
                        retVal.Tag = "crackObject(i).CrackStatus";
                        retVal.Description = @"Crack Status";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                case "crackObject(i).coilstat": {
                        // The coil status is a BoolComm with Default false, independent of the
                        // CrackStatus flag above it.
                        retVal = new BoolComm();
                        m_variableToComm["crackObject(i).coilstat"] = retVal;
                        retVal.Name = "CRAC Coil On Status";
                        retVal.Tag = "crackObject(i).coilstat";
                        retVal.Description = @"coil Status";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                case "crackObject(i).turningVane": {
                        // The turning vane flag pairs by name with TurningVaneHgh and
                        // FlowDirection, but each is its own object. Nothing here makes one depend
                        // on another, and each is built whatever the flag holds.
                        retVal = new BoolComm();
                        m_variableToComm["crackObject(i).turningVane"] = retVal;
                        retVal.Name = "CRAC Turning Vane Yes or No Flag";
                        retVal.Tag = "crackObject(i).turningVane";
                        retVal.Description = @"turning Vane present flag";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                // Direction values are kept as strings with an empty default and are not parsed
                // here.
                case "crackObject(i).FlowDirection": {
                        retVal = new StringComm();
                        m_variableToComm["crackObject(i).FlowDirection"] = retVal;
                        retVal.Name = "CRAC Turning Vane Direction";
                        retVal.Tag = "crackObject(i).FlowDirection";
                        retVal.Description = @"Turning Direction of vane";
                        ((StringComm)retVal).Default = "";
                        break;
                    }
                case "crackObject(i).FlowType": {
                        // FlowType is an integer code with Default 0, while the two direction
                        // entries around it are strings. The three are separate holders with
                        // unrelated types.
                        retVal = new IntegerComm();
                        m_variableToComm["crackObject(i).FlowType"] = retVal;
                        retVal.Name = "CRAC Flow Direction (Type)";
                        retVal.Tag = "crackObject(i).FlowType";
                        retVal.Description = @"FlowType of crack";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "crackObject(i).Frontflowdir": {
                        retVal = new StringComm();
                        m_variableToComm["crackObject(i).Frontflowdir"] = retVal;
                        retVal.Name = "CRAC Frontflow Direction";
                        retVal.Tag = "crackObject(i).Frontflowdir";
                        retVal.Description = @"Flow direction of Frontflow crack";
                        ((StringComm)retVal).Default = "";
                        break;
                    }
                // Flow rates use the VolumeFlowRate quantity. Heat and capacity values below use
                // Power, and temperatures use Temperature or RelativeTemperature.
                case "crackObject(i).airFlow": {
                        // Traced call: "crackObject(i).airFlow" with the Crac as parent creates a
                        // DoubleComm with Quantity "VolumeFlowRate" and the zero defaults, and the
                        // tail adds it to that Crac.
                        retVal = new DoubleComm();
                        m_variableToComm["crackObject(i).airFlow"] = retVal;
                        retVal.Name = "CRAC Flowrate";
                        retVal.Tag = "crackObject(i).airFlow";
                        retVal.Description = @"CRAC Flowrate";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "VolumeFlowRate";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "crackObject(i).ccSpec": {
                        // ccSpec is an integer code with Default 0. The capacity-related values
                        // nearby, heatRejec, tempDrop and supTemp, are each built by their own
                        // call and are not chosen by this code.
                        retVal = new IntegerComm();
                        m_variableToComm["crackObject(i).ccSpec"] = retVal;
                        retVal.Name = "CRAC Cooling Method";
                        retVal.Tag = "crackObject(i).ccSpec";
                        retVal.Description = @"cooling capacity Specifications";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "crackObject(i).heatRejec": {
                        // heatRejec uses the Power quantity with the full set of zero defaults and
                        // an empty PreferredUnits.
                        retVal = new DoubleComm();
                        m_variableToComm["crackObject(i).heatRejec"] = retVal;
                        retVal.Name = "CRAC Cooling Capacity";
                        retVal.Tag = "crackObject(i).heatRejec";
                        retVal.Description = @"Heat rejection capacity";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Power";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                // A temperature drop is typed as Temperature here, while expected rise values
                // elsewhere use RelativeTemperature. Unit conversion follows the quantity named.
                case "crackObject(i).tempDrop": {
                        retVal = new DoubleComm();
                        m_variableToComm["crackObject(i).tempDrop"] = retVal;
                        retVal.Name = "CRAC Temperature Drop";
                        retVal.Tag = "crackObject(i).tempDrop";
                        retVal.Description = @"Temprature drop";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Temperature";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "crackObject(i).supTemp": {
                        // Supply temperature and thermostat temperature both use the Temperature
                        // quantity, the same one as tempDrop above.
                        retVal = new DoubleComm();
                        m_variableToComm["crackObject(i).supTemp"] = retVal;
                        retVal.Name = "CRAC Supply Temperature";
                        retVal.Tag = "crackObject(i).supTemp";
                        retVal.Description = @"supply Temprature";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Temperature";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "crackObject(i).thermoStat": {
                        retVal = new DoubleComm();
                        m_variableToComm["crackObject(i).thermoStat"] = retVal;
                        retVal.Name = "CRAC Thermostat Temperature";
                        retVal.Tag = "crackObject(i).thermoStat";
                        retVal.Description = @"Thermostat Temprature";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Temperature";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "crackObject(i).pCurve": {
                        // The performance curve is a generic container under the Crac. Its entries
                        // use the prefix "crackObject(i).pCurve." with a capital C, and within
                        // this family only that spelling matches.
                        retVal = new SimpleContainerComm();
                        m_variableToComm["crackObject(i).pCurve"] = retVal;
                        retVal.Name = "CRAC Performance Curve Module";
                        retVal.Tag = "crackObject(i).pCurve";
                        retVal.Description = @"";
                        break;
                    }
                case "crackObject(i).pCurve.flowRate": {
                        // The curve flow rate uses VolumeFlowRate with the full zero defaults,
                        // unlike the curve temperature items below, which skip PreferredUnits.
                        retVal = new DoubleComm();
                        m_variableToComm["crackObject(i).pCurve.flowRate"] = retVal;
                        retVal.Name = "CRAC PCurve Flowrate";
                        retVal.Tag = "crackObject(i).pCurve.flowRate";
                        retVal.Description = @"Performance Curve flowrate";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "VolumeFlowRate";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "crackObject(i).pCurve.method": {
                        // method is an integer code with Default 0. The stored description of
                        // data2 refers to it, but no link between the two holders is built here.
                        retVal = new IntegerComm();
                        m_variableToComm["crackObject(i).pCurve.method"] = retVal;
                        retVal.Name = "CRAC PCurve Method";
                        retVal.Tag = "crackObject(i).pCurve.method";
                        retVal.Description = @"Performance Curve method";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "crackObject(i).pCurve.num": {
                        // num is an integer with Default 0. Nothing here checks it against how
                        // many data entries are later created.
                        retVal = new IntegerComm();
                        m_variableToComm["crackObject(i).pCurve.num"] = retVal;
                        retVal.Name = "CRAC PCurve Number of Points";
                        retVal.Tag = "crackObject(i).pCurve.num";
                        retVal.Description = @"Performance Curve Number";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                // The performance-curve temperature items set Quantity and PreferredValue but not
                // PreferredUnits, so PreferredUnits keeps its constructor value.
                case "crackObject(i).pCurve.tstat": {
                        retVal = new DoubleComm();
                        m_variableToComm["crackObject(i).pCurve.tstat"] = retVal;
                        retVal.Name = "CRAC PCurve Thermostat Temp";
                        retVal.Tag = "crackObject(i).pCurve.tstat";
                        retVal.Description = @"Performance Curve Thermostat Temprature";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Temperature";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                // "(dts)" is part of the literal key, in the same way as "(i)".
                case "crackObject(i).pCurve.data1(dts)": {
                        // data1 takes the same three assignments as tstat: Default 0, Quantity
                        // "Temperature" and PreferredValue 0.
                        retVal = new DoubleComm();
                        m_variableToComm["crackObject(i).pCurve.data1(dts)"] = retVal;
                        retVal.Name = "PCurve Data1 Item";
                        retVal.Tag = "crackObject(i).pCurve.data1(dts)";
                        retVal.Description = @"Performance Curve Data";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Temperature";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                // No Quantity is set, because the stored description says the quantity depends on
                // pCurve.method. The value is carried as a plain double.
                case "crackObject(i).pCurve.data2(dts)": {
                        retVal = new DoubleComm();
                        m_variableToComm["crackObject(i).pCurve.data2(dts)"] = retVal;
                        retVal.Name = "PCurve Data2 Item";
                        retVal.Tag = "crackObject(i).pCurve.data2(dts)";
                        retVal.Description = @"Performance Curve Data-this depends on pcurve.method for units and quantity type";
                        ((DoubleComm)retVal).Default = 0;
                        break;
                    }
                case "crackObject(i).pCurve.data3(dts)": {
                        retVal = new DoubleComm();
                        m_variableToComm["crackObject(i).pCurve.data3(dts)"] = retVal;
                        retVal.Name = "PCurve Data3 Item";
                        retVal.Tag = "crackObject(i).pCurve.data3(dts)";
                        retVal.Description = @"Performance Curve Data";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Temperature";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                // This item uses the CoolingCapacity quantity, which is distinct from the Power
                // quantity used for heatRejec.
                case "crackObject(i).pCurve.data4(dts)": {
                        retVal = new DoubleComm();
                        m_variableToComm["crackObject(i).pCurve.data4(dts)"] = retVal;
                        retVal.Name = "PCurve Data4 Item";
                        retVal.Tag = "crackObject(i).pCurve.data4(dts)";
                        retVal.Description = @"Performance Curve Data";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "CoolingCapacity";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "crackObject(i).pCurve.data5(dts)": {
                        // data5 uses RelativeTemperature. Across the five curve items, data1 and
                        // data3 are Temperature, data4 is CoolingCapacity, data5 is
                        // RelativeTemperature and data2 has no Quantity.
                        retVal = new DoubleComm();
                        m_variableToComm["crackObject(i).pCurve.data5(dts)"] = retVal;
                        retVal.Name = "PCurve Data5 Item";
                        retVal.Tag = "crackObject(i).pCurve.data5(dts)";
                        retVal.Description = @"Performance Curve Data";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "RelativeTemperature";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                // The display names for atu, hru, stu and tdu repeat the legacy identifiers as
                // they stand.
                case "crackObject(i).pCurve.atu(dts)": {
                        // The atu, hru, stu and tdu entries are IntegerComms with Default 0, and
                        // all four share the same description text.
                        retVal = new IntegerComm();
                        m_variableToComm["crackObject(i).pCurve.atu(dts)"] = retVal;
                        retVal.Name = "atu";
                        retVal.Tag = "crackObject(i).pCurve.atu(dts)";
                        retVal.Description = @"Performance Curve Data";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "crackObject(i).pCurve.hru(dts)": {
                        retVal = new IntegerComm();
                        m_variableToComm["crackObject(i).pCurve.hru(dts)"] = retVal;
                        retVal.Name = "hru";
                        retVal.Tag = "crackObject(i).pCurve.hru(dts)";
                        retVal.Description = @"Performance Curve Data";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "crackObject(i).pCurve.stu(dts)": {
                        retVal = new IntegerComm();
                        m_variableToComm["crackObject(i).pCurve.stu(dts)"] = retVal;
                        retVal.Name = "stu";
                        retVal.Tag = "crackObject(i).pCurve.stu(dts)";
                        retVal.Description = @"Performance Curve Data";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "crackObject(i).pCurve.tdu(dts)": {
                        retVal = new IntegerComm();
                        m_variableToComm["crackObject(i).pCurve.tdu(dts)"] = retVal;
                        retVal.Name = "tdu";
                        retVal.Tag = "crackObject(i).pCurve.tdu(dts)";
                        retVal.Description = @"Performance Curve Data";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "crackObject(i).pCurve.libcool": {
                        // The three library flags libcool, libtempdrop and libsuptemp are
                        // BoolComms with Default false, each built by its own call.
                        retVal = new BoolComm();
                        m_variableToComm["crackObject(i).pCurve.libcool"] = retVal;
                        retVal.Name = "CRAC Library Cooling Capacity Flag";
                        retVal.Tag = "crackObject(i).pCurve.libcool";
                        retVal.Description = @"CRAC performance cooling capacity flag";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                case "crackObject(i).pCurve.libtempdrop": {
                        retVal = new BoolComm();
                        m_variableToComm["crackObject(i).pCurve.libtempdrop"] = retVal;
                        retVal.Name = "CRAC Library Temp Drop Flag";
                        retVal.Tag = "crackObject(i).pCurve.libtempdrop";
                        retVal.Description = @"CRAC performance temprature drop flag";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                case "crackObject(i).pCurve.libsuptemp": {
                        retVal = new BoolComm();
                        m_variableToComm["crackObject(i).pCurve.libsuptemp"] = retVal;
                        retVal.Name = "CRAC Library Supply Temp Flag";
                        retVal.Tag = "crackObject(i).pCurve.libsuptemp";
                        retVal.Description = @"CRAC performance temprature drop flag";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                case "crackObject(i).loc": {
                        // loc is an integer code with Default 0. The same key ending also exists
                        // for blocks, but the full prefix keeps the two cases apart.
                        retVal = new IntegerComm();
                        m_variableToComm["crackObject(i).loc"] = retVal;
                        retVal.Name = "CRAC Location";
                        retVal.Tag = "crackObject(i).loc";
                        retVal.Description = @"CRAC location";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "crackObject(i).color": {
                        // Traced call: "crackObject(i).color" with the Crac as parent adds a
                        // ColorComm to it. No Default line follows, so the holder keeps its
                        // constructed state apart from its three text fields.
                        retVal = new ColorComm();
                        m_variableToComm["crackObject(i).color"] = retVal;
                        retVal.Name = "CRAC Color";
                        retVal.Tag = "crackObject(i).color";
                        retVal.Description = @"CRAC color";
                        break;
                    }
                case "crackObject(i).Fill": {
                        // Fill, Visible and flag close the CRAC's own fields. Each is a BoolComm
                        // with Default false.
                        retVal = new BoolComm();
                        m_variableToComm["crackObject(i).Fill"] = retVal;
                        retVal.Name = "CRAC Fill";
                        retVal.Tag = "crackObject(i).Fill";
                        retVal.Description = @"CRAC fill color flag";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                case "crackObject(i).Visible": {
                        retVal = new BoolComm();
                        m_variableToComm["crackObject(i).Visible"] = retVal;
                        retVal.Name = "CRAC Visibility Flag";
                        retVal.Tag = "crackObject(i).Visible";
                        retVal.Description = @"CRAC Visibility flag";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                case "crackObject(i).flag": {
                        retVal = new BoolComm();
                        m_variableToComm["crackObject(i).flag"] = retVal;
                        retVal.Name = "CRAC Active Flag";
                        retVal.Tag = "crackObject(i).flag";
                        retVal.Description = @"CRAC Active Flag";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                // The inlet and outlet groups are generic containers that sit under the Crac.
                // Their offx(l) and offz(l) keys carry a further literal "(l)".
                case "crackObject(i).inl": {
                        // The inlet group has the Name "CRAC Return Module", and the outlet group
                        // further down has "CRAC Supply Module". The keys inl and out are what the
                        // switch matches.
                        retVal = new SimpleContainerComm();
                        m_variableToComm["crackObject(i).inl"] = retVal;
                        retVal.Name = "CRAC Return Module";
                        retVal.Tag = "crackObject(i).inl";
                        retVal.Description = @"Crac Inlet Container";
                        break;
                    }
                case "crackObject(i).inl.num": {
                        // The inlet count is an integer with Default 0. It is not compared with
                        // how many offx(l) or offz(l) entries the caller creates.
                        retVal = new IntegerComm();
                        m_variableToComm["crackObject(i).inl.num"] = retVal;
                        retVal.Name = "Number of Returns";
                        retVal.Tag = "crackObject(i).inl.num";
                        retVal.Description = @"No of CRAC Inlets";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "crackObject(i).inl.len": {
                        // Inlet length and width are Length DoubleComms with zero defaults, one
                        // holder per call.
                        retVal = new DoubleComm();
                        m_variableToComm["crackObject(i).inl.len"] = retVal;
                        retVal.Name = "CRAC Return Length";
                        retVal.Tag = "crackObject(i).inl.len";
                        retVal.Description = @"CRAC inlet length";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "crackObject(i).inl.wid": {
                        retVal = new DoubleComm();
                        m_variableToComm["crackObject(i).inl.wid"] = retVal;
                        retVal.Name = "CRAC Return Width";
                        retVal.Tag = "crackObject(i).inl.wid";
                        retVal.Description = @"CRAC inlet width";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "crackObject(i).inl.offx(l)": {
                        // Both inlet offsets use Length with zero defaults. The "(l)" suffix must
                        // be passed literally, as with the outlet offsets.
                        retVal = new DoubleComm();
                        m_variableToComm["crackObject(i).inl.offx(l)"] = retVal;
                        retVal.Name = "CRAC Return Offset X";
                        retVal.Tag = "crackObject(i).inl.offx(l)";
                        retVal.Description = @"CRAC inlet offset x";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "crackObject(i).inl.offz(l)": {
                        retVal = new DoubleComm();
                        m_variableToComm["crackObject(i).inl.offz(l)"] = retVal;
                        retVal.Name = "CRAC Return Offset Z";
                        retVal.Tag = "crackObject(i).inl.offz(l)";
                        retVal.Description = @"CRAC inlet offset z";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "crackObject(i).out": {
                        // The outlet group mirrors the inlet group, but its Description is empty
                        // where the inlet's is filled.
                        retVal = new SimpleContainerComm();
                        m_variableToComm["crackObject(i).out"] = retVal;
                        retVal.Name = "CRAC Supply Module";
                        retVal.Tag = "crackObject(i).out";
                        retVal.Description = @"";
                        break;
                    }
                case "crackObject(i).out.num": {
                        // Outlet count, length, width and the two offsets follow the same types
                        // and defaults as their inlet counterparts, under the ".out." part of the
                        // key.
                        retVal = new IntegerComm();
                        m_variableToComm["crackObject(i).out.num"] = retVal;
                        retVal.Name = "Number of Supplies";
                        retVal.Tag = "crackObject(i).out.num";
                        retVal.Description = @"No of CRAC outlet";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "crackObject(i).out.len": {
                        retVal = new DoubleComm();
                        m_variableToComm["crackObject(i).out.len"] = retVal;
                        retVal.Name = "CRAC Supply Length";
                        retVal.Tag = "crackObject(i).out.len";
                        retVal.Description = @"CRAC outlet length";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "crackObject(i).out.wid": {
                        retVal = new DoubleComm();
                        m_variableToComm["crackObject(i).out.wid"] = retVal;
                        retVal.Name = "CRAC Supply Width";
                        retVal.Tag = "crackObject(i).out.wid";
                        retVal.Description = @"CRAC outlet width";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "crackObject(i).out.offx(l)": {
                        retVal = new DoubleComm();
                        m_variableToComm["crackObject(i).out.offx(l)"] = retVal;
                        retVal.Name = "CRAC Supply Offset X";
                        retVal.Tag = "crackObject(i).out.offx(l)";
                        retVal.Description = @"CRAC outlet offset x";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "crackObject(i).out.offz(l)": {
                        retVal = new DoubleComm();
                        m_variableToComm["crackObject(i).out.offz(l)"] = retVal;
                        retVal.Name = "CRAC Supply Offset Z";
                        retVal.Tag = "crackObject(i).out.offz(l)";
                        retVal.Description = @"CRAC outlet offset z";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "crackObject(i).libperform": {
                        // libperform is a BoolComm with Default false. The performance curve
                        // container is built separately under the pCurve key.
                        retVal = new BoolComm();
                        m_variableToComm["crackObject(i).libperform"] = retVal;
                        retVal.Name = "CRAC Library Performance Curve Flag";
                        retVal.Tag = "crackObject(i).libperform";
                        retVal.Description = @"CRAC performance flag";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                case "crackObject(i).TurningVaneHgh": {
                        // The vane height is a Length DoubleComm placed under the Crac like the
                        // other dimensions.
                        retVal = new DoubleComm();
                        m_variableToComm["crackObject(i).TurningVaneHgh"] = retVal;
                        retVal.Name = "CRAC Turning Vane Height";
                        retVal.Tag = "crackObject(i).TurningVaneHgh";
                        retVal.Description = @"CRAC turning vane height";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                // Rack rows map to RackRow, so one legacy rack object becomes a row of racks, with
                // the count coming from rackObject(i).num.
                case "rackObject(i)": {
                        retVal = new RackRow();
                        m_variableToComm["rackObject(i)"] = retVal;
                        // Name and Tag differ in wording, "Rack Object Module" against
                        // "rackObject(i)"; only the tag follows the key.
                        retVal.Name = "Rack Object Module";
                        retVal.Tag = "rackObject(i)";
                        retVal.Description = @"Rack Object Container";
                        break;
                    }
                case "rackObject(i).name": {
                        // The rack name is a StringComm with an empty Default; its description
                        // repeats its display name.
                        retVal = new StringComm();
                        m_variableToComm["rackObject(i).name"] = retVal;
                        retVal.Name = "Rack Name";
                        retVal.Tag = "rackObject(i).name";
                        retVal.Description = @"Rack Name";
                        ((StringComm)retVal).Default = "";
                        break;
                    }
                case "rackObject(i).cable": {
                        // The cable cutouts group is a generic container under the rack row. Its
                        // fields use the prefix "rackObject(i).cable.", including the two unit
                        // cases near the end of the switch.
                        retVal = new SimpleContainerComm();
                        m_variableToComm["rackObject(i).cable"] = retVal;
                        retVal.Name = "Rack Cable Cutouts Module";
                        retVal.Tag = "rackObject(i).cable";
                        retVal.Description = @"Rack Cable Cutouts Module";
                        break;
                    }
                case "rackObject(i).cable.num": {
                        // The cutout count is an integer with Default 0, separate from the flags
                        // and sizes below that carry "(dtsi)".
                        retVal = new IntegerComm();
                        m_variableToComm["rackObject(i).cable.num"] = retVal;
                        retVal.Name = "Number of Rack Cable Cutouts";
                        retVal.Tag = "rackObject(i).cable.num";
                        retVal.Description = @"Number of Rack Cable Cutouts";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "rackObject(i).cable.indCable": {
                        // indCable is a BoolComm with Default false. The per-cutout flag
                        // cable(dtsi) has a different key and is a different object.
                        retVal = new BoolComm();
                        m_variableToComm["rackObject(i).cable.indCable"] = retVal;
                        retVal.Name = "Rack Individual Cable Cutouts Flag";
                        retVal.Tag = "rackObject(i).cable.indCable";
                        retVal.Description = @"Rack Individual Cable Cutouts Flag";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                case "rackObject(i).cable.cable(dtsi)": {
                        // The "(dtsi)" placeholder is literal text in the key, like "(dts)" and
                        // "(i)". A call with a real index in its place matches nothing and returns
                        // null.
                        retVal = new BoolComm();
                        m_variableToComm["rackObject(i).cable.cable(dtsi)"] = retVal;
                        retVal.Name = "Rack Cable Cutout Flag";
                        retVal.Tag = "rackObject(i).cable.cable(dtsi)";
                        retVal.Description = @"rack cable flag";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                // The per-cutout flow rate has no Quantity set, unlike the other rack flow rates.
                case "rackObject(i).cable.perflow(dtsi)": {
                        retVal = new DoubleComm();
                        m_variableToComm["rackObject(i).cable.perflow(dtsi)"] = retVal;
                        retVal.Name = "Rack Cable Cutout Flowrate";
                        retVal.Tag = "rackObject(i).cable.perflow(dtsi)";
                        retVal.Description = @"rack cable flowrate";
                        ((DoubleComm)retVal).Default = 0;
                        break;
                    }
                case "rackObject(i).cable.lofcab(dtsi)": {
                        // Cutout length and width use Length with zero defaults. Their unit
                        // selectors are the lcu and wcu cases near the end of the switch.
                        retVal = new DoubleComm();
                        m_variableToComm["rackObject(i).cable.lofcab(dtsi)"] = retVal;
                        retVal.Name = "Rack Cable Cutout Length";
                        retVal.Tag = "rackObject(i).cable.lofcab(dtsi)";
                        retVal.Description = @"rack cable length";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "rackObject(i).cable.wofcab(dtsi)": {
                        retVal = new DoubleComm();
                        m_variableToComm["rackObject(i).cable.wofcab(dtsi)"] = retVal;
                        retVal.Name = "Rack  Cable Cutout Width";
                        retVal.Tag = "rackObject(i).cable.wofcab(dtsi)";
                        retVal.Description = @"rack cable width";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "rackObject(i).visibility": {
                        // Rack visibility is a BoolComm with Default false under the lower-case
                        // key ending "visibility", unlike the CRAC family's "Visible".
                        retVal = new BoolComm();
                        m_variableToComm["rackObject(i).visibility"] = retVal;
                        retVal.Name = "Rack Visibility Flag";
                        retVal.Tag = "rackObject(i).visibility";
                        retVal.Description = @"rack visibility flag";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                case "rackObject(i).xPos": {
                        // The start position keys are xPos and zPos with lower-case first letters,
                        // unlike the CRAC family's XPos and YPos. Matching is exact, so each
                        // family must use its own spelling.
                        retVal = new DoubleComm();
                        m_variableToComm["rackObject(i).xPos"] = retVal;
                        retVal.Name = "Rack Start X";
                        retVal.Tag = "rackObject(i).xPos";
                        retVal.Description = @"rack x position";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "rackObject(i).zPos": {
                        retVal = new DoubleComm();
                        m_variableToComm["rackObject(i).zPos"] = retVal;
                        retVal.Name = "Rack Start Z";
                        retVal.Tag = "rackObject(i).zPos";
                        retVal.Description = @"rack z position";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "rackObject(i).length": {
                        // Rack length, width and height are Length DoubleComms with zero defaults.
                        retVal = new DoubleComm();
                        m_variableToComm["rackObject(i).length"] = retVal;
                        retVal.Name = "Rack Length";
                        retVal.Tag = "rackObject(i).length";
                        retVal.Description = @"rack length";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "rackObject(i).width": {
                        retVal = new DoubleComm();
                        m_variableToComm["rackObject(i).width"] = retVal;
                        retVal.Name = "Rack Width";
                        retVal.Tag = "rackObject(i).width";
                        retVal.Description = @"rack width";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "rackObject(i).height": {
                        retVal = new DoubleComm();
                        m_variableToComm["rackObject(i).height"] = retVal;
                        retVal.Name = "Rack Height";
                        retVal.Tag = "rackObject(i).height";
                        retVal.Description = @"rack height";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "rackObject(i).color": {
                        // Traced call: "rackObject(i).color" with the RackRow as parent adds a
                        // ColorComm that carries only Name, Tag and Description.
                        retVal = new ColorComm();
                        m_variableToComm["rackObject(i).color"] = retVal;
                        retVal.Name = "Rack Color";
                        retVal.Tag = "rackObject(i).color";
                        retVal.Description = @"rack color";
                        break;
                    }
                case "rackObject(i).rackAlign": {
                        // rackAlign, num, type and flowDir are IntegerComms with Default 0. Their
                        // meanings are not defined in this method.
                        retVal = new IntegerComm();
                        m_variableToComm["rackObject(i).rackAlign"] = retVal;
                        retVal.Name = "Rack Row Alignment Direction";
                        retVal.Tag = "rackObject(i).rackAlign";
                        retVal.Description = @"rack Alignment";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "rackObject(i).num": {
                        retVal = new IntegerComm();
                        m_variableToComm["rackObject(i).num"] = retVal;
                        retVal.Name = "Number of Racks in Row";
                        retVal.Tag = "rackObject(i).num";
                        retVal.Description = @"no of racks in unit";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "rackObject(i).type": {
                        retVal = new IntegerComm();
                        m_variableToComm["rackObject(i).type"] = retVal;
                        retVal.Name = "Rack Flow Type";
                        retVal.Tag = "rackObject(i).type";
                        retVal.Description = @"racks type";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "rackObject(i).flowDir": {
                        retVal = new IntegerComm();
                        m_variableToComm["rackObject(i).flowDir"] = retVal;
                        retVal.Name = "Rack Flow Direction";
                        retVal.Tag = "rackObject(i).flowDir";
                        retVal.Description = @"racks flow direction";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "rackObject(i).inds": {
                        // inds is a BoolComm with Default false. The per-rack values with "(j)"
                        // below are built by their own calls whatever the flag holds.
                        retVal = new BoolComm();
                        m_variableToComm["rackObject(i).inds"] = retVal;
                        retVal.Name = "Rack Individual  Heat Load Flag";
                        retVal.Tag = "rackObject(i).inds";
                        retVal.Description = @"racks Individual  flag";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                case "rackObject(i).make": {
                        // make and model are integer codes here, while the tile make and model
                        // further down are strings. Each family keeps its own type.
                        retVal = new IntegerComm();
                        m_variableToComm["rackObject(i).make"] = retVal;
                        retVal.Name = "Rack Make";
                        retVal.Tag = "rackObject(i).make";
                        retVal.Description = @"Racks Manufacturer";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "rackObject(i).model": {
                        retVal = new IntegerComm();
                        m_variableToComm["rackObject(i).model"] = retVal;
                        retVal.Name = "Rack Model";
                        retVal.Tag = "rackObject(i).model";
                        retVal.Description = @"Rack Model";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "rackObject(i).VED": {
                        // The VED flag and VEDLength are separate objects. The length is a Length
                        // DoubleComm and is created whether or not the flag is set.
                        retVal = new BoolComm();
                        m_variableToComm["rackObject(i).VED"] = retVal;
                        retVal.Name = "Rack VED Flag";
                        retVal.Tag = "rackObject(i).VED";
                        retVal.Description = @"Racks Vertical Exhaust Duct flag";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                case "rackObject(i).VEDLength": {
                        retVal = new DoubleComm();
                        m_variableToComm["rackObject(i).VEDLength"] = retVal;
                        retVal.Name = "Rack VED Length";
                        retVal.Tag = "rackObject(i).VEDLength";
                        retVal.Description = @"Racks Vertical Exhaust Duct length";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                // hid, wid and lid are integers with empty descriptions. They are carried over
                // without interpretation.
                case "rackObject(i).hid": {
                        retVal = new IntegerComm();
                        m_variableToComm["rackObject(i).hid"] = retVal;
                        retVal.Name = "hid";
                        retVal.Tag = "rackObject(i).hid";
                        retVal.Description = @"";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "rackObject(i).wid": {
                        retVal = new IntegerComm();
                        m_variableToComm["rackObject(i).wid"] = retVal;
                        retVal.Name = "wid";
                        retVal.Tag = "rackObject(i).wid";
                        retVal.Description = @"";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "rackObject(i).lid": {
                        retVal = new IntegerComm();
                        m_variableToComm["rackObject(i).lid"] = retVal;
                        retVal.Name = "lid";
                        retVal.Tag = "rackObject(i).lid";
                        retVal.Description = @"";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "rackObject(i).thermalCond": {
                        // thermalCond is an IntegerComm with Default 0.
                        retVal = new IntegerComm();
                        m_variableToComm["rackObject(i).thermalCond"] = retVal;
                        retVal.Name = "Rack Thermal Condition";
                        retVal.Tag = "rackObject(i).thermalCond";
                        retVal.Description = @"Rack Thermal Condition";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                // Items with "(j)" use a second literal index placeholder. The caller must reduce
                // both indices to these literals.
                case "rackObject(i).flowRate(j)": {
                        // Each "(j)" value pairs by name with a unit selector of the same suffix,
                        // such as flowRate(j) and flowRateUnit(j). The two are separate holders,
                        // and nothing here ties them together.
                        retVal = new DoubleComm();
                        m_variableToComm["rackObject(i).flowRate(j)"] = retVal;
                        retVal.Name = "Rack Flow Rate";
                        retVal.Tag = "rackObject(i).flowRate(j)";
                        retVal.Description = @"Rack Flow Rate";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "VolumeFlowRate";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "rackObject(i).flowRateUnit(j)": {
                        retVal = new IntegerComm();
                        m_variableToComm["rackObject(i).flowRateUnit(j)"] = retVal;
                        retVal.Name = "Rack Flow Rate Units";
                        retVal.Tag = "rackObject(i).flowRateUnit(j)";
                        retVal.Description = @"Rack Flow Rate unit";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "rackObject(i).heatload(j)": {
                        // The heat load uses the Power quantity with zero defaults; its unit code
                        // is the next case.
                        retVal = new DoubleComm();
                        m_variableToComm["rackObject(i).heatload(j)"] = retVal;
                        retVal.Name = "Rack Heat Load";
                        retVal.Tag = "rackObject(i).heatload(j)";
                        retVal.Description = @"Rack heatload";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Power";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "rackObject(i).heatloadunit(j)": {
                        retVal = new IntegerComm();
                        m_variableToComm["rackObject(i).heatloadunit(j)"] = retVal;
                        retVal.Name = "Rack Heat Load Units";
                        retVal.Tag = "rackObject(i).heatloadunit(j)";
                        retVal.Description = @"Rack heatload unit";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                // Expected rise uses RelativeTemperature, while tempRise(j) uses Temperature. The
                // two are converted differently.
                case "rackObject(i).expectrise(j)": {
                        retVal = new DoubleComm();
                        m_variableToComm["rackObject(i).expectrise(j)"] = retVal;
                        retVal.Name = "Rack Temp Rise Expected";
                        retVal.Tag = "rackObject(i).expectrise(j)";
                        retVal.Description = @"Rack expected temprature rise";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "RelativeTemperature";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "rackObject(i).expectriseunit(j)": {
                        retVal = new IntegerComm();
                        m_variableToComm["rackObject(i).expectriseunit(j)"] = retVal;
                        retVal.Name = "Rack Temp Rise Expected Units";
                        retVal.Tag = "rackObject(i).expectriseunit(j)";
                        retVal.Description = @"Rack expected temprature rise unit";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "rackObject(i).tempRise(j)": {
                        retVal = new DoubleComm();
                        m_variableToComm["rackObject(i).tempRise(j)"] = retVal;
                        retVal.Name = "Rack Temp Rise Set";
                        retVal.Tag = "rackObject(i).tempRise(j)";
                        retVal.Description = @"Rack temprature rise";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Temperature";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "rackObject(i).tempRiseunit(j)": {
                        retVal = new IntegerComm();
                        m_variableToComm["rackObject(i).tempRiseunit(j)"] = retVal;
                        retVal.Name = "Rack Temp Rise Set Units";
                        retVal.Tag = "rackObject(i).tempRiseunit(j)";
                        retVal.Description = @"Rack temprature rise unit";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "rackObject(i).flag": {
                        // The existence flag defaults to false. The flag entries of the CRAC,
                        // tile, block, baffle, cable, grill and supplemental cooling families also
                        // default to false.
                        retVal = new BoolComm();
                        m_variableToComm["rackObject(i).flag"] = retVal;
                        retVal.Name = "Rack Existence Flag";
                        retVal.Tag = "rackObject(i).flag";
                        retVal.Description = @"Rack existence flag";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                // Tiles map to TileRow, and the individual entries use the "(jj)" placeholder.
                case "tileobject(i)": {
                        retVal = new TileRow();
                        m_variableToComm["tileobject(i)"] = retVal;
                        // The display name calls it a module, but the type created is TileRow. The
                        // Name has no bearing on the type.
                        retVal.Name = "Tile Object Module";
                        retVal.Tag = "tileobject(i)";
                        retVal.Description = @"";
                        break;
                    }
                case "tileobject(i).visibility": {
                        // Tile visibility is a BoolComm with Default false.
                        retVal = new BoolComm();
                        m_variableToComm["tileobject(i).visibility"] = retVal;
                        retVal.Name = "Tile Visibility Flag";
                        retVal.Tag = "tileobject(i).visibility";
                        retVal.Description = @"Tile visibility flag";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                case "tileobject(i).name": {
                        retVal = new StringComm();
                        m_variableToComm["tileobject(i).name"] = retVal;
                        retVal.Name = "Tile Name";
                        retVal.Tag = "tileobject(i).name";
                        retVal.Description = @"Name of Tile";
                        ((StringComm)retVal).Default = "";
                        break;
                    }
                case "tileobject(i).xdist": {
                        // xdist and zdist give the tile row's start along x and z as Length
                        // DoubleComms with zero defaults.
                        retVal = new DoubleComm();
                        m_variableToComm["tileobject(i).xdist"] = retVal;
                        retVal.Name = "Tile Start X Position";
                        retVal.Tag = "tileobject(i).xdist";
                        retVal.Description = @"Tile x distance";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "tileobject(i).zdist": {
                        retVal = new DoubleComm();
                        m_variableToComm["tileobject(i).zdist"] = retVal;
                        retVal.Name = "Tile Start Z Position";
                        retVal.Tag = "tileobject(i).zdist";
                        retVal.Description = @"Tile z distance";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "tileobject(i).color": {
                        // Traced call: "tileobject(i).color" adds a ColorComm with only Name, Tag
                        // and Description to the TileRow passed as parent.
                        retVal = new ColorComm();
                        m_variableToComm["tileobject(i).color"] = retVal;
                        retVal.Name = "Tile Color";
                        retVal.Tag = "tileobject(i).color";
                        retVal.Description = @"Tile color";
                        break;
                    }
                case "tileobject(i).align": {
                        // align and num are integer codes with Default 0. num is not used here to
                        // create any tiles.
                        retVal = new IntegerComm();
                        m_variableToComm["tileobject(i).align"] = retVal;
                        retVal.Name = "Tile Row Alignment Direction";
                        retVal.Tag = "tileobject(i).align";
                        retVal.Description = @"Tile alignment";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "tileobject(i).num": {
                        retVal = new IntegerComm();
                        m_variableToComm["tileobject(i).num"] = retVal;
                        retVal.Name = "Number of Tiles in Row";
                        retVal.Tag = "tileobject(i).num";
                        retVal.Description = @"Number of Tiles in one Tile Unit";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "tileobject(i).inds": {
                        // inds is a BoolComm with Default false. The "(jj)" entries below are
                        // created by their own calls whatever it holds.
                        retVal = new BoolComm();
                        m_variableToComm["tileobject(i).inds"] = retVal;
                        retVal.Name = "Tile Individual Specification Flag";
                        retVal.Tag = "tileobject(i).inds";
                        retVal.Description = @"individual Tile flag";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                // Percent open-area values carry no Quantity, so they pass through unit handling
                // unchanged.
                case "tileobject(i).perOpenArea(jj)": {
                        retVal = new DoubleComm();
                        m_variableToComm["tileobject(i).perOpenArea(jj)"] = retVal;
                        retVal.Name = "Tile Percent Open Area";
                        retVal.Tag = "tileobject(i).perOpenArea(jj)";
                        retVal.Description = @"Tile open area percentage";
                        ((DoubleComm)retVal).Default = 0;
                        break;
                    }
                // Tile make and model are strings with empty defaults, unlike the rack make and
                // model, which are integer codes.
                case "tileobject(i).tileMake(jj)": {
                        retVal = new StringComm();
                        m_variableToComm["tileobject(i).tileMake(jj)"] = retVal;
                        retVal.Name = "Tile Make";
                        retVal.Tag = "tileobject(i).tileMake(jj)";
                        retVal.Description = @"Tile Manufacturer";
                        ((StringComm)retVal).Default = "";
                        break;
                    }
                case "tileobject(i).tileModel(jj)": {
                        retVal = new StringComm();
                        m_variableToComm["tileobject(i).tileModel(jj)"] = retVal;
                        retVal.Name = "Tile Model";
                        retVal.Tag = "tileobject(i).tileModel(jj)";
                        retVal.Description = @"Tile Model";
                        ((StringComm)retVal).Default = "";
                        break;
                    }
                case "tileobject(i).flag": {
                        retVal = new BoolComm();
                        m_variableToComm["tileobject(i).flag"] = retVal;
                        retVal.Name = "Tile Existence Flag";
                        retVal.Tag = "tileobject(i).flag";
                        retVal.Description = @"Tile Existence flag";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                // The adaptive-tile items use a separate "(j4)" placeholder.
                case "tileobject(i).AdaptiveTileFlag(j4)": {
                        // AdaptiveTileFlag, RackName and SensorHeight share the "(j4)" suffix. The
                        // rack is referred to by a name string, not by a link to a RackRow object.
                        retVal = new BoolComm();
                        m_variableToComm["tileobject(i).AdaptiveTileFlag(j4)"] = retVal;
                        retVal.Name = "Adaptive Tile Flag";
                        retVal.Tag = "tileobject(i).AdaptiveTileFlag(j4)";
                        retVal.Description = @"Adaptive tile flag Information";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                case "tileobject(i).RackName(j4)": {
                        retVal = new StringComm();
                        m_variableToComm["tileobject(i).RackName(j4)"] = retVal;
                        retVal.Name = "Adptv Tile Rack Row";
                        retVal.Tag = "tileobject(i).RackName(j4)";
                        retVal.Description = @"Rack associated with Adaptive tile";
                        ((StringComm)retVal).Default = "";
                        break;
                    }
                case "tileobject(i).SensorHeight(j4)": {
                        // The sensor height is a Length DoubleComm with zero defaults.
                        retVal = new DoubleComm();
                        m_variableToComm["tileobject(i).SensorHeight(j4)"] = retVal;
                        retVal.Name = "Adptv Tile Sensor Height";
                        retVal.Tag = "tileobject(i).SensorHeight(j4)";
                        retVal.Description = @"Sensor Height on rack";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                // Blocks map to Block. The shape groups cub, cyl, poly.reg and poly.irreg are all
                // generic containers under it.
                case "blockObject(i)": {
                        retVal = new Block();
                        m_variableToComm["blockObject(i)"] = retVal;
                        retVal.Name = "Block Object Module";
                        retVal.Tag = "blockObject(i)";
                        retVal.Description = @"";
                        break;
                    }
                case "blockObject(i).name": {
                        // The block name is a StringComm with an empty Default.
                        retVal = new StringComm();
                        m_variableToComm["blockObject(i).name"] = retVal;
                        retVal.Name = "Block Name";
                        retVal.Tag = "blockObject(i).name";
                        retVal.Description = @"block name";
                        ((StringComm)retVal).Default = "";
                        break;
                    }
                case "blockObject(i).loc": {
                        // loc and new_loc are both integer codes with Default 0 and are kept as
                        // separate holders. Nothing here copies one into the other.
                        retVal = new IntegerComm();
                        m_variableToComm["blockObject(i).loc"] = retVal;
                        retVal.Name = "Block Location";
                        retVal.Tag = "blockObject(i).loc";
                        retVal.Description = @"block location(Room,Plenum,partition)";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "blockObject(i).new_loc": {
                        retVal = new IntegerComm();
                        m_variableToComm["blockObject(i).new_loc"] = retVal;
                        retVal.Name = "new_loc";
                        retVal.Tag = "blockObject(i).new_loc";
                        retVal.Description = @"block new location";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "blockObject(i).visibility": {
                        // Block visibility is a BoolComm with Default false. A second "visible"
                        // flag exists later under a different key.
                        retVal = new BoolComm();
                        m_variableToComm["blockObject(i).visibility"] = retVal;
                        retVal.Name = "Block Visibility";
                        retVal.Tag = "blockObject(i).visibility";
                        retVal.Description = @"block visibility flag";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                case "blockObject(i).type": {
                        // type is an integer code with Default 0. All three shape groups below can
                        // be created whatever its value.
                        retVal = new IntegerComm();
                        m_variableToComm["blockObject(i).type"] = retVal;
                        retVal.Name = "Block Type";
                        retVal.Tag = "blockObject(i).type";
                        retVal.Description = @"block type";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "blockObject(i).cub": {
                        // The rectangular shape group is a generic container whose six Length
                        // values follow as separate calls.
                        retVal = new SimpleContainerComm();
                        m_variableToComm["blockObject(i).cub"] = retVal;
                        retVal.Name = "Rectangular Block Module";
                        retVal.Tag = "blockObject(i).cub";
                        retVal.Description = @"";
                        break;
                    }
                case "blockObject(i).cub.length": {
                        // length, width and height give the box size, and Xdist, Ydist and Zdist
                        // give its start. All six are Length DoubleComms with zero defaults.
                        retVal = new DoubleComm();
                        m_variableToComm["blockObject(i).cub.length"] = retVal;
                        retVal.Name = "Rect Block Length";
                        retVal.Tag = "blockObject(i).cub.length";
                        retVal.Description = @"block length";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "blockObject(i).cub.width": {
                        retVal = new DoubleComm();
                        m_variableToComm["blockObject(i).cub.width"] = retVal;
                        retVal.Name = "Rect Block Width";
                        retVal.Tag = "blockObject(i).cub.width";
                        retVal.Description = @"block width";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "blockObject(i).cub.height": {
                        retVal = new DoubleComm();
                        m_variableToComm["blockObject(i).cub.height"] = retVal;
                        retVal.Name = "Rect Block Height";
                        retVal.Tag = "blockObject(i).cub.height";
                        retVal.Description = @"block height";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "blockObject(i).cub.Xdist": {
                        retVal = new DoubleComm();
                        m_variableToComm["blockObject(i).cub.Xdist"] = retVal;
                        retVal.Name = "Rect Block Start X";
                        retVal.Tag = "blockObject(i).cub.Xdist";
                        retVal.Description = @"block x distance";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "blockObject(i).cub.Ydist": {
                        retVal = new DoubleComm();
                        m_variableToComm["blockObject(i).cub.Ydist"] = retVal;
                        retVal.Name = "Rect Block Start Y";
                        retVal.Tag = "blockObject(i).cub.Ydist";
                        retVal.Description = @"block y distance";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "blockObject(i).cub.Zdist": {
                        retVal = new DoubleComm();
                        m_variableToComm["blockObject(i).cub.Zdist"] = retVal;
                        retVal.Name = "Rect Block Start Z";
                        retVal.Tag = "blockObject(i).cub.Zdist";
                        retVal.Description = @"block z distance";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "blockObject(i).cyl": {
                        // The cylinder group holds an orientation flag, a plane code, a radius, a
                        // height and three centre coordinates, each built by its own call.
                        retVal = new SimpleContainerComm();
                        m_variableToComm["blockObject(i).cyl"] = retVal;
                        retVal.Name = "Cylindrical Block Module";
                        retVal.Tag = "blockObject(i).cyl";
                        retVal.Description = @"";
                        break;
                    }
                case "blockObject(i).cyl.vert": {
                        // vert is a BoolComm with Default false and plane is an IntegerComm code.
                        // Both are stored without interpretation.
                        retVal = new BoolComm();
                        m_variableToComm["blockObject(i).cyl.vert"] = retVal;
                        retVal.Name = "Cylinder Vertical Flag";
                        retVal.Tag = "blockObject(i).cyl.vert";
                        retVal.Description = @"block cylendrical flag";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                case "blockObject(i).cyl.plane": {
                        retVal = new IntegerComm();
                        m_variableToComm["blockObject(i).cyl.plane"] = retVal;
                        retVal.Name = "Cylinder Normal Plane";
                        retVal.Tag = "blockObject(i).cyl.plane";
                        retVal.Description = @"block plane flag";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "blockObject(i).cyl.Rad": {
                        // Radius, height and the centre coordinates use Length with zero defaults.
                        retVal = new DoubleComm();
                        m_variableToComm["blockObject(i).cyl.Rad"] = retVal;
                        retVal.Name = "Cylinder Radius";
                        retVal.Tag = "blockObject(i).cyl.Rad";
                        retVal.Description = @"cylendrical block radius";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "blockObject(i).cyl.height": {
                        retVal = new DoubleComm();
                        m_variableToComm["blockObject(i).cyl.height"] = retVal;
                        retVal.Name = "Cylinder Height";
                        retVal.Tag = "blockObject(i).cyl.height";
                        retVal.Description = @"cylendrical block height";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "blockObject(i).cyl.Xcent": {
                        retVal = new DoubleComm();
                        m_variableToComm["blockObject(i).cyl.Xcent"] = retVal;
                        retVal.Name = "Cylinder X Center Position";
                        retVal.Tag = "blockObject(i).cyl.Xcent";
                        retVal.Description = @"cylendrical block Xcent";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "blockObject(i).cyl.Ycent": {
                        retVal = new DoubleComm();
                        m_variableToComm["blockObject(i).cyl.Ycent"] = retVal;
                        retVal.Name = "Cylinder Y Center Position";
                        retVal.Tag = "blockObject(i).cyl.Ycent";
                        retVal.Description = @"cylendrical block Ycent";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "blockObject(i).cyl.Zcent": {
                        retVal = new DoubleComm();
                        m_variableToComm["blockObject(i).cyl.Zcent"] = retVal;
                        retVal.Name = "Cylinder Z Center Position";
                        retVal.Tag = "blockObject(i).cyl.Zcent";
                        retVal.Description = @"cylendrical block Zcent";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "blockObject(i).poly": {
                        // The polygon group holds a type code and the reg and irreg subgroups,
                        // each created by its own call.
                        retVal = new SimpleContainerComm();
                        m_variableToComm["blockObject(i).poly"] = retVal;
                        retVal.Name = "Polygon Block Module";
                        retVal.Tag = "blockObject(i).poly";
                        retVal.Description = @"Polygon Block Container";
                        break;
                    }
                case "blockObject(i).poly.reg": {
                        // The regular polygon subgroup carries a height, an edge length, a start
                        // point and a vertex count.
                        retVal = new SimpleContainerComm();
                        m_variableToComm["blockObject(i).poly.reg"] = retVal;
                        retVal.Name = "Regular Polygon Module";
                        retVal.Tag = "blockObject(i).poly.reg";
                        retVal.Description = @"Regular Polygon";
                        break;
                    }
                case "blockObject(i).poly.reg.height": {
                        // Height, edge length and the start coordinates use Length with zero
                        // defaults. The start keys mix case as startX, StartY and startz and must
                        // be passed exactly.
                        retVal = new DoubleComm();
                        m_variableToComm["blockObject(i).poly.reg.height"] = retVal;
                        retVal.Name = "Reg Polygon Height";
                        retVal.Tag = "blockObject(i).poly.reg.height";
                        retVal.Description = @"Regular Polygon block height";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "blockObject(i).poly.reg.length": {
                        retVal = new DoubleComm();
                        m_variableToComm["blockObject(i).poly.reg.length"] = retVal;
                        retVal.Name = "Reg Polygon Edge Length";
                        retVal.Tag = "blockObject(i).poly.reg.length";
                        retVal.Description = @"Regular Polygon block length";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "blockObject(i).poly.reg.startX": {
                        retVal = new DoubleComm();
                        m_variableToComm["blockObject(i).poly.reg.startX"] = retVal;
                        retVal.Name = "Reg Polygon Start X";
                        retVal.Tag = "blockObject(i).poly.reg.startX";
                        retVal.Description = @"Regular Polygon block startX";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "blockObject(i).poly.reg.StartY": {
                        retVal = new DoubleComm();
                        m_variableToComm["blockObject(i).poly.reg.StartY"] = retVal;
                        retVal.Name = "Reg Polygon Start Y";
                        retVal.Tag = "blockObject(i).poly.reg.StartY";
                        retVal.Description = @"Regular Polygon block StartY";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "blockObject(i).poly.reg.startz": {
                        retVal = new DoubleComm();
                        m_variableToComm["blockObject(i).poly.reg.startz"] = retVal;
                        retVal.Name = "Reg Polygon Start Z";
                        retVal.Tag = "blockObject(i).poly.reg.startz";
                        retVal.Description = @"Regular Polygon block startz";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                // The vertex count for regular polygons is a DoubleComm with no Quantity, while
                // the irregular count below is an IntegerComm.
                case "blockObject(i).poly.reg.num": {
                        retVal = new DoubleComm();
                        m_variableToComm["blockObject(i).poly.reg.num"] = retVal;
                        retVal.Name = "Reg Polygon Number of Vertices";
                        retVal.Tag = "blockObject(i).poly.reg.num";
                        retVal.Description = @"No of vertices in Regular Polygon block number";
                        ((DoubleComm)retVal).Default = 0;
                        break;
                    }
                case "blockObject(i).poly.type": {
                        // The polygon type is an integer code with Default 0, kept directly under
                        // poly rather than under reg or irreg.
                        retVal = new IntegerComm();
                        m_variableToComm["blockObject(i).poly.type"] = retVal;
                        retVal.Name = "Polygon type";
                        retVal.Tag = "blockObject(i).poly.type";
                        retVal.Description = @"Regular Polygon block type";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "blockObject(i).poly.irreg": {
                        // The irregular subgroup holds a vertex count, a height and the per-vertex
                        // containers.
                        retVal = new SimpleContainerComm();
                        m_variableToComm["blockObject(i).poly.irreg"] = retVal;
                        retVal.Name = "Irregular Polygon Block Module";
                        retVal.Tag = "blockObject(i).poly.irreg";
                        retVal.Description = @"";
                        break;
                    }
                case "blockObject(i).poly.irreg.num": {
                        // The vertex count is not used here to create vertex containers. Each
                        // "vert(t)" container comes from its own call.
                        retVal = new IntegerComm();
                        m_variableToComm["blockObject(i).poly.irreg.num"] = retVal;
                        retVal.Name = "Irreg Polygon Number of Vertices";
                        retVal.Tag = "blockObject(i).poly.irreg.num";
                        retVal.Description = @"No of vertices in Irregular Polygon block";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "blockObject(i).poly.irreg.height": {
                        // The irregular height uses Length with zero defaults.
                        retVal = new DoubleComm();
                        m_variableToComm["blockObject(i).poly.irreg.height"] = retVal;
                        retVal.Name = "Irreg Polygon Height";
                        retVal.Tag = "blockObject(i).poly.irreg.height";
                        retVal.Description = @"Irregular Polygon block height";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                // Irregular vertices add a "(t)" placeholder, and each vertex is a container
                // holding x, y and z.
                case "blockObject(i).poly.irreg.vert(t)": {
                        retVal = new SimpleContainerComm();
                        m_variableToComm["blockObject(i).poly.irreg.vert(t)"] = retVal;
                        retVal.Name = "Irreg Polygon Vertices";
                        retVal.Tag = "blockObject(i).poly.irreg.vert(t)";
                        retVal.Description = @"";
                        break;
                    }
                case "blockObject(i).poly.irreg.vert(t).x": {
                        // x, y and z of a vertex are Length DoubleComms. The caller must pass the
                        // vertex container as parent for them to sit under it.
                        retVal = new DoubleComm();
                        m_variableToComm["blockObject(i).poly.irreg.vert(t).x"] = retVal;
                        retVal.Name = "Irreg Polygon Vertex X Value";
                        retVal.Tag = "blockObject(i).poly.irreg.vert(t).x";
                        retVal.Description = @"Irregular Polygon block vertex x";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "blockObject(i).poly.irreg.vert(t).y": {
                        retVal = new DoubleComm();
                        m_variableToComm["blockObject(i).poly.irreg.vert(t).y"] = retVal;
                        retVal.Name = "Irreg Polygon Vertex Y Value";
                        retVal.Tag = "blockObject(i).poly.irreg.vert(t).y";
                        retVal.Description = @"Irregular Polygon block vertex y";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "blockObject(i).poly.irreg.vert(t).z": {
                        retVal = new DoubleComm();
                        m_variableToComm["blockObject(i).poly.irreg.vert(t).z"] = retVal;
                        retVal.Name = "Irreg Polygon Vertex Z Value";
                        retVal.Tag = "blockObject(i).poly.irreg.vert(t).z";
                        retVal.Description = @"Irregular Polygon block vertex z";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "blockObject(i).heat": {
                        // The block heat load uses Power and its flow rate uses VolumeFlowRate,
                        // both with zero defaults.
                        retVal = new DoubleComm();
                        m_variableToComm["blockObject(i).heat"] = retVal;
                        retVal.Name = "Block (PDU) Heat Load";
                        retVal.Tag = "blockObject(i).heat";
                        retVal.Description = @"Block Heat Load";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Power";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "blockObject(i).flow": {
                        retVal = new DoubleComm();
                        m_variableToComm["blockObject(i).flow"] = retVal;
                        retVal.Name = "Block (PDU) Flowrate";
                        retVal.Tag = "blockObject(i).flow";
                        retVal.Description = @"Block Flowrate";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "VolumeFlowRate";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "blockObject(i).color": {
                        // Traced call: "blockObject(i).color" adds a ColorComm with only Name, Tag
                        // and Description to the Block passed as parent.
                        retVal = new ColorComm();
                        m_variableToComm["blockObject(i).color"] = retVal;
                        retVal.Name = "Block Color";
                        retVal.Tag = "blockObject(i).color";
                        retVal.Description = @"block color";
                        break;
                    }
                case "blockObject(i).visible": {
                        // visible and fill are BoolComms with Default false. visible is separate
                        // from the visibility flag above.
                        retVal = new BoolComm();
                        m_variableToComm["blockObject(i).visible"] = retVal;
                        retVal.Name = "Block Visibility Flag";
                        retVal.Tag = "blockObject(i).visible";
                        retVal.Description = @"block visibility flag";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                case "blockObject(i).fill": {
                        retVal = new BoolComm();
                        m_variableToComm["blockObject(i).fill"] = retVal;
                        retVal.Name = "Block Fill Flag";
                        retVal.Tag = "blockObject(i).fill";
                        retVal.Description = @"block fill flag";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                case "blockObject(i).flag": {
                        // The existence flag closes the block family and, like the others,
                        // defaults to false.
                        retVal = new BoolComm();
                        m_variableToComm["blockObject(i).flag"] = retVal;
                        retVal.Name = "Block Existence Flag";
                        retVal.Tag = "blockObject(i).flag";
                        retVal.Description = @"block existence flag";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                // Both baffle names produce a Baffle instance. Only "tempBaffleObject" has child
                // field cases, which are keyed without an index.
                case "arlBaffleObject": {
                        // The Name says array and the type is Baffle. The same type is created for
                        // "tempBaffleObject" below, so calls with the two names give two distinct
                        // Baffle instances under two map keys.
                        retVal = new Baffle();
                        m_variableToComm["arlBaffleObject"] = retVal;
                        retVal.Name = "Baffle Object Array";
                        retVal.Tag = "arlBaffleObject";
                        retVal.Description = @"Baffle Object Array";
                        break;
                    }
                case "tempBaffleObject": {
                        retVal = new Baffle();
                        m_variableToComm["tempBaffleObject"] = retVal;
                        retVal.Name = "Baffle Object Module";
                        retVal.Tag = "tempBaffleObject";
                        retVal.Description = @"Baffle Object Module";
                        break;
                    }
                case "tempBaffleObject.name": {
                        // The baffle fields are keyed under "tempBaffleObject." only. A name such
                        // as "arlBaffleObject.name" matches nothing and returns null.
                        retVal = new StringComm();
                        m_variableToComm["tempBaffleObject.name"] = retVal;
                        retVal.Name = "Baffle Name";
                        retVal.Tag = "tempBaffleObject.name";
                        retVal.Description = @"Baffle name";
                        ((StringComm)retVal).Default = "";
                        break;
                    }
                case "tempBaffleObject.loc": {
                        // loc and plane are integer codes with Default 0.
                        retVal = new IntegerComm();
                        m_variableToComm["tempBaffleObject.loc"] = retVal;
                        retVal.Name = "Baffle Location";
                        retVal.Tag = "tempBaffleObject.loc";
                        retVal.Description = @"Baffle location(In room,plenum)";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "tempBaffleObject.plane": {
                        retVal = new IntegerComm();
                        m_variableToComm["tempBaffleObject.plane"] = retVal;
                        retVal.Name = "Baffle Plane";
                        retVal.Tag = "tempBaffleObject.plane";
                        retVal.Description = @"Baffle plane(x-y,x-z,z-y)";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "tempBaffleObject.Sx": {
                        // The start and end coordinates Sx, Ex, Sy, Ey, Sz and Ez are six Length
                        // DoubleComms with zero defaults, each made by its own call.
                        retVal = new DoubleComm();
                        m_variableToComm["tempBaffleObject.Sx"] = retVal;
                        retVal.Name = "Baffle Start X";
                        retVal.Tag = "tempBaffleObject.Sx";
                        retVal.Description = @"Baffle start x";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "tempBaffleObject.Ex": {
                        retVal = new DoubleComm();
                        m_variableToComm["tempBaffleObject.Ex"] = retVal;
                        retVal.Name = "Baffle End X";
                        retVal.Tag = "tempBaffleObject.Ex";
                        retVal.Description = @"Baffle end x";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "tempBaffleObject.Sy": {
                        retVal = new DoubleComm();
                        m_variableToComm["tempBaffleObject.Sy"] = retVal;
                        retVal.Name = "Baffle Start Y";
                        retVal.Tag = "tempBaffleObject.Sy";
                        retVal.Description = @"Baffle start y";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "tempBaffleObject.Ey": {
                        retVal = new DoubleComm();
                        m_variableToComm["tempBaffleObject.Ey"] = retVal;
                        retVal.Name = "Baffle End Y";
                        retVal.Tag = "tempBaffleObject.Ey";
                        retVal.Description = @"Baffle end y";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "tempBaffleObject.Sz": {
                        retVal = new DoubleComm();
                        m_variableToComm["tempBaffleObject.Sz"] = retVal;
                        retVal.Name = "Baffle Start Z";
                        retVal.Tag = "tempBaffleObject.Sz";
                        retVal.Description = @"Baffle start z";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "tempBaffleObject.Ez": {
                        retVal = new DoubleComm();
                        m_variableToComm["tempBaffleObject.Ez"] = retVal;
                        retVal.Name = "Baffle End Z";
                        retVal.Tag = "tempBaffleObject.Ez";
                        retVal.Description = @"Baffle end z";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "tempBaffleObject.allowFlow": {
                        // allowFlow is a BoolComm with Default false. percentOpenArea below is a
                        // separate DoubleComm with no Quantity.
                        retVal = new BoolComm();
                        m_variableToComm["tempBaffleObject.allowFlow"] = retVal;
                        retVal.Name = "Baffle Allow Flow Flag";
                        retVal.Tag = "tempBaffleObject.allowFlow";
                        retVal.Description = @"Baffle allow flow flag";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                case "tempBaffleObject.percentOpenArea": {
                        retVal = new DoubleComm();
                        m_variableToComm["tempBaffleObject.percentOpenArea"] = retVal;
                        retVal.Name = "Baffle Percent Open Area";
                        retVal.Tag = "tempBaffleObject.percentOpenArea";
                        retVal.Description = @"Baffle open area percentage";
                        ((DoubleComm)retVal).Default = 0;
                        break;
                    }
                case "tempBaffleObject.Fill": {
                        // Fill, color, Visible and flag follow, and only color gets no Default
                        // assignment.
                        retVal = new BoolComm();
                        m_variableToComm["tempBaffleObject.Fill"] = retVal;
                        retVal.Name = "Baffle Fill";
                        retVal.Tag = "tempBaffleObject.Fill";
                        retVal.Description = @"Baffle fill flag";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                case "tempBaffleObject.color": {
                        retVal = new ColorComm();
                        m_variableToComm["tempBaffleObject.color"] = retVal;
                        retVal.Name = "Baffle Color";
                        retVal.Tag = "tempBaffleObject.color";
                        retVal.Description = @"Baffle color";
                        break;
                    }
                case "tempBaffleObject.Visible": {
                        retVal = new BoolComm();
                        m_variableToComm["tempBaffleObject.Visible"] = retVal;
                        retVal.Name = "Baffle Visibility Flag";
                        retVal.Tag = "tempBaffleObject.Visible";
                        retVal.Description = @"Baffle visibility flag";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                case "tempBaffleObject.flag": {
                        retVal = new BoolComm();
                        m_variableToComm["tempBaffleObject.flag"] = retVal;
                        retVal.Name = "Baffle Existence Flag";
                        retVal.Tag = "tempBaffleObject.flag";
                        retVal.Description = @"Baffle existence flag";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                // Two visibility flags exist for baffles under different legacy keys. Both are
                // kept, and the second has "(2)" in its display name to tell them apart.
                case "tempBaffleObject.visibility": {
                        retVal = new BoolComm();
                        m_variableToComm["tempBaffleObject.visibility"] = retVal;
                        retVal.Name = "Baffle Visibility Flag (2)";
                        retVal.Tag = "tempBaffleObject.visibility";
                        retVal.Description = @"Baffle visibility flag";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                // Cable cutouts map to Cutout, and their fields use the "cableObject(i)." prefix.
                case "cableObject(i)": {
                        retVal = new Cutout();
                        m_variableToComm["cableObject(i)"] = retVal;
                        retVal.Name = "Cable Cutout Object Module";
                        retVal.Tag = "cableObject(i)";
                        retVal.Description = @"";
                        break;
                    }
                case "cableObject(i).visibility": {
                        // The cutout visibility flag defaults to false and has an empty
                        // Description.
                        retVal = new BoolComm();
                        m_variableToComm["cableObject(i).visibility"] = retVal;
                        retVal.Name = "Cable Cutout Visibility Flag";
                        retVal.Tag = "cableObject(i).visibility";
                        retVal.Description = @"";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                case "cableObject(i).name": {
                        // The cutout name is a StringComm with an empty Default.
                        retVal = new StringComm();
                        m_variableToComm["cableObject(i).name"] = retVal;
                        retVal.Name = "Cable Cutout Name";
                        retVal.Tag = "cableObject(i).name";
                        retVal.Description = @"cable name";
                        ((StringComm)retVal).Default = "";
                        break;
                    }
                case "cableObject(i).x": {
                        // x and z give the cutout start, and len and wid give its size. All four
                        // are Length DoubleComms with zero defaults.
                        retVal = new DoubleComm();
                        m_variableToComm["cableObject(i).x"] = retVal;
                        retVal.Name = "Cable Cutout Start X";
                        retVal.Tag = "cableObject(i).x";
                        retVal.Description = @"cable x distance";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "cableObject(i).z": {
                        retVal = new DoubleComm();
                        m_variableToComm["cableObject(i).z"] = retVal;
                        retVal.Name = "Cable Cutout Start Z";
                        retVal.Tag = "cableObject(i).z";
                        retVal.Description = @"cable z distance";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "cableObject(i).len": {
                        retVal = new DoubleComm();
                        m_variableToComm["cableObject(i).len"] = retVal;
                        retVal.Name = "Cable Cutout Length";
                        retVal.Tag = "cableObject(i).len";
                        retVal.Description = @"cable length";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "cableObject(i).wid": {
                        retVal = new DoubleComm();
                        m_variableToComm["cableObject(i).wid"] = retVal;
                        retVal.Name = "Cable Cutout Width";
                        retVal.Tag = "cableObject(i).wid";
                        retVal.Description = @"cable width";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "cableObject(i).open": {
                        // The open area is a plain DoubleComm with Default 0 and no Quantity, like
                        // the other percent open area values in this method.
                        retVal = new DoubleComm();
                        m_variableToComm["cableObject(i).open"] = retVal;
                        retVal.Name = "Cable Cutout Percent Open Area";
                        retVal.Tag = "cableObject(i).open";
                        retVal.Description = @"cable open area";
                        ((DoubleComm)retVal).Default = 0;
                        break;
                    }
                case "cableObject(i).clr": {
                        // The colour key here is "clr", not "color" as in the other families, and
                        // only "cableObject(i).clr" matches.
                        retVal = new ColorComm();
                        m_variableToComm["cableObject(i).clr"] = retVal;
                        retVal.Name = "Cable Cutout Color";
                        retVal.Tag = "cableObject(i).clr";
                        retVal.Description = @"cable color";
                        break;
                    }
                case "cableObject(i).flag": {
                        // The existence flag defaults to false.
                        retVal = new BoolComm();
                        m_variableToComm["cableObject(i).flag"] = retVal;
                        retVal.Name = "Cable Cutout Existence Flag";
                        retVal.Tag = "cableObject(i).flag";
                        retVal.Description = @"cable existence flag";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                // Ceiling grills map to Grill. Both flag and flag2 are carried over as separate
                // booleans.
                case "grilobject(i)": {
                        retVal = new Grill();
                        m_variableToComm["grilobject(i)"] = retVal;
                        retVal.Name = "Ceiling Grill Object Module";
                        retVal.Tag = "grilobject(i)";
                        retVal.Description = @"";
                        break;
                    }
                case "grilobject(i).visibility": {
                        // Grill visibility is a BoolComm with Default false.
                        retVal = new BoolComm();
                        m_variableToComm["grilobject(i).visibility"] = retVal;
                        retVal.Name = "Grill Visibility Flag";
                        retVal.Tag = "grilobject(i).visibility";
                        retVal.Description = @"grill visibility flag";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                case "grilobject(i).name": {
                        // The grill name is a StringComm with an empty Default.
                        retVal = new StringComm();
                        m_variableToComm["grilobject(i).name"] = retVal;
                        retVal.Name = "Grill Name";
                        retVal.Tag = "grilobject(i).name";
                        retVal.Description = @"grill name";
                        ((StringComm)retVal).Default = "";
                        break;
                    }
                case "grilobject(i).xdist": {
                        // xdist, zdist, len and wid are Length DoubleComms with zero defaults, the
                        // same layout as the cable cutout fields.
                        retVal = new DoubleComm();
                        m_variableToComm["grilobject(i).xdist"] = retVal;
                        retVal.Name = "Grill X Start Position";
                        retVal.Tag = "grilobject(i).xdist";
                        retVal.Description = @"grill x distance";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "grilobject(i).zdist": {
                        retVal = new DoubleComm();
                        m_variableToComm["grilobject(i).zdist"] = retVal;
                        retVal.Name = "Grill Z Start Position";
                        retVal.Tag = "grilobject(i).zdist";
                        retVal.Description = @"grill z distance";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "grilobject(i).len": {
                        retVal = new DoubleComm();
                        m_variableToComm["grilobject(i).len"] = retVal;
                        retVal.Name = "Grill Length";
                        retVal.Tag = "grilobject(i).len";
                        retVal.Description = @"grill length";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "grilobject(i).wid": {
                        retVal = new DoubleComm();
                        m_variableToComm["grilobject(i).wid"] = retVal;
                        retVal.Name = "Grill Width";
                        retVal.Tag = "grilobject(i).wid";
                        retVal.Description = @"grill width";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "grilobject(i).perOpenArea": {
                        // The grill open area is a plain DoubleComm with Default 0 and no
                        // Quantity.
                        retVal = new DoubleComm();
                        m_variableToComm["grilobject(i).perOpenArea"] = retVal;
                        retVal.Name = "Grill Percent Open Area";
                        retVal.Tag = "grilobject(i).perOpenArea";
                        retVal.Description = @"grill open area percentage";
                        ((DoubleComm)retVal).Default = 0;
                        break;
                    }
                case "grilobject(i).color": {
                        // Traced call: "grilobject(i).color" adds a ColorComm to the Grill passed
                        // as parent, with only its three text fields set.
                        retVal = new ColorComm();
                        m_variableToComm["grilobject(i).color"] = retVal;
                        retVal.Name = "Grill Color";
                        retVal.Tag = "grilobject(i).color";
                        retVal.Description = @"grill color";
                        break;
                    }
                case "grilobject(i).flag": {
                        // flag and flag2 are separate BoolComms with Default false. flag2 is told
                        // apart by the "(2)" in its display name.
                        retVal = new BoolComm();
                        m_variableToComm["grilobject(i).flag"] = retVal;
                        retVal.Name = "Grill Existence Flag";
                        retVal.Tag = "grilobject(i).flag";
                        retVal.Description = @"grill existence flag";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                case "grilobject(i).flag2": {
                        retVal = new BoolComm();
                        m_variableToComm["grilobject(i).flag2"] = retVal;
                        retVal.Name = "Grill Existence Flag (2)";
                        retVal.Tag = "grilobject(i).flag2";
                        retVal.Description = @"grill flag";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                // Supplemental coolers map to SupplementalCooler. The XDV, XDO and Diff subgroups
                // are generic containers.
                case "SupCoolobject(i)": {
                        retVal = new SupplementalCooler();
                        m_variableToComm["SupCoolobject(i)"] = retVal;
                        retVal.Name = "Supplemental Cooling Object Module";
                        retVal.Tag = "SupCoolobject(i)";
                        retVal.Description = @"SupCool Object Container";
                        break;
                    }
                case "SupCoolobject(i).name": {
                        // The supplemental cooler name is a StringComm with an empty Default.
                        retVal = new StringComm();
                        m_variableToComm["SupCoolobject(i).name"] = retVal;
                        retVal.Name = "SupCool Name";
                        retVal.Tag = "SupCoolobject(i).name";
                        retVal.Description = @"SupCool name";
                        ((StringComm)retVal).Default = "";
                        break;
                    }
                case "SupCoolobject(i).num": {
                        // num, make, model and align are integer codes with Default 0. num does
                        // not create any per-unit entries here.
                        retVal = new IntegerComm();
                        m_variableToComm["SupCoolobject(i).num"] = retVal;
                        retVal.Name = "Number of SupCool Units in Row";
                        retVal.Tag = "SupCoolobject(i).num";
                        retVal.Description = @"number of SupCool";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "SupCoolobject(i).make": {
                        retVal = new IntegerComm();
                        m_variableToComm["SupCoolobject(i).make"] = retVal;
                        retVal.Name = "SupCool Make";
                        retVal.Tag = "SupCoolobject(i).make";
                        retVal.Description = @"SupCool manufacturer";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "SupCoolobject(i).model": {
                        retVal = new IntegerComm();
                        m_variableToComm["SupCoolobject(i).model"] = retVal;
                        retVal.Name = "SupCool Model";
                        retVal.Tag = "SupCoolobject(i).model";
                        retVal.Description = @"SupCool Model";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "SupCoolobject(i).align": {
                        retVal = new IntegerComm();
                        m_variableToComm["SupCoolobject(i).align"] = retVal;
                        retVal.Name = "SupCool Alignment Direction";
                        retVal.Tag = "SupCoolobject(i).align";
                        retVal.Description = @"SupCool alignment";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "SupCoolobject(i).XDV": {
                        // The XDV group holds three Length start coordinates and a stacked flag,
                        // each built by its own call.
                        retVal = new SimpleContainerComm();
                        m_variableToComm["SupCoolobject(i).XDV"] = retVal;
                        retVal.Name = "XDV Module";
                        retVal.Tag = "SupCoolobject(i).XDV";
                        retVal.Description = @"XDV Container";
                        break;
                    }
                case "SupCoolobject(i).XDV.sx": {
                        // sx, sy and sz are Length DoubleComms with zero defaults.
                        retVal = new DoubleComm();
                        m_variableToComm["SupCoolobject(i).XDV.sx"] = retVal;
                        retVal.Name = "XDV Start X";
                        retVal.Tag = "SupCoolobject(i).XDV.sx";
                        retVal.Description = @"SupCool XDV Start x";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "SupCoolobject(i).XDV.sy": {
                        retVal = new DoubleComm();
                        m_variableToComm["SupCoolobject(i).XDV.sy"] = retVal;
                        retVal.Name = "XDV Start Y";
                        retVal.Tag = "SupCoolobject(i).XDV.sy";
                        retVal.Description = @"SupCool XDV Start y";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "SupCoolobject(i).XDV.sz": {
                        retVal = new DoubleComm();
                        m_variableToComm["SupCoolobject(i).XDV.sz"] = retVal;
                        retVal.Name = "XDV Start Z";
                        retVal.Tag = "SupCoolobject(i).XDV.sz";
                        retVal.Description = @"SupCool XDV Start z";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "SupCoolobject(i).XDV.stacked": {
                        // stacked is a BoolComm with Default false.
                        retVal = new BoolComm();
                        m_variableToComm["SupCoolobject(i).XDV.stacked"] = retVal;
                        retVal.Name = "XDV Stacked Flag";
                        retVal.Tag = "SupCoolobject(i).XDV.stacked";
                        retVal.Description = @"SupCool XDV stack flag";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                case "SupCoolobject(i).XDO": {
                        // The XDO group holds start coordinates and a frequency. Its z case comes
                        // before its y case in the switch, which has no effect because matching is
                        // by key.
                        retVal = new SimpleContainerComm();
                        m_variableToComm["SupCoolobject(i).XDO"] = retVal;
                        retVal.Name = "XDO Module";
                        retVal.Tag = "SupCoolobject(i).XDO";
                        retVal.Description = @"XDO Container";
                        break;
                    }
                case "SupCoolobject(i).XDO.sx": {
                        retVal = new DoubleComm();
                        m_variableToComm["SupCoolobject(i).XDO.sx"] = retVal;
                        retVal.Name = "XDO Start X";
                        retVal.Tag = "SupCoolobject(i).XDO.sx";
                        retVal.Description = @"SupCool XDO Start x";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "SupCoolobject(i).XDO.sz": {
                        retVal = new DoubleComm();
                        m_variableToComm["SupCoolobject(i).XDO.sz"] = retVal;
                        retVal.Name = "XDO Start Z";
                        retVal.Tag = "SupCoolobject(i).XDO.sz";
                        retVal.Description = @"SupCool XDO Start z";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "SupCoolobject(i).XDO.sy": {
                        retVal = new DoubleComm();
                        m_variableToComm["SupCoolobject(i).XDO.sy"] = retVal;
                        retVal.Name = "XDO Start Y";
                        retVal.Tag = "SupCoolobject(i).XDO.sy";
                        retVal.Description = @"SupCool XDO Start y";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "SupCoolobject(i).XDO.freq": {
                        // freq is an IntegerComm with Default 0. The per-unit freq(jjj) later in
                        // the family has a different key and is a different object.
                        retVal = new IntegerComm();
                        m_variableToComm["SupCoolobject(i).XDO.freq"] = retVal;
                        retVal.Name = "XDO Frequency";
                        retVal.Tag = "SupCoolobject(i).XDO.freq";
                        retVal.Description = @"SupCool XDO Frequency";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "SupCoolobject(i).Diff": {
                        // The diffuser group holds a start point and a length, width and height,
                        // all Length values.
                        retVal = new SimpleContainerComm();
                        m_variableToComm["SupCoolobject(i).Diff"] = retVal;
                        retVal.Name = "SupCool Diffuser Module";
                        retVal.Tag = "SupCoolobject(i).Diff";
                        retVal.Description = @"Diff Container";
                        break;
                    }
                case "SupCoolobject(i).Diff.sx": {
                        // The diffuser start and size values use Length with zero defaults.
                        retVal = new DoubleComm();
                        m_variableToComm["SupCoolobject(i).Diff.sx"] = retVal;
                        retVal.Name = "SupCool Diffuser Start X";
                        retVal.Tag = "SupCoolobject(i).Diff.sx";
                        retVal.Description = @"SupCool Diff Start x";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "SupCoolobject(i).Diff.sz": {
                        retVal = new DoubleComm();
                        m_variableToComm["SupCoolobject(i).Diff.sz"] = retVal;
                        retVal.Name = "SupCool Diffuser Start Z";
                        retVal.Tag = "SupCoolobject(i).Diff.sz";
                        retVal.Description = @"SupCool Diff Start z";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "SupCoolobject(i).Diff.sy": {
                        retVal = new DoubleComm();
                        m_variableToComm["SupCoolobject(i).Diff.sy"] = retVal;
                        retVal.Name = "SupCoolDiffuser Start Y";
                        retVal.Tag = "SupCoolobject(i).Diff.sy";
                        retVal.Description = @"SupCool Diff Start y";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "SupCoolobject(i).Diff.len": {
                        retVal = new DoubleComm();
                        m_variableToComm["SupCoolobject(i).Diff.len"] = retVal;
                        retVal.Name = "SupCool Diffuser Length";
                        retVal.Tag = "SupCoolobject(i).Diff.len";
                        retVal.Description = @"SupCool Diff length";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "SupCoolobject(i).Diff.wid": {
                        retVal = new DoubleComm();
                        m_variableToComm["SupCoolobject(i).Diff.wid"] = retVal;
                        retVal.Name = "SupCool Diffuser Width";
                        retVal.Tag = "SupCoolobject(i).Diff.wid";
                        retVal.Description = @"SupCool Diff width";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "SupCoolobject(i).Diff.hgh": {
                        retVal = new DoubleComm();
                        m_variableToComm["SupCoolobject(i).Diff.hgh"] = retVal;
                        retVal.Name = "SupCool Diffuser Height";
                        retVal.Tag = "SupCoolobject(i).Diff.hgh";
                        retVal.Description = @"SupCool Diff height";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "SupCoolobject(i).color": {
                        // Traced call: "SupCoolobject(i).color" adds a ColorComm with only its
                        // three text fields to the SupplementalCooler passed as parent.
                        retVal = new ColorComm();
                        m_variableToComm["SupCoolobject(i).color"] = retVal;
                        retVal.Name = "SupCool Color";
                        retVal.Tag = "SupCoolobject(i).color";
                        retVal.Description = @"SupCool color";
                        break;
                    }
                case "SupCoolobject(i).flowdir": {
                        // flowdir and coolSpec are integer codes and inds is a BoolComm, with
                        // Default 0 or false respectively.
                        retVal = new IntegerComm();
                        m_variableToComm["SupCoolobject(i).flowdir"] = retVal;
                        retVal.Name = "SupCool Flow Direction";
                        retVal.Tag = "SupCoolobject(i).flowdir";
                        retVal.Description = @"SupCool Flow direction";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "SupCoolobject(i).inds": {
                        retVal = new BoolComm();
                        m_variableToComm["SupCoolobject(i).inds"] = retVal;
                        retVal.Name = "SupCool Individual Specification Flag";
                        retVal.Tag = "SupCoolobject(i).inds";
                        retVal.Description = @"SupCool individual flag";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                case "SupCoolobject(i).coolSpec": {
                        retVal = new IntegerComm();
                        m_variableToComm["SupCoolobject(i).coolSpec"] = retVal;
                        retVal.Name = "SupCool Cooling Specification Method";
                        retVal.Tag = "SupCoolobject(i).coolSpec";
                        retVal.Description = @"SupCool Cooling specification flag";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                // Per-unit entries use the "(jjj)" placeholder.
                case "SupCoolobject(i).status(jjj)": {
                        // status and fanstatus are BoolComms with Default false, one holder per
                        // "(jjj)" call.
                        retVal = new BoolComm();
                        m_variableToComm["SupCoolobject(i).status(jjj)"] = retVal;
                        retVal.Name = "SupCool Status Flag";
                        retVal.Tag = "SupCoolobject(i).status(jjj)";
                        retVal.Description = @"SupCool status";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                case "SupCoolobject(i).fanstatus(jjj)": {
                        retVal = new BoolComm();
                        m_variableToComm["SupCoolobject(i).fanstatus(jjj)"] = retVal;
                        retVal.Name = "SupCool Fan Status Flag";
                        retVal.Tag = "SupCoolobject(i).fanstatus(jjj)";
                        retVal.Description = @"SupCool fan status";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                case "SupCoolobject(i).flowRate(jjj)": {
                        // The flow rate uses VolumeFlowRate with zero defaults, and its unit code
                        // is the next case. The two are separate holders.
                        retVal = new DoubleComm();
                        m_variableToComm["SupCoolobject(i).flowRate(jjj)"] = retVal;
                        retVal.Name = "SupCool Flowrate";
                        retVal.Tag = "SupCoolobject(i).flowRate(jjj)";
                        retVal.Description = @"SupCool flowrate";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "VolumeFlowRate";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "SupCoolobject(i).flowRateUnit(jjj)": {
                        retVal = new IntegerComm();
                        m_variableToComm["SupCoolobject(i).flowRateUnit(jjj)"] = retVal;
                        retVal.Name = "SupCool Flowrate Units";
                        retVal.Tag = "SupCoolobject(i).flowRateUnit(jjj)";
                        retVal.Description = @"SupCool flowrate unit";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "SupCoolobject(i).fan(jjj)": {
                        // fan and freq are IntegerComms with Default 0.
                        retVal = new IntegerComm();
                        m_variableToComm["SupCoolobject(i).fan(jjj)"] = retVal;
                        retVal.Name = "SupCool Number of Fans";
                        retVal.Tag = "SupCoolobject(i).fan(jjj)";
                        retVal.Description = @"SupCool Fan No";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "SupCoolobject(i).freq(jjj)": {
                        retVal = new IntegerComm();
                        m_variableToComm["SupCoolobject(i).freq(jjj)"] = retVal;
                        retVal.Name = "SupCool Frequency";
                        retVal.Tag = "SupCoolobject(i).freq(jjj)";
                        retVal.Description = @"SupCool frequency";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "SupCoolobject(i).coolCap(jjj)": {
                        // The per-unit cooling capacity uses Power with zero defaults, while the
                        // curve's data4 uses CoolingCapacity. The two are different quantity
                        // strings.
                        retVal = new DoubleComm();
                        m_variableToComm["SupCoolobject(i).coolCap(jjj)"] = retVal;
                        retVal.Name = "SupCool Cooling Capacity";
                        retVal.Tag = "SupCoolobject(i).coolCap(jjj)";
                        retVal.Description = @"SupCool cooling capacity";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Power";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "SupCoolobject(i).coolCapUnit(jjj)": {
                        retVal = new IntegerComm();
                        m_variableToComm["SupCoolobject(i).coolCapUnit(jjj)"] = retVal;
                        retVal.Name = "SupCool Cooling Capacity Units";
                        retVal.Tag = "SupCoolobject(i).coolCapUnit(jjj)";
                        retVal.Description = @"SupCool cooling capacity unit";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "SupCoolobject(i).tempDrop(jjj)": {
                        // The temperature drop uses Temperature with zero defaults and is followed
                        // by its own unit code.
                        retVal = new DoubleComm();
                        m_variableToComm["SupCoolobject(i).tempDrop(jjj)"] = retVal;
                        retVal.Name = "SupCool Temperature Drop";
                        retVal.Tag = "SupCoolobject(i).tempDrop(jjj)";
                        retVal.Description = @"SupCool temperature drop";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Temperature";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "SupCoolobject(i).tempDropUnit(jjj)": {
                        retVal = new IntegerComm();
                        m_variableToComm["SupCoolobject(i).tempDropUnit(jjj)"] = retVal;
                        retVal.Name = "SupCool Temperature Drop Units";
                        retVal.Tag = "SupCoolobject(i).tempDropUnit(jjj)";
                        retVal.Description = @"SupCool temperature drop unit";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                // The group key is spelled "pcurve", while the data1 to data5 keys use "pCurve".
                // Each must be passed with its own spelling.
                case "SupCoolobject(i).pcurve": {
                        retVal = new SimpleContainerComm();
                        m_variableToComm["SupCoolobject(i).pcurve"] = retVal;
                        retVal.Name = "SupCool Performance Curve Module";
                        retVal.Tag = "SupCoolobject(i).pcurve";
                        retVal.Description = @"SupCool Performance Curve Module";
                        break;
                    }
                case "SupCoolobject(i).pcurve.flowRate": {
                        // The curve flow rate uses VolumeFlowRate with the full set of zero
                        // defaults.
                        retVal = new DoubleComm();
                        m_variableToComm["SupCoolobject(i).pcurve.flowRate"] = retVal;
                        retVal.Name = "SupCool Performance Curve Flowrate";
                        retVal.Tag = "SupCoolobject(i).pcurve.flowRate";
                        retVal.Description = @"SupCool Performance Curve flowrate";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "VolumeFlowRate";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "SupCoolobject(i).pcurve.method": {
                        // method and num are IntegerComms with Default 0, keyed under the
                        // lower-case "pcurve" spelling.
                        retVal = new IntegerComm();
                        m_variableToComm["SupCoolobject(i).pcurve.method"] = retVal;
                        retVal.Name = "SupCool Performance Curve Method";
                        retVal.Tag = "SupCoolobject(i).pcurve.method";
                        retVal.Description = @"SupCool Performance Curve Method";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "SupCoolobject(i).pcurve.num": {
                        retVal = new IntegerComm();
                        m_variableToComm["SupCoolobject(i).pcurve.num"] = retVal;
                        retVal.Name = "Number of Performance Curve";
                        retVal.Tag = "SupCoolobject(i).pcurve.num";
                        retVal.Description = @"Number of Performance Curve";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "SupCoolobject(i).pcurve.tstat": {
                        // tstat here also sets PreferredUnits, which the CRAC curve's tstat case
                        // does not. The Quantity is Temperature in both.
                        retVal = new DoubleComm();
                        m_variableToComm["SupCoolobject(i).pcurve.tstat"] = retVal;
                        retVal.Name = "SupCool Performance Curve Thermostat Setting";
                        retVal.Tag = "SupCoolobject(i).pcurve.tstat";
                        retVal.Description = @"supcool Performance Curve thermostat setting";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Temperature";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "SupCoolobject(i).pCurve.data1(dts)": {
                        // data1 to data5 here take the same types, quantities and defaults as the
                        // CRAC curve items and reuse the same display names, so only the Tag tells
                        // them apart.
                        retVal = new DoubleComm();
                        m_variableToComm["SupCoolobject(i).pCurve.data1(dts)"] = retVal;
                        retVal.Name = "PCurve Data1 Item";
                        retVal.Tag = "SupCoolobject(i).pCurve.data1(dts)";
                        retVal.Description = @"Performance Curve Data";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Temperature";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "SupCoolobject(i).pCurve.data2(dts)": {
                        retVal = new DoubleComm();
                        m_variableToComm["SupCoolobject(i).pCurve.data2(dts)"] = retVal;
                        retVal.Name = "PCurve Data2 Item";
                        retVal.Tag = "SupCoolobject(i).pCurve.data2(dts)";
                        retVal.Description = @"Performance Curve Data-this depends on pcurve.method for units and quantity type";
                        ((DoubleComm)retVal).Default = 0;
                        break;
                    }
                case "SupCoolobject(i).pCurve.data3(dts)": {
                        retVal = new DoubleComm();
                        m_variableToComm["SupCoolobject(i).pCurve.data3(dts)"] = retVal;
                        retVal.Name = "PCurve Data3 Item";
                        retVal.Tag = "SupCoolobject(i).pCurve.data3(dts)";
                        retVal.Description = @"Performance Curve Data";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Temperature";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "SupCoolobject(i).pCurve.data4(dts)": {
                        retVal = new DoubleComm();
                        m_variableToComm["SupCoolobject(i).pCurve.data4(dts)"] = retVal;
                        retVal.Name = "PCurve Data4 Item";
                        retVal.Tag = "SupCoolobject(i).pCurve.data4(dts)";
                        retVal.Description = @"Performance Curve Data";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "CoolingCapacity";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "SupCoolobject(i).pCurve.data5(dts)": {
                        retVal = new DoubleComm();
                        m_variableToComm["SupCoolobject(i).pCurve.data5(dts)"] = retVal;
                        retVal.Name = "PCurve Data5 Item";
                        retVal.Tag = "SupCoolobject(i).pCurve.data5(dts)";
                        retVal.Description = @"Performance Curve Data";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "RelativeTemperature";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "SupCoolobject(i).pcurve.atu(dts)": {
                        // atu, hru, stu and tdu are keyed under "pcurve" in lower case and, unlike
                        // the CRAC versions, have empty Descriptions.
                        retVal = new IntegerComm();
                        m_variableToComm["SupCoolobject(i).pcurve.atu(dts)"] = retVal;
                        retVal.Name = "atu";
                        retVal.Tag = "SupCoolobject(i).pcurve.atu(dts)";
                        retVal.Description = @"";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "SupCoolobject(i).pcurve.hru(dts)": {
                        retVal = new IntegerComm();
                        m_variableToComm["SupCoolobject(i).pcurve.hru(dts)"] = retVal;
                        retVal.Name = "hru";
                        retVal.Tag = "SupCoolobject(i).pcurve.hru(dts)";
                        retVal.Description = @"";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "SupCoolobject(i).pcurve.stu(dts)": {
                        retVal = new IntegerComm();
                        m_variableToComm["SupCoolobject(i).pcurve.stu(dts)"] = retVal;
                        retVal.Name = "stu";
                        retVal.Tag = "SupCoolobject(i).pcurve.stu(dts)";
                        retVal.Description = @"";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "SupCoolobject(i).pcurve.tdu(dts)": {
                        retVal = new IntegerComm();
                        m_variableToComm["SupCoolobject(i).pcurve.tdu(dts)"] = retVal;
                        retVal.Name = "tdu";
                        retVal.Tag = "SupCoolobject(i).pcurve.tdu(dts)";
                        retVal.Description = @"";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "SupCoolobject(i).supTemp(jjj)": {
                        // The supply temperature uses Temperature with zero defaults and is
                        // followed by its own unit code.
                        retVal = new DoubleComm();
                        m_variableToComm["SupCoolobject(i).supTemp(jjj)"] = retVal;
                        retVal.Name = "Supcool Supply Temperature";
                        retVal.Tag = "SupCoolobject(i).supTemp(jjj)";
                        retVal.Description = @"supcool supply temperature";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Temperature";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "SupCoolobject(i).supTempUnit(jjj)": {
                        retVal = new IntegerComm();
                        m_variableToComm["SupCoolobject(i).supTempUnit(jjj)"] = retVal;
                        retVal.Name = "Supcool Supply Temperature Units";
                        retVal.Tag = "SupCoolobject(i).supTempUnit(jjj)";
                        retVal.Description = @"supcool supply temperature unit";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "SupCoolobject(i).flag": {
                        // flag and visibility close the family. Both are BoolComms with Default
                        // false.
                        retVal = new BoolComm();
                        m_variableToComm["SupCoolobject(i).flag"] = retVal;
                        retVal.Name = "SupCool Existence Flag";
                        retVal.Tag = "SupCoolobject(i).flag";
                        retVal.Description = @"supcool existence flag";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                case "SupCoolobject(i).visibility": {
                        retVal = new BoolComm();
                        m_variableToComm["SupCoolobject(i).visibility"] = retVal;
                        retVal.Name = "SupCool Visibility Flag";
                        retVal.Tag = "SupCoolobject(i).visibility";
                        retVal.Description = @"supcool visibility flag";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                case "DensityModule": {
                        // The density module holds a method flag, a density value and a height,
                        // each built by its own call with this group as parent.
                        retVal = new SimpleContainerComm();
                        m_variableToComm["DensityModule"] = retVal;
                        retVal.Name = "Density Module";
                        retVal.Tag = "DensityModule";
                        retVal.Description = @"";
                        break;
                    }
                // The density method is stored as a boolean rather than an integer code.
                case "DensityModule.method": {
                        retVal = new BoolComm();
                        m_variableToComm["DensityModule.method"] = retVal;
                        retVal.Name = "Density Specification Method";
                        retVal.Tag = "DensityModule.method";
                        retVal.Description = @"density method";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                case "DensityModule.density": {
                        // density is the only case in this method with the Density quantity, and
                        // it takes the full set of zero defaults.
                        retVal = new DoubleComm();
                        m_variableToComm["DensityModule.density"] = retVal;
                        retVal.Name = "Density";
                        retVal.Tag = "DensityModule.density";
                        retVal.Description = @"density";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Density";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                // The altitude is typed as Length, so it converts along with the room dimensions.
                case "DensityModule.height": {
                        retVal = new DoubleComm();
                        m_variableToComm["DensityModule.height"] = retVal;
                        retVal.Name = "Altitude from Sea Level";
                        retVal.Tag = "DensityModule.height";
                        retVal.Description = @"density height";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "AdvPostProModule": {
                        // The post-processing group holds auto-range flags, minimum and maximum
                        // limits, unit codes and direction values.
                        retVal = new SimpleContainerComm();
                        m_variableToComm["AdvPostProModule"] = retVal;
                        retVal.Name = "Advanced Postprocessing Module";
                        retVal.Tag = "AdvPostProModule";
                        retVal.Description = @"Stores Advance post processing parameters";
                        break;
                    }
                case "AdvPostProModule.DefaultTemprature": {
                        // DefaultTemprature is held as an IntegerComm with Default 0. The key is
                        // spelled "Temprature", and only that spelling matches.
                        retVal = new IntegerComm();
                        m_variableToComm["AdvPostProModule.DefaultTemprature"] = retVal;
                        retVal.Name = "DefaultTemprature Range (Auto Scale) Flag";
                        retVal.Tag = "AdvPostProModule.DefaultTemprature";
                        retVal.Description = @"DefaultTemprature for Advance post processing";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                // The direction "flags" are DoubleComm without a Quantity and are carried over as
                // plain numbers.
                case "AdvPostProModule.ZDirection": {
                        retVal = new DoubleComm();
                        m_variableToComm["AdvPostProModule.ZDirection"] = retVal;
                        retVal.Name = "Animations in Z-Direction Flag";
                        retVal.Tag = "AdvPostProModule.ZDirection";
                        retVal.Description = @"Z Direction for Advance post processing";
                        ((DoubleComm)retVal).Default = 0;
                        break;
                    }
                case "AdvPostProModule.YDirection": {
                        retVal = new DoubleComm();
                        m_variableToComm["AdvPostProModule.YDirection"] = retVal;
                        retVal.Name = "Animations in Y-Direction Flag";
                        retVal.Tag = "AdvPostProModule.YDirection";
                        retVal.Description = @"Y Direction for Advance post processing";
                        ((DoubleComm)retVal).Default = 0;
                        break;
                    }
                case "AdvPostProModule.XDirection": {
                        retVal = new DoubleComm();
                        m_variableToComm["AdvPostProModule.XDirection"] = retVal;
                        retVal.Name = "Animations in X-Direction Flag";
                        retVal.Tag = "AdvPostProModule.XDirection";
                        retVal.Description = @"X Direction for Advance post processing";
                        ((DoubleComm)retVal).Default = 0;
                        break;
                    }
                // This flag and Pressure_Auto are the only BoolComm cases with Default true. Any
                // value missing from the file therefore leaves auto-ranging on.
                case "AdvPostProModule.Temprature_Auto": {
                        retVal = new BoolComm();
                        m_variableToComm["AdvPostProModule.Temprature_Auto"] = retVal;
                        retVal.Name = "Temprature AutoRange Flag";
                        retVal.Tag = "AdvPostProModule.Temprature_Auto";
                        retVal.Description = @"Temprature_Auto flag for Advance post processing";
                        ((BoolComm)retVal).Default = true;
                        break;
                    }
                case "AdvPostProModule.TempratureUnit": {
                        // The temperature and pressure unit codes are IntegerComms with Default 0,
                        // separate from the minimum and maximum values.
                        retVal = new IntegerComm();
                        m_variableToComm["AdvPostProModule.TempratureUnit"] = retVal;
                        retVal.Name = "Adv Post Temperature Units";
                        retVal.Tag = "AdvPostProModule.TempratureUnit";
                        retVal.Description = @"Adv Post Temperature unit";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "AdvPostProModule.PressureUnit": {
                        retVal = new IntegerComm();
                        m_variableToComm["AdvPostProModule.PressureUnit"] = retVal;
                        retVal.Name = "Adv Post Pressure Units";
                        retVal.Tag = "AdvPostProModule.PressureUnit";
                        retVal.Description = @"Adv Post Pressure unit";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "AdvPostProModule.MaxTemprature": {
                        // Maximum and minimum temperature use Temperature with zero defaults, so
                        // both limits start at 0 while Temprature_Auto starts true.
                        retVal = new DoubleComm();
                        m_variableToComm["AdvPostProModule.MaxTemprature"] = retVal;
                        retVal.Name = "Maximum Temprature Value";
                        retVal.Tag = "AdvPostProModule.MaxTemprature";
                        retVal.Description = @"Max temperature  for Advance post processing";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Temperature";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "AdvPostProModule.MinTemprature": {
                        retVal = new DoubleComm();
                        m_variableToComm["AdvPostProModule.MinTemprature"] = retVal;
                        retVal.Name = "Minimun Temprature Value";
                        retVal.Tag = "AdvPostProModule.MinTemprature";
                        retVal.Description = @"Min temperature  for Advance post processing";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Temperature";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "AdvPostProModule.Pressure_Auto": {
                        retVal = new BoolComm();
                        m_variableToComm["AdvPostProModule.Pressure_Auto"] = retVal;
                        retVal.Name = "Pressure AutoRange Flag";
                        retVal.Tag = "AdvPostProModule.Pressure_Auto";
                        retVal.Description = @"Pressure_Auto flag for Advance post processing";
                        ((BoolComm)retVal).Default = true;
                        break;
                    }
                case "AdvPostProModule.MaxPressure": {
                        // Maximum and minimum pressure use the Pressure quantity with zero
                        // defaults. They are the only Pressure cases in this method.
                        retVal = new DoubleComm();
                        m_variableToComm["AdvPostProModule.MaxPressure"] = retVal;
                        retVal.Name = "Maximum Pressure";
                        retVal.Tag = "AdvPostProModule.MaxPressure";
                        retVal.Description = @"MaxPressure for Advance post processing";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Pressure";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "AdvPostProModule.MinPressure": {
                        retVal = new DoubleComm();
                        m_variableToComm["AdvPostProModule.MinPressure"] = retVal;
                        retVal.Name = "Minimum Pressure";
                        retVal.Tag = "AdvPostProModule.MinPressure";
                        retVal.Description = @"MinPressure for Advance post processing";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Pressure";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "AdvPostProModule.Pathlines": {
                        // The pathline setting is a StringComm with an empty Default, not a
                        // number.
                        retVal = new StringComm();
                        m_variableToComm["AdvPostProModule.Pathlines"] = retVal;
                        retVal.Name = "Pathline Density";
                        retVal.Tag = "AdvPostProModule.Pathlines";
                        retVal.Description = @"Pathlines in Adv Post processing";
                        ((StringComm)retVal).Default = "";
                        break;
                    }
                // From here on the rack-builder, duct, failure-analysis and leakage items are
                // added to the given parent, not to the Legacy group.
                case "ArrAllRackInfo": {
                        // The rack builder group is a generic container. The records
                        // TempRackBuilder and TempRackBuilderRack are built by their own calls.
                        retVal = new SimpleContainerComm();
                        m_variableToComm["ArrAllRackInfo"] = retVal;
                        retVal.Name = "Rack Builder Information Array";
                        retVal.Tag = "ArrAllRackInfo";
                        retVal.Description = @"Stores Rack Builder Tool Information";
                        break;
                    }
                case "t_AllRackcount": {
                        // t_AllRackcount is an integer with Default 0 and, unlike the earlier
                        // counters, goes to the caller's parent.
                        retVal = new IntegerComm();
                        m_variableToComm["t_AllRackcount"] = retVal;
                        retVal.Name = "Total RBT Rack Count";
                        retVal.Tag = "t_AllRackcount";
                        retVal.Description = @"Total RBT racks Count";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "TempRackBuilderRack": {
                        // TempRackBuilderRack is a generic container, not a model type, and no
                        // case is keyed under its name with a further field.
                        retVal = new SimpleContainerComm();
                        m_variableToComm["TempRackBuilderRack"] = retVal;
                        retVal.Name = "RackBuilderRack Object Module";
                        retVal.Tag = "TempRackBuilderRack";
                        retVal.Description = @"RackBuilderRackVO object";
                        break;
                    }
                case "t_Rackcount": {
                        // t_Rackcount is an integer with Default 0 added to the caller's parent.
                        retVal = new IntegerComm();
                        m_variableToComm["t_Rackcount"] = retVal;
                        retVal.Name = "Rack Count in Row with RBT On";
                        retVal.Tag = "t_Rackcount";
                        retVal.Description = @"Rack units count in one RBT";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                // RackBuilder is the dedicated model type for the builder record, while
                // TempRackBuilderRack stays a generic container.
                case "TempRackBuilder": {
                        retVal = new RackBuilder();
                        m_variableToComm["TempRackBuilder"] = retVal;
                        retVal.Name = "RackBuilder Object Module";
                        retVal.Tag = "TempRackBuilder";
                        retVal.Description = @"RackBuilderVO object";
                        break;
                    }
                case "TempRackBuilder.RackUnitName": {
                        // The unit name is a StringComm with an empty Default.
                        retVal = new StringComm();
                        m_variableToComm["TempRackBuilder.RackUnitName"] = retVal;
                        retVal.Name = "Rack Unit Name";
                        retVal.Tag = "TempRackBuilder.RackUnitName";
                        retVal.Description = @"RackUnit Name in RBT";
                        ((StringComm)retVal).Default = "";
                        break;
                    }
                case "TempRackBuilder.RackWidth": {
                        // RackWidth, RackHeight and RackLength use Length with zero defaults.
                        // "Rack Width" is also the display name of rackObject(i).width, but the
                        // tags differ.
                        retVal = new DoubleComm();
                        m_variableToComm["TempRackBuilder.RackWidth"] = retVal;
                        retVal.Name = "Rack Width";
                        retVal.Tag = "TempRackBuilder.RackWidth";
                        retVal.Description = @"RackWidth in RBT";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "TempRackBuilder.RackHeight": {
                        retVal = new DoubleComm();
                        m_variableToComm["TempRackBuilder.RackHeight"] = retVal;
                        retVal.Name = "Rack Height";
                        retVal.Tag = "TempRackBuilder.RackHeight";
                        retVal.Description = @"RackHeight in RBT";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "TempRackBuilder.RackLength": {
                        retVal = new DoubleComm();
                        m_variableToComm["TempRackBuilder.RackLength"] = retVal;
                        retVal.Name = "Rack Length";
                        retVal.Tag = "TempRackBuilder.RackLength";
                        retVal.Description = @"RackLength in RBT";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "TempRackBuilder.NoOfRacks": {
                        // NoOfRacks, SizeOfRack, TotServers and TotSizeofRack are IntegerComms
                        // with Default 0, and none of them creates servers or racks here.
                        retVal = new IntegerComm();
                        m_variableToComm["TempRackBuilder.NoOfRacks"] = retVal;
                        retVal.Name = "Number of Racks in Row";
                        retVal.Tag = "TempRackBuilder.NoOfRacks";
                        retVal.Description = @"NoOfRacks in RBT";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "TempRackBuilder.SizeOfRack": {
                        retVal = new IntegerComm();
                        m_variableToComm["TempRackBuilder.SizeOfRack"] = retVal;
                        retVal.Name = "Max size of Rack in U";
                        retVal.Tag = "TempRackBuilder.SizeOfRack";
                        retVal.Description = @"Max Size Of Rack in RBT";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "TempRackBuilder.TotServers": {
                        retVal = new IntegerComm();
                        m_variableToComm["TempRackBuilder.TotServers"] = retVal;
                        retVal.Name = "Total Number of Servers in Rack";
                        retVal.Tag = "TempRackBuilder.TotServers";
                        retVal.Description = @"Total Servers in RBT";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "TempRackBuilder.TotSizeofRack": {
                        retVal = new IntegerComm();
                        m_variableToComm["TempRackBuilder.TotSizeofRack"] = retVal;
                        retVal.Name = "Total Size of Rack in Us";
                        retVal.Tag = "TempRackBuilder.TotSizeofRack";
                        retVal.Description = @"Total Size of Rack in RBT";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "TempRackBuilder.Heatload": {
                        // The heat load uses Power, the flow rate VolumeFlowRate and the
                        // temperature rise Temperature, each with zero defaults.
                        retVal = new DoubleComm();
                        m_variableToComm["TempRackBuilder.Heatload"] = retVal;
                        retVal.Name = "Rack Heat Load";
                        retVal.Tag = "TempRackBuilder.Heatload";
                        retVal.Description = @"Heatload of Rack in RBT";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Power";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "TempRackBuilder.FlowRate": {
                        retVal = new DoubleComm();
                        m_variableToComm["TempRackBuilder.FlowRate"] = retVal;
                        retVal.Name = "Rack Flow Rate";
                        retVal.Tag = "TempRackBuilder.FlowRate";
                        retVal.Description = @"FlowRate of Rack in RBT";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "VolumeFlowRate";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "TempRackBuilder.TempRise": {
                        retVal = new DoubleComm();
                        m_variableToComm["TempRackBuilder.TempRise"] = retVal;
                        retVal.Name = "Rack Temperature Rise";
                        retVal.Tag = "TempRackBuilder.TempRise";
                        retVal.Description = @"temperature  Rise of Rack in RBT";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Temperature";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "TempRackBuilder.IndividualFlag": {
                        // IndividualFlag and ThermalSpeciFlag are BoolComms with Default false.
                        // The server's thermal specification below is an integer code instead.
                        retVal = new BoolComm();
                        m_variableToComm["TempRackBuilder.IndividualFlag"] = retVal;
                        retVal.Name = "Rack Individual Specification Flag";
                        retVal.Tag = "TempRackBuilder.IndividualFlag";
                        retVal.Description = @"Individual rack Flag in RBT";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                case "TempRackBuilder.ThermalSpeciFlag": {
                        retVal = new BoolComm();
                        m_variableToComm["TempRackBuilder.ThermalSpeciFlag"] = retVal;
                        retVal.Name = "Rack Thermal Specification Method Flag";
                        retVal.Tag = "TempRackBuilder.ThermalSpeciFlag";
                        retVal.Description = @"Thermal Specification Flag in RBT";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                case "t_Servercount": {
                        // t_Servercount is an integer with Default 0 added to the caller's parent.
                        retVal = new IntegerComm();
                        m_variableToComm["t_Servercount"] = retVal;
                        retVal.Name = "Server Count Total";
                        retVal.Tag = "t_Servercount";
                        retVal.Description = @"Server count";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                // Servers map to Server. Start and end locations are integer rack-unit positions.
                case "TempServer": {
                        retVal = new Server();
                        m_variableToComm["TempServer"] = retVal;
                        retVal.Name = "Server Object Module";
                        retVal.Tag = "TempServer";
                        retVal.Description = @"ServerVO object";
                        break;
                    }
                case "TempServer.Make": {
                        // Make, Model and Name are strings with empty defaults. Server make and
                        // model are strings, unlike the rack's integer codes.
                        retVal = new StringComm();
                        m_variableToComm["TempServer.Make"] = retVal;
                        retVal.Name = "Server Make";
                        retVal.Tag = "TempServer.Make";
                        retVal.Description = @"Server Manufacturer";
                        ((StringComm)retVal).Default = "";
                        break;
                    }
                case "TempServer.Model": {
                        retVal = new StringComm();
                        m_variableToComm["TempServer.Model"] = retVal;
                        retVal.Name = "Server Model";
                        retVal.Tag = "TempServer.Model";
                        retVal.Description = @"Server Model";
                        ((StringComm)retVal).Default = "";
                        break;
                    }
                case "TempServer.Name": {
                        retVal = new StringComm();
                        m_variableToComm["TempServer.Name"] = retVal;
                        retVal.Name = "Server Name";
                        retVal.Tag = "TempServer.Name";
                        retVal.Description = @"Server Name";
                        ((StringComm)retVal).Default = "";
                        break;
                    }
                case "TempServer.Size": {
                        // Size and ThermalSpec are IntegerComms with Default 0.
                        retVal = new IntegerComm();
                        m_variableToComm["TempServer.Size"] = retVal;
                        retVal.Name = "Server Size";
                        retVal.Tag = "TempServer.Size";
                        retVal.Description = @"Server Size";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "TempServer.ThermalSpec": {
                        retVal = new IntegerComm();
                        m_variableToComm["TempServer.ThermalSpec"] = retVal;
                        retVal.Name = "Server Thermal Specification Method";
                        retVal.Tag = "TempServer.ThermalSpec";
                        retVal.Description = @"Server Thermal Specification flag";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "TempServer.HeatLoad": {
                        // HeatLoad and DeratedHeatLoad use Power with zero defaults, while
                        // DeratedPerc is a plain DoubleComm with no Quantity.
                        retVal = new DoubleComm();
                        m_variableToComm["TempServer.HeatLoad"] = retVal;
                        retVal.Name = "Server Heat Load";
                        retVal.Tag = "TempServer.HeatLoad";
                        retVal.Description = @"Server HeatLoad";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Power";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "TempServer.DeratedHeatLoad": {
                        retVal = new DoubleComm();
                        m_variableToComm["TempServer.DeratedHeatLoad"] = retVal;
                        retVal.Name = "Server Derated Heat Load";
                        retVal.Tag = "TempServer.DeratedHeatLoad";
                        retVal.Description = @"Server Derated HeatLoad";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Power";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "TempServer.DeratedPerc": {
                        retVal = new DoubleComm();
                        m_variableToComm["TempServer.DeratedPerc"] = retVal;
                        retVal.Name = "Server Derated Percentage";
                        retVal.Tag = "TempServer.DeratedPerc";
                        retVal.Description = @"Server Derated percentage";
                        ((DoubleComm)retVal).Default = 0;
                        break;
                    }
                case "TempServer.TempRise": {
                        // TempRise uses Temperature and FlowRate uses VolumeFlowRate, each with
                        // zero defaults. The flow rate unit is a separate integer code.
                        retVal = new DoubleComm();
                        m_variableToComm["TempServer.TempRise"] = retVal;
                        retVal.Name = "Server Temperature Rise";
                        retVal.Tag = "TempServer.TempRise";
                        retVal.Description = @"Server temperature rise";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Temperature";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "TempServer.FlowRate": {
                        retVal = new DoubleComm();
                        m_variableToComm["TempServer.FlowRate"] = retVal;
                        retVal.Name = "Server Flow Rate";
                        retVal.Tag = "TempServer.FlowRate";
                        retVal.Description = @"Server Flow Rate";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "VolumeFlowRate";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "TempServer.FlowRateUnit": {
                        retVal = new IntegerComm();
                        m_variableToComm["TempServer.FlowRateUnit"] = retVal;
                        retVal.Name = "Server Flow Rate Units";
                        retVal.Tag = "TempServer.FlowRateUnit";
                        retVal.Description = @"Server flow rate unit";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "TempServer.StartLocation": {
                        // StartLocation and EndLocation are integers with Default 0. No check here
                        // relates the start to the end.
                        retVal = new IntegerComm();
                        m_variableToComm["TempServer.StartLocation"] = retVal;
                        retVal.Name = "Server Start Location (U-Value)";
                        retVal.Tag = "TempServer.StartLocation";
                        retVal.Description = @"Server start location";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "TempServer.EndLocation": {
                        retVal = new IntegerComm();
                        m_variableToComm["TempServer.EndLocation"] = retVal;
                        retVal.Name = "Server End Location (U-Value)";
                        retVal.Tag = "TempServer.EndLocation";
                        retVal.Description = @"Server end location";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "TempServer.y1": {
                        // y1 and y2 are integers with Default 0 whose display names repeat the key
                        // ends as they stand.
                        retVal = new IntegerComm();
                        m_variableToComm["TempServer.y1"] = retVal;
                        retVal.Name = "y1";
                        retVal.Tag = "TempServer.y1";
                        retVal.Description = @"Server y1";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "TempServer.y2": {
                        retVal = new IntegerComm();
                        m_variableToComm["TempServer.y2"] = retVal;
                        retVal.Name = "y2";
                        retVal.Tag = "TempServer.y2";
                        retVal.Description = @"Server y2";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "TempServer.Type": {
                        // Type is a string with an empty Default, and LastBlockFlag is an integer
                        // with Default 0.
                        retVal = new StringComm();
                        m_variableToComm["TempServer.Type"] = retVal;
                        retVal.Name = "Server Type";
                        retVal.Tag = "TempServer.Type";
                        retVal.Description = @"Server Type";
                        ((StringComm)retVal).Default = "";
                        break;
                    }
                case "TempServer.LastBlockFlag": {
                        retVal = new IntegerComm();
                        m_variableToComm["TempServer.LastBlockFlag"] = retVal;
                        retVal.Name = "Server Last Block Marker";
                        retVal.Tag = "TempServer.LastBlockFlag";
                        retVal.Description = @"Last Block Flag";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                // Array-valued legacy fields here are stored as single strings with an empty
                // default and are not split into elements.
                case "TempRackBuilder.ArrServerInfo": {
                        retVal = new StringComm();
                        m_variableToComm["TempRackBuilder.ArrServerInfo"] = retVal;
                        retVal.Name = "Rack Server Information Array";
                        retVal.Tag = "TempRackBuilder.ArrServerInfo";
                        retVal.Description = @"Arraylist to store All servers info";
                        ((StringComm)retVal).Default = "";
                        break;
                    }
                case "ArrAllDuctInfo": {
                        // The duct group is a generic container. DuctCount and the duct records
                        // are built by their own calls.
                        retVal = new SimpleContainerComm();
                        m_variableToComm["ArrAllDuctInfo"] = retVal;
                        retVal.Name = "Duct Information Array";
                        retVal.Tag = "ArrAllDuctInfo";
                        retVal.Description = @"Stores Duct Information";
                        break;
                    }
                case "DuctCount": {
                        // DuctCount is an integer with Default 0 added to the caller's parent.
                        retVal = new IntegerComm();
                        m_variableToComm["DuctCount"] = retVal;
                        retVal.Name = "Duct Count Total";
                        retVal.Tag = "DuctCount";
                        retVal.Description = @"total duct count";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                // The main duct maps to MainDuct, sub ducts map to SubDuct, and both diffuser
                // names map to Diffuser.
                case "TempObjDuct": {
                        retVal = new MainDuct();
                        m_variableToComm["TempObjDuct"] = retVal;
                        retVal.Name = "Duct System (Main Duct) Object Module";
                        retVal.Tag = "TempObjDuct";
                        retVal.Description = @"MainDuctVO object";
                        break;
                    }
                case "TempObjDuct.Name": {
                        // Name and Direction are strings with empty defaults, and the direction is
                        // not parsed here.
                        retVal = new StringComm();
                        m_variableToComm["TempObjDuct.Name"] = retVal;
                        retVal.Name = "Main Duct Name";
                        retVal.Tag = "TempObjDuct.Name";
                        retVal.Description = @"Main Duct name";
                        ((StringComm)retVal).Default = "";
                        break;
                    }
                case "TempObjDuct.Direction": {
                        retVal = new StringComm();
                        m_variableToComm["TempObjDuct.Direction"] = retVal;
                        retVal.Name = "Main Duct Direction";
                        retVal.Tag = "TempObjDuct.Direction";
                        retVal.Description = @"Main Duct direction";
                        ((StringComm)retVal).Default = "";
                        break;
                    }
                case "TempObjDuct.StartY": {
                        // StartY, MainDuctHgh, MainDuctLen, MainDuctWid and StartX use Length with
                        // zero defaults.
                        retVal = new DoubleComm();
                        m_variableToComm["TempObjDuct.StartY"] = retVal;
                        retVal.Name = "Main Duct Start Y";
                        retVal.Tag = "TempObjDuct.StartY";
                        retVal.Description = @"Main Duct start y";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "TempObjDuct.MainDuctHgh": {
                        retVal = new DoubleComm();
                        m_variableToComm["TempObjDuct.MainDuctHgh"] = retVal;
                        retVal.Name = "Main Duct Height";
                        retVal.Tag = "TempObjDuct.MainDuctHgh";
                        retVal.Description = @"Main Duct height";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "TempObjDuct.MainDuctLen": {
                        retVal = new DoubleComm();
                        m_variableToComm["TempObjDuct.MainDuctLen"] = retVal;
                        retVal.Name = "Main Duct Length";
                        retVal.Tag = "TempObjDuct.MainDuctLen";
                        retVal.Description = @"Main Duct length";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "TempObjDuct.MainDuctWid": {
                        retVal = new DoubleComm();
                        m_variableToComm["TempObjDuct.MainDuctWid"] = retVal;
                        retVal.Name = "Main Duct Width";
                        retVal.Tag = "TempObjDuct.MainDuctWid";
                        retVal.Description = @"Main Duct width";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "TempObjDuct.StartX": {
                        retVal = new DoubleComm();
                        m_variableToComm["TempObjDuct.StartX"] = retVal;
                        retVal.Name = "Main Duct Start X";
                        retVal.Tag = "TempObjDuct.StartX";
                        retVal.Description = @"Main Duct start x";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "TempObjDuct.Flowrate": {
                        // The total flow rate uses VolumeFlowRate with zero defaults.
                        retVal = new DoubleComm();
                        m_variableToComm["TempObjDuct.Flowrate"] = retVal;
                        retVal.Name = "Duct System Total Flowrate";
                        retVal.Tag = "TempObjDuct.Flowrate";
                        retVal.Description = @"Main Duct Flowrate";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "VolumeFlowRate";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                // The mass flow rate is an IntegerComm with no Quantity, unlike the volume flow
                // rate above it.
                case "TempObjDuct.MassFlowrate": {
                        retVal = new IntegerComm();
                        m_variableToComm["TempObjDuct.MassFlowrate"] = retVal;
                        retVal.Name = "Duct System Total Mass Flowrate";
                        retVal.Tag = "TempObjDuct.MassFlowrate";
                        retVal.Description = @"Main Duct Mass Flowrate";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "TempObjDuct.Temperature": {
                        // The duct temperature uses Temperature with zero defaults.
                        retVal = new DoubleComm();
                        m_variableToComm["TempObjDuct.Temperature"] = retVal;
                        retVal.Name = "Duct System Temperature";
                        retVal.Tag = "TempObjDuct.Temperature";
                        retVal.Description = @"Main Duct Temperature";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Temperature";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "TempObjDuct.DiffuserCountOnMain": {
                        // The diffuser count is an integer with Default 0, separate from the
                        // string array that follows.
                        retVal = new IntegerComm();
                        m_variableToComm["TempObjDuct.DiffuserCountOnMain"] = retVal;
                        retVal.Name = "Main Duct Diffuser Count";
                        retVal.Tag = "TempObjDuct.DiffuserCountOnMain";
                        retVal.Description = @"Main Duct Diffuser Count On Main";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "TempObjDuct.ArrDiffOnMain": {
                        // ArrDiffOnMain, FirstCRAC, LasttCRAC, ArrInlineCrackInfo and ArrSubDuct
                        // are StringComms with empty defaults.
                        retVal = new StringComm();
                        m_variableToComm["TempObjDuct.ArrDiffOnMain"] = retVal;
                        retVal.Name = "Main Duct Diffuser Information Array";
                        retVal.Tag = "TempObjDuct.ArrDiffOnMain";
                        retVal.Description = @"Stores Duct diffuser Information";
                        ((StringComm)retVal).Default = "";
                        break;
                    }
                case "TempObjDuct.FirstCRAC": {
                        retVal = new StringComm();
                        m_variableToComm["TempObjDuct.FirstCRAC"] = retVal;
                        retVal.Name = "Duct System First CRAC";
                        retVal.Tag = "TempObjDuct.FirstCRAC";
                        retVal.Description = @"First CRAC in Duct";
                        ((StringComm)retVal).Default = "";
                        break;
                    }
                // The legacy key is spelled "LasttCRAC", and only that spelling matches.
                case "TempObjDuct.LasttCRAC": {
                        retVal = new StringComm();
                        m_variableToComm["TempObjDuct.LasttCRAC"] = retVal;
                        retVal.Name = "Duct System Last CRAC";
                        retVal.Tag = "TempObjDuct.LasttCRAC";
                        retVal.Description = @"Last CRAC in Duct";
                        ((StringComm)retVal).Default = "";
                        break;
                    }
                case "TempObjDuct.ArrInlineCrackInfo": {
                        retVal = new StringComm();
                        m_variableToComm["TempObjDuct.ArrInlineCrackInfo"] = retVal;
                        retVal.Name = "Duct System CRAC Information Array";
                        retVal.Tag = "TempObjDuct.ArrInlineCrackInfo";
                        retVal.Description = @"Stores Duct CRACs Information";
                        ((StringComm)retVal).Default = "";
                        break;
                    }
                case "TempObjDuct.ArrSubDuct": {
                        retVal = new StringComm();
                        m_variableToComm["TempObjDuct.ArrSubDuct"] = retVal;
                        retVal.Name = "Duct System Subduct Information Array";
                        retVal.Tag = "TempObjDuct.ArrSubDuct";
                        retVal.Description = @"Stores SubDucts Information";
                        ((StringComm)retVal).Default = "";
                        break;
                    }
                case "TempArrSubDuct": {
                        // TempArrSubDuct, TempArrDiff and TempArrInlineCrac are top-level
                        // StringComms, separate from the TempObjDuct.Arr entries with similar
                        // names.
                        retVal = new StringComm();
                        m_variableToComm["TempArrSubDuct"] = retVal;
                        retVal.Name = "Sub Duct Information Array";
                        retVal.Tag = "TempArrSubDuct";
                        retVal.Description = @"Stores sub duct info";
                        ((StringComm)retVal).Default = "";
                        break;
                    }
                case "TempArrDiff": {
                        retVal = new StringComm();
                        m_variableToComm["TempArrDiff"] = retVal;
                        retVal.Name = "Sub Duct Diffuser Information Array";
                        retVal.Tag = "TempArrDiff";
                        retVal.Description = @"Stores diffuser info";
                        ((StringComm)retVal).Default = "";
                        break;
                    }
                case "TempArrInlineCrac": {
                        retVal = new StringComm();
                        m_variableToComm["TempArrInlineCrac"] = retVal;
                        retVal.Name = "Inline CRAC Information Array";
                        retVal.Tag = "TempArrInlineCrac";
                        retVal.Description = @"Stores Inline crack info";
                        ((StringComm)retVal).Default = "";
                        break;
                    }
                case "TempObjDiff": {
                        // The main-duct diffuser is a Diffuser. The sub-duct one under
                        // "TempObjDiff1" is another Diffuser with its own keys.
                        retVal = new Diffuser();
                        m_variableToComm["TempObjDiff"] = retVal;
                        retVal.Name = "Main Duct Diffuser Object Module";
                        retVal.Tag = "TempObjDiff";
                        retVal.Description = @"DiffuserVO object";
                        break;
                    }
                case "TempObjDiff.Name": {
                        // The diffuser name is a StringComm with an empty Default.
                        retVal = new StringComm();
                        m_variableToComm["TempObjDiff.Name"] = retVal;
                        retVal.Name = "Diffuser Name";
                        retVal.Tag = "TempObjDiff.Name";
                        retVal.Description = @"Diffuser name";
                        ((StringComm)retVal).Default = "";
                        break;
                    }
                case "TempObjDiff.Height": {
                        // Height, Length, Width and StartX use Length with zero defaults.
                        retVal = new DoubleComm();
                        m_variableToComm["TempObjDiff.Height"] = retVal;
                        retVal.Name = "Diffuser Height (Y Position)";
                        retVal.Tag = "TempObjDiff.Height";
                        retVal.Description = @"Diffuser height on duct";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "TempObjDiff.Length": {
                        retVal = new DoubleComm();
                        m_variableToComm["TempObjDiff.Length"] = retVal;
                        retVal.Name = "Diffuser Length";
                        retVal.Tag = "TempObjDiff.Length";
                        retVal.Description = @"Diffuser Length";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "TempObjDiff.Width": {
                        retVal = new DoubleComm();
                        m_variableToComm["TempObjDiff.Width"] = retVal;
                        retVal.Name = "Diffuser Width";
                        retVal.Tag = "TempObjDiff.Width";
                        retVal.Description = @"Diffuser Width";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "TempObjDiff.StartX": {
                        retVal = new DoubleComm();
                        m_variableToComm["TempObjDiff.StartX"] = retVal;
                        retVal.Name = "Diffuser Start Position";
                        retVal.Tag = "TempObjDiff.StartX";
                        retVal.Description = @"Diffuser Start X";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                // Inline CRACs map to InlineCrac. Their room dimensions are separate values and
                // are not links to objRoom.
                case "TempObjInLineCRAC": {
                        retVal = new InlineCrac();
                        m_variableToComm["TempObjInLineCRAC"] = retVal;
                        retVal.Name = "Inline CRAC Object Module";
                        retVal.Tag = "TempObjInLineCRAC";
                        retVal.Description = @"InlineCrackInfoVO object";
                        break;
                    }
                case "TempObjInLineCRAC.CrackID": {
                        // CrackID is an integer with Default 0 and CrackName is a string with an
                        // empty Default. The keys say Crack while the display names say CRAC.
                        retVal = new IntegerComm();
                        m_variableToComm["TempObjInLineCRAC.CrackID"] = retVal;
                        retVal.Name = "Inline CRAC ID";
                        retVal.Tag = "TempObjInLineCRAC.CrackID";
                        retVal.Description = @"InLine CrackID";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "TempObjInLineCRAC.CrackName": {
                        retVal = new StringComm();
                        m_variableToComm["TempObjInLineCRAC.CrackName"] = retVal;
                        retVal.Name = "Inline CRAC Name";
                        retVal.Tag = "TempObjInLineCRAC.CrackName";
                        retVal.Description = @"InLine Crack Name";
                        ((StringComm)retVal).Default = "";
                        break;
                    }
                case "TempObjInLineCRAC.Height": {
                        // Height, Length, Width, StartX and StartZ use Length with zero defaults.
                        retVal = new DoubleComm();
                        m_variableToComm["TempObjInLineCRAC.Height"] = retVal;
                        retVal.Name = "Inline CRAC Height";
                        retVal.Tag = "TempObjInLineCRAC.Height";
                        retVal.Description = @"InLine Crack Height";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "TempObjInLineCRAC.Length": {
                        retVal = new DoubleComm();
                        m_variableToComm["TempObjInLineCRAC.Length"] = retVal;
                        retVal.Name = "Inline CRAC Length";
                        retVal.Tag = "TempObjInLineCRAC.Length";
                        retVal.Description = @"InLine Crack Length";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "TempObjInLineCRAC.Width": {
                        retVal = new DoubleComm();
                        m_variableToComm["TempObjInLineCRAC.Width"] = retVal;
                        retVal.Name = "Inline CRAC Width";
                        retVal.Tag = "TempObjInLineCRAC.Width";
                        retVal.Description = @"InLine Crack Width";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "TempObjInLineCRAC.StartX": {
                        retVal = new DoubleComm();
                        m_variableToComm["TempObjInLineCRAC.StartX"] = retVal;
                        retVal.Name = "Inline CRAC Start X";
                        retVal.Tag = "TempObjInLineCRAC.StartX";
                        retVal.Description = @"InLine Crack Start X";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "TempObjInLineCRAC.StartZ": {
                        retVal = new DoubleComm();
                        m_variableToComm["TempObjInLineCRAC.StartZ"] = retVal;
                        retVal.Name = "Inline CRAC Start Z";
                        retVal.Tag = "TempObjInLineCRAC.StartZ";
                        retVal.Description = @"InLine Crack Start Z";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "TempObjInLineCRAC.RoomHgh": {
                        // RoomHgh, RoomLen and RoomWid reuse the display names of the objRoom size
                        // values, and the tags keep them apart.
                        retVal = new DoubleComm();
                        m_variableToComm["TempObjInLineCRAC.RoomHgh"] = retVal;
                        retVal.Name = "Room Height";
                        retVal.Tag = "TempObjInLineCRAC.RoomHgh";
                        retVal.Description = @"Room Height";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "TempObjInLineCRAC.RoomLen": {
                        retVal = new DoubleComm();
                        m_variableToComm["TempObjInLineCRAC.RoomLen"] = retVal;
                        retVal.Name = "Room Length";
                        retVal.Tag = "TempObjInLineCRAC.RoomLen";
                        retVal.Description = @"Room length";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "TempObjInLineCRAC.RoomWid": {
                        retVal = new DoubleComm();
                        m_variableToComm["TempObjInLineCRAC.RoomWid"] = retVal;
                        retVal.Name = "Room Width";
                        retVal.Tag = "TempObjInLineCRAC.RoomWid";
                        retVal.Description = @"Room width";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                // The key and display name use the spelling "Frist", and the lookup depends on
                // that exact text.
                case "TempObjInLineCRAC.Frist": {
                        retVal = new IntegerComm();
                        m_variableToComm["TempObjInLineCRAC.Frist"] = retVal;
                        retVal.Name = "Frist Inline CRAC";
                        retVal.Tag = "TempObjInLineCRAC.Frist";
                        retVal.Description = @"Frist CRAC";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "TempObjInLineCRAC.Temprature": {
                        // The temperature uses Temperature and the flow rate VolumeFlowRate, each
                        // with zero defaults. The key is spelled "Temprature" and must be matched
                        // as written.
                        retVal = new DoubleComm();
                        m_variableToComm["TempObjInLineCRAC.Temprature"] = retVal;
                        retVal.Name = "Inline CRAC Temperature";
                        retVal.Tag = "TempObjInLineCRAC.Temprature";
                        retVal.Description = @"CRAC Temprature";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Temperature";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "TempObjInLineCRAC.FlowRate": {
                        retVal = new DoubleComm();
                        m_variableToComm["TempObjInLineCRAC.FlowRate"] = retVal;
                        retVal.Name = "Inline CRAC Flow Rate";
                        retVal.Tag = "TempObjInLineCRAC.FlowRate";
                        retVal.Description = @"CRAC flowrate";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "VolumeFlowRate";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "TempObjSub": {
                        // SubDuct is the model type for a sub duct, and its fields use the prefix
                        // "TempObjSub.".
                        retVal = new SubDuct();
                        m_variableToComm["TempObjSub"] = retVal;
                        retVal.Name = "Sub Duct Object Module";
                        retVal.Tag = "TempObjSub";
                        retVal.Description = @"SubDuct object";
                        break;
                    }
                case "TempObjSub.Name": {
                        // Name and Direction are strings with empty defaults.
                        retVal = new StringComm();
                        m_variableToComm["TempObjSub.Name"] = retVal;
                        retVal.Name = "Sub Duct Name";
                        retVal.Tag = "TempObjSub.Name";
                        retVal.Description = @"SubDuct name";
                        ((StringComm)retVal).Default = "";
                        break;
                    }
                case "TempObjSub.Direction": {
                        retVal = new StringComm();
                        m_variableToComm["TempObjSub.Direction"] = retVal;
                        retVal.Name = "Sub Duct Direction";
                        retVal.Tag = "TempObjSub.Direction";
                        retVal.Description = @"SubDuct Direction";
                        ((StringComm)retVal).Default = "";
                        break;
                    }
                case "TempObjSub.Height": {
                        // Height, Length, Width, StartX and StartY use Length with zero defaults.
                        retVal = new DoubleComm();
                        m_variableToComm["TempObjSub.Height"] = retVal;
                        retVal.Name = "Sub Duct Height";
                        retVal.Tag = "TempObjSub.Height";
                        retVal.Description = @"SubDuct height";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "TempObjSub.Length": {
                        retVal = new DoubleComm();
                        m_variableToComm["TempObjSub.Length"] = retVal;
                        retVal.Name = "Sub Duct Length";
                        retVal.Tag = "TempObjSub.Length";
                        retVal.Description = @"SubDuct Length";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "TempObjSub.Width": {
                        retVal = new DoubleComm();
                        m_variableToComm["TempObjSub.Width"] = retVal;
                        retVal.Name = "Sub Duct Width";
                        retVal.Tag = "TempObjSub.Width";
                        retVal.Description = @"SubDuct Width";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "TempObjSub.StartX": {
                        retVal = new DoubleComm();
                        m_variableToComm["TempObjSub.StartX"] = retVal;
                        retVal.Name = "Sub Duct Start X (or Z)";
                        retVal.Tag = "TempObjSub.StartX";
                        retVal.Description = @"SubDuct Start X";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "TempObjSub.StartY": {
                        retVal = new DoubleComm();
                        m_variableToComm["TempObjSub.StartY"] = retVal;
                        retVal.Name = "Sub Duct Start Y";
                        retVal.Tag = "TempObjSub.StartY";
                        retVal.Description = @"SubDuct Start Y";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "TempObjSub.NoOfDiffusers": {
                        // The diffuser count is an integer with Default 0, separate from the
                        // string array after it.
                        retVal = new IntegerComm();
                        m_variableToComm["TempObjSub.NoOfDiffusers"] = retVal;
                        retVal.Name = "Number of Diffusers on Sub Duct";
                        retVal.Tag = "TempObjSub.NoOfDiffusers";
                        retVal.Description = @"No of diffusers on SubDuct";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "TempObjSub.ArrDiffOnSub": {
                        retVal = new StringComm();
                        m_variableToComm["TempObjSub.ArrDiffOnSub"] = retVal;
                        retVal.Name = "Diffusers on Sub Duct Information Array";
                        retVal.Tag = "TempObjSub.ArrDiffOnSub";
                        retVal.Description = @"Stores SubDuct diffusers Information";
                        ((StringComm)retVal).Default = "";
                        break;
                    }
                // The "1" suffix separates sub-duct diffusers from main-duct diffusers. Both names
                // create Diffuser instances.
                case "TempObjDiff1": {
                        retVal = new Diffuser();
                        m_variableToComm["TempObjDiff1"] = retVal;
                        retVal.Name = "Sub Duct Diffuser Object Module";
                        retVal.Tag = "TempObjDiff1";
                        retVal.Description = @"Diffuser object";
                        break;
                    }
                case "TempObjDiff1.Name": {
                        // Name, Height, Length, Width and StartX repeat the main-duct diffuser
                        // fields under the "TempObjDiff1." prefix.
                        retVal = new StringComm();
                        m_variableToComm["TempObjDiff1.Name"] = retVal;
                        retVal.Name = "Diffuser Name";
                        retVal.Tag = "TempObjDiff1.Name";
                        retVal.Description = @"Diffuser Name";
                        ((StringComm)retVal).Default = "";
                        break;
                    }
                case "TempObjDiff1.Height": {
                        retVal = new DoubleComm();
                        m_variableToComm["TempObjDiff1.Height"] = retVal;
                        retVal.Name = "Diffuser Height";
                        retVal.Tag = "TempObjDiff1.Height";
                        retVal.Description = @"Diffuser Height";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "TempObjDiff1.Length": {
                        retVal = new DoubleComm();
                        m_variableToComm["TempObjDiff1.Length"] = retVal;
                        retVal.Name = "Diffuser Length";
                        retVal.Tag = "TempObjDiff1.Length";
                        retVal.Description = @"Diffuser Length";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "TempObjDiff1.Width": {
                        retVal = new DoubleComm();
                        m_variableToComm["TempObjDiff1.Width"] = retVal;
                        retVal.Name = "Diffuser Width";
                        retVal.Tag = "TempObjDiff1.Width";
                        retVal.Description = @"Diffuser Width";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "TempObjDiff1.StartX": {
                        retVal = new DoubleComm();
                        m_variableToComm["TempObjDiff1.StartX"] = retVal;
                        retVal.Name = "Diffuser Start Position";
                        retVal.Tag = "TempObjDiff1.StartX";
                        retVal.Description = @"Diffuser Start X";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "Length";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                // The failure-analysis flag is an integer rather than a boolean.
                case "ParaSimFlag": {
                        retVal = new IntegerComm();
                        m_variableToComm["ParaSimFlag"] = retVal;
                        retVal.Name = "CRAC Failure Analysis Flag";
                        retVal.Tag = "ParaSimFlag";
                        retVal.Description = @"CRAC Failure Analysis Flag";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "paracnt": {
                        // paracnt is an integer with Default 0 kept at the top level.
                        retVal = new IntegerComm();
                        m_variableToComm["paracnt"] = retVal;
                        retVal.Name = "CRAC Failure Analysis Trials Count";
                        retVal.Tag = "paracnt";
                        retVal.Description = @"CRAC Failure Analysis count";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "TempObjParaSim": {
                        // The failure analysis record is a generic container whose four fields
                        // follow as separate calls.
                        retVal = new SimpleContainerComm();
                        m_variableToComm["TempObjParaSim"] = retVal;
                        retVal.Name = "CRAC Failure Analysis Object Module";
                        retVal.Tag = "TempObjParaSim";
                        retVal.Description = @"CRAC Failure AnalysisVO object";
                        break;
                    }
                case "TempObjParaSim.TrialSimName": {
                        // TrialSimName, ParentSimName, ArrCracks and ArrSup are StringComms with
                        // empty defaults.
                        retVal = new StringComm();
                        m_variableToComm["TempObjParaSim.TrialSimName"] = retVal;
                        retVal.Name = "CFA Trial Name";
                        retVal.Tag = "TempObjParaSim.TrialSimName";
                        retVal.Description = @"Trial simulation Name";
                        ((StringComm)retVal).Default = "";
                        break;
                    }
                case "TempObjParaSim.ParentSimName": {
                        retVal = new StringComm();
                        m_variableToComm["TempObjParaSim.ParentSimName"] = retVal;
                        retVal.Name = "CFA Parent Simulation Name";
                        retVal.Tag = "TempObjParaSim.ParentSimName";
                        retVal.Description = @"simulation Name";
                        ((StringComm)retVal).Default = "";
                        break;
                    }
                case "TempObjParaSim.ArrCracks": {
                        retVal = new StringComm();
                        m_variableToComm["TempObjParaSim.ArrCracks"] = retVal;
                        retVal.Name = "CFA CRAC On_Off Information Array";
                        retVal.Tag = "TempObjParaSim.ArrCracks";
                        retVal.Description = @"CRACs in trial sim";
                        ((StringComm)retVal).Default = "";
                        break;
                    }
                case "TempObjParaSim.ArrSup": {
                        retVal = new StringComm();
                        m_variableToComm["TempObjParaSim.ArrSup"] = retVal;
                        retVal.Name = "CFA SupCool On_Off Information Array";
                        retVal.Tag = "TempObjParaSim.ArrSup";
                        retVal.Description = @"SupCools in trial simulation";
                        ((StringComm)retVal).Default = "";
                        break;
                    }
                case "ArrAllParaSim": {
                        // ArrAllParaSim is a top-level StringComm, separate from the record above.
                        retVal = new StringComm();
                        m_variableToComm["ArrAllParaSim"] = retVal;
                        retVal.Name = "CFA All CRAC Information Array";
                        retVal.Tag = "ArrAllParaSim";
                        retVal.Description = @"Store CRACs Data in trial sim";
                        ((StringComm)retVal).Default = "";
                        break;
                    }
                case "objTileLeakage": {
                        // The tile leakage group holds three flags, two flow rates and one unit
                        // code, each made by its own call.
                        retVal = new SimpleContainerComm();
                        m_variableToComm["objTileLeakage"] = retVal;
                        retVal.Name = "Tile Leakage Information Object";
                        retVal.Tag = "objTileLeakage";
                        retVal.Description = @"Tile Leakage Information Object";
                        break;
                    }
                case "objTileLeakage.LeakageFlag": {
                        // The three leakage flags are BoolComms with Default false.
                        retVal = new BoolComm();
                        m_variableToComm["objTileLeakage.LeakageFlag"] = retVal;
                        retVal.Name = "Tile Leakage Flag";
                        retVal.Tag = "objTileLeakage.LeakageFlag";
                        retVal.Description = @"Tile Leakage Flag";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                case "objTileLeakage.FlowrateFlag": {
                        retVal = new BoolComm();
                        m_variableToComm["objTileLeakage.FlowrateFlag"] = retVal;
                        retVal.Name = "Tile Leakage Flowrate Flag";
                        retVal.Tag = "objTileLeakage.FlowrateFlag";
                        retVal.Description = @"Tile Leakage Flowrate Flag";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                case "objTileLeakage.VolumetricFlowrateFlag": {
                        retVal = new BoolComm();
                        m_variableToComm["objTileLeakage.VolumetricFlowrateFlag"] = retVal;
                        retVal.Name = "Tile Leakage Volumetric Flowrate Flag";
                        retVal.Tag = "objTileLeakage.VolumetricFlowrateFlag";
                        retVal.Description = @"Tile Leakage Volumetric Flowrate Flag";
                        ((BoolComm)retVal).Default = false;
                        break;
                    }
                case "objTileLeakage.Flowrate": {
                        // Both leakage flow rates use VolumeFlowRate with zero defaults, and the
                        // unit code for the volumetric one follows.
                        retVal = new DoubleComm();
                        m_variableToComm["objTileLeakage.Flowrate"] = retVal;
                        retVal.Name = "Tile Leakage Flowrate";
                        retVal.Tag = "objTileLeakage.Flowrate";
                        retVal.Description = @"Tile Leakage Flowrate";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "VolumeFlowRate";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "objTileLeakage.VolumetricFlowrate": {
                        retVal = new DoubleComm();
                        m_variableToComm["objTileLeakage.VolumetricFlowrate"] = retVal;
                        retVal.Name = "Tile Leakage Volumetric Flowrate";
                        retVal.Tag = "objTileLeakage.VolumetricFlowrate";
                        retVal.Description = @"Tile Leakage Volumetric Flowrate";
                        ((DoubleComm)retVal).Default = 0;
                        ((DoubleComm)retVal).Quantity = "VolumeFlowRate";
                        ((DoubleComm)retVal).PreferredUnits = "";
                        ((DoubleComm)retVal).PreferredValue = 0;
                        break;
                    }
                case "objTileLeakage.VolumetricFlowrateUnit": {
                        retVal = new IntegerComm();
                        m_variableToComm["objTileLeakage.VolumetricFlowrateUnit"] = retVal;
                        retVal.Name = "Tile Leakage Volumetric Flowrate Unit";
                        retVal.Tag = "objTileLeakage.VolumetricFlowrateUnit";
                        retVal.Description = @"Tile Leakage Volumetric Flowrate Unit";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                // These two rack cable unit cases follow the leakage group, but they belong to the
                // rackObject(i).cable family and match only with that full prefix.
                case "rackObject(i).cable.lcu": {
                        // lcu and wcu are IntegerComms with Default 0 that pair by name with
                        // lofcab(dtsi) and wofcab(dtsi). Nothing here links them.
                        retVal = new IntegerComm();
                        m_variableToComm["rackObject(i).cable.lcu"] = retVal;
                        retVal.Name = "Rack Cable Length Unit";
                        retVal.Tag = "rackObject(i).cable.lcu";
                        retVal.Description = @"Rack Cable Length Unit";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                case "rackObject(i).cable.wcu": {
                        retVal = new IntegerComm();
                        m_variableToComm["rackObject(i).cable.wcu"] = retVal;
                        retVal.Name = "Rack Cable Width Unit";
                        retVal.Tag = "rackObject(i).cable.wcu";
                        retVal.Description = @"Rack Cable Width Unit";
                        ((IntegerComm)retVal).Default = 0;
                        break;
                    }
                #endregion
            }
            // The guard skips unknown names, which leave retVal null, and lets a caller pass a
            // null parent for the non-legacy cases. For the legacy cases parent already points at
            // the Legacy group.
            if (retVal != null && parent != null) {
                // Each call adds a new child, so calling twice with the same name adds two entries
                // to the parent. Duplicates are not checked here.
                parent.Add(retVal);
            }
            // Callers must handle null, which is the only result for an unrecognised name.
            return retVal;
        }
    }
}

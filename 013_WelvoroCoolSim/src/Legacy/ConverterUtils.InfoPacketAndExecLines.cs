/*
 * Turns one parsed line of a legacy model file into changes on the Comm tree, using the innermost
 * InfoPacket on the shared m_parseStatus stack as context. ExecConvertLine first handles the two
 * "started" states: it looks up the object that opens the block, attaches it to the room, the
 * document or the enclosing container, and moves the packet to InsideObject or InsideIteration.
 * For any other state it creates the intermediate containers implied by the line's dotted name. It
 * then dispatches on the action: assignment, unit_assignment, list or object. Static state ties
 * lines together: m_room, the m_graphicsConvert scale, the default-unit table and the per-packet
 * unit tables. Because of this state, a room must come before its contents, and convertGraphLength
 * must come before the values it scales.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Singletons;
using Welvoro.CoolSim.Comms;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;

namespace Welvoro.CoolSim.Legacy
{
    public partial class ConverterUtils
    {
        /// <summary>
        /// Parse state of one packet. The AtStart methods set the started states and InsideArray,
        /// and the root packet stays at None. ExecConvertLine moves ObjectHasStarted to
        /// InsideObject and IterationHasStarted to InsideIteration. Apart from those two, only
        /// InsideArray changes its handling, by turning off intermediate container creation.
        /// </summary>
        public enum LocalAction
        {
            None,
            ObjectHasStarted,
            IterationHasStarted,
            ObjectArrayContainerStarted,
            InsideArray,
            InsideObject,
            InsideIteration
        }

        /// <summary>
        /// One open block on the parse stack. ParentPacket links to the block beneath it, and
        /// ParentComm is the container that lines of this block are resolved against and added to.
        /// </summary>
        public class InfoPacket
        {
            public LocalAction Status;
            public int Count;
            public int Pos;
            /// <summary>
            /// The full dotted name of the object that opened the block; later names that start
            /// with it are treated as paths relative to it.
            /// </summary>
            public string ParentName;
            public string[] ParentPath;
            private IContainerComm _ParentComm;
            public IContainerComm ParentComm
            {
                get { return this._ParentComm; }
                set { _ParentComm = value; }
            }

            public object ParentVariable;
            public InfoPacket ParentPacket;

            public Dictionary<string, IContainerComm> ArrayContainers;
            /// <summary>
            /// Set to the target of every assignment whose Comm was found. This happens before the
            /// null-value check, so it also points at targets whose value was rejected.
            /// </summary>
            public ICommBase LastComm;

            /// <summary>
            /// Keyed by full variable name, and filled only for doubles that carry a Quantity, so
            /// that a unit line read after the value can still find it.
            /// </summary>
            public Dictionary<string, DoubleComm> QuantityDoubles; 
            /// <summary>
            /// Trace text from a unit line read before its value; it is appended to the value's
            /// Description once the value is assigned.
            /// </summary>
            public Dictionary<string, string> UnitsData;           
            /// <summary>
            /// Unit index per full variable name; it is an index into the unit list that
            /// m_quantityToUnits holds for the value's quantity.
            /// </summary>
            public Dictionary<string, int> UnitsValues;

            /// <summary>
            /// "type:id" for array containers and the given id for iterations; it stays empty for
            /// object and root packets.
            /// </summary>
            public string Id;

            /// <summary>
            /// All three tables start empty rather than null, so the ContainsKey checks in
            /// ExecConvertLine work on every packet.
            /// </summary>
            public InfoPacket()
            {
                Status = LocalAction.None;
                Count = 0;
                Pos = 0;
                ArrayContainers = new Dictionary<string, IContainerComm>();
                m_lastStatus = "";

                QuantityDoubles = new Dictionary<string, DoubleComm>();     
                UnitsData = new Dictionary<string, string>();       
                UnitsValues = new Dictionary<string, int>();        
                Id = "";
            }
        }

        /// <summary>
        /// Keys of m_quantityToUnits and m_quantityDefaultUnits. Units Module lines name a member
        /// through extraInfo, and Enum.Parse matches that name case-sensitively, so extraInfo must
        /// spell the member name exactly.
        /// </summary>
        public enum Quantities
        {
            Length = 0,
            Temperature = 1,
            FlowRate = 2,
            CoolingCapacity = 3,
            Power = 4,
            HeatLoad = 5,
            Pressure = 6,
            Velocity = 7,
            WallThermalResistance =8,
            Altitude =9,
            Density = 10,
            RelativeTemperature = 11,
            Area = 12,
            Unknown = 13
        }

        /// <summary>
        /// A Function to convert exec() function lines
        /// </summary>
        /// <param name="doc"></param>
        /// <param name="fullVariableName"></param>
        /// <param name="group"></param>
        /// <param name="action"></param>
        /// <param name="name"></param>
        /// <param name="variable"></param>
        /// <param name="parentPath"></param>
        /// <param name="extraInfo"></param>
        public static void ExecConvertLine(CoolSimDoc doc, string fullVariableName,
            string group, string action, string name, object variable, string parentPath, string extraInfo)
        {            
            // Each call handles one parsed line against the packet on top of m_parseStatus, which
            // must hold at least one packet before the first call.
            InfoPacket currentStatus = null;
            InfoPacket topStatus = null;

            // Stack.Peek throws InvalidOperationException on an empty stack, so a root packet must
            // have been pushed before the first call.
            currentStatus = m_parseStatus.Peek();
            // The enclosing packet supplies the container new objects are looked up in; in the
            // started states it must not be null.
            topStatus = currentStatus.ParentPacket;

            string[] path = fullVariableName.Split('.');

            ICommBase comm;

            //New Object
            if (currentStatus.Status == LocalAction.ObjectHasStarted)
            {
                // Recording the opening object here is what lets the structure step below treat
                // later names such as "rack.a.b" as relative to "rack".
                currentStatus.ParentPath = path;
                currentStatus.ParentVariable = variable;
                currentStatus.ParentName = fullVariableName;

                // The object is resolved in the enclosing packet's container, not in this packet's
                // own, because the new packet has no ParentComm yet.
                comm = GetCommFromVar(fullVariableName, topStatus.ParentComm);

                if (comm == null)
                {
                    string msg = "Error in object (" + fullVariableName + ") is null.";
                    doc.DebugOut(msg);
                    return;
                }

                // Geometry objects keep their legacy fields in a child "Legacy" container, so
                // later assignments land there and not on the geometry itself.
                if (comm is IGeometryComm)
                {
                    // A Room becomes the parent for every later geometry object, so a room must be
                    // read before the items placed in it.
                    if (comm is Room)
                    {
                        // Each Room read replaces m_room, so geometry read after a second room is
                        // parented to that second room.
                        m_room = (comm as Room);
                    }
                    else if(m_room != null)
                    {
                        (comm as IGeometryComm).SetParentGeometryComm(m_room);                        
                    }

                    ILegacyContainer legacy = new LegacyContainer();
                    legacy.Name = "Legacy";
                    (comm as IGeometryComm).Add(legacy);
                    comm.Tag = fullVariableName;
                    // From here on, comm is the new Legacy child. ParentComm and the Tag at the
                    // end of this branch therefore refer to that child, while the geometry object
                    // keeps the Tag set just above.
                    comm = legacy;
                    
                }
                else if (comm.Parent == null) //must be top parent object
                {
                    // The units module goes into the room's Legacy container once a room has been
                    // read; otherwise it is added to the document like any other top-level object.
                    if(comm.Name == "Units Module" && m_room != null)
                    {
                        m_room.Legacy.Add(comm);
                    }
                    else
                    {
                        doc.Add(comm);
                    }
                }

                
                // For a non-container, ParentComm keeps its earlier value, null on a fresh packet,
                // yet the status still moves to InsideObject below.
                if (comm is IContainerComm)
                    currentStatus.ParentComm = comm as IContainerComm;
                else
                {
                    string msg = "Error in packet.ParentComm assignment (" + comm.ToString() + ") is not IContainer.";
                    doc.DebugOut(msg);
                }                

                // Tag keeps the legacy full variable name so the object can be traced back to its
                // source line.
                comm.Tag = fullVariableName;                
                // Later lines of this block skip both started branches and go through the
                // structure step and the action switch.
                currentStatus.Status = LocalAction.InsideObject;
                return;
            }

            // Iteration items are handled like objects, but plain values are wrapped so the packet
            // always ends up with a container as parent.
            if (currentStatus.Status == LocalAction.IterationHasStarted)
            {
                // Any exception in this branch is logged, and the method then falls through to the
                // general path with the status still IterationHasStarted.
                try
                {
                    currentStatus.ParentPath = path;
                    currentStatus.ParentVariable = variable;
                    currentStatus.ParentName = fullVariableName;

                    // As with objects, the item is looked up in the enclosing packet's container.
                    comm = GetCommFromVar(fullVariableName, topStatus.ParentComm);

                    if (comm == null)
                    {
                        string msg = "Error in object (" + fullVariableName + ") is null.";
                        doc.DebugOut(msg);
                        return;
                    }

                    comm.Tag = fullVariableName;

                    if (comm is IContainerComm)
                    {
                        if (comm is IGeometryComm)
                        {
                            IGeometryComm gcomm = comm as IGeometryComm;
                            // Servers and rack builders are not re-parented to the room here, so
                            // any placement they already have is kept.
                            if(m_room != null && !(gcomm is Server) && !(gcomm is RackBuilder))
                                (gcomm).SetParentGeometryComm(m_room);
                            // As for objects, ParentComm ends up on the Legacy child, so later
                            // field lines of this item are resolved there.
                            ILegacyContainer legacy = new LegacyContainer();
                            legacy.Name = "Legacy";
                            gcomm.Add(legacy);
                            comm.Tag = fullVariableName;
                            comm = legacy;

                        }

                        currentStatus.ParentComm = comm as IContainerComm;
                    }
                    else
                    {
                        if (comm is DoubleComm)
                        {
                            DoubleComm dcomm = (DoubleComm)comm;
                            // The cast throws unless the parsed value is a boxed double; the catch
                            // below turns that into a debug message.
                            dcomm.Value = (double)variable; //it should be double, if not a real Exception

                            // Description collects a running trace of each value, which helps when
                            // comparing converted output with the legacy text.
                            dcomm.Description += "; value=" + variable;

                            // This scale factor divides later values flagged "convert", so it has
                            // to be read before them; a value of 0 gives infinity or NaN.
                            if(fullVariableName == "convertGraphLength")
                            {
                                m_graphicsConvert = dcomm.Value;
                            }


                            // This records the double so a later unit line can reach it. The unit
                            // is applied here only when a unit line for this name has already been
                            // stored in this packet.
                            if ((!string.IsNullOrEmpty(dcomm.Quantity)) &&
                                 (currentStatus != null))
                            {
                                //add to dictionary for later unit assignment
                                currentStatus.QuantityDoubles[fullVariableName] = dcomm;

                                //apply unit conversion
                                if (currentStatus.UnitsValues.ContainsKey(fullVariableName))
                                {
                                    double temp = dcomm.Value;

                                    if(extraInfo == "convert")
                                    {                                       
                                        // Example: a stored value of 500 with m_graphicsConvert
                                        // 100 gives a preferred value of 5. The stored Value
                                        // itself stays 500.
                                        temp /= m_graphicsConvert;
                                    }

                                    // The quantity text must be a key of m_commQuantityToQuantity;
                                    // otherwise the indexer throws, and the catch below logs it.
                                    Quantities quantity = m_commQuantityToQuantity[dcomm.Quantity];

                                    // The stored index selects one entry of this quantity's unit
                                    // list; an index outside the list throws.
                                    string unit = m_quantityToUnits[quantity][currentStatus.UnitsValues[fullVariableName]];
                                    dcomm.PreferredUnits = unit;
                                    dcomm.PreferredValue = temp;
                                    dcomm.Description += "; unit=" + (currentStatus.UnitsValues[fullVariableName]);
                                    // UnitsData was written by the unit line together with
                                    // UnitsValues, so it is present whenever UnitsValues has this
                                    // key.
                                    dcomm.Description += currentStatus.UnitsData[fullVariableName];
                                }
                            }


                            // Without its own container the item borrows the enclosing packet's
                            // container and is added there once.
                            if (currentStatus.ParentComm == null && 
                                currentStatus.ParentPacket.ParentComm != null)
                            {
                                currentStatus.ParentComm = currentStatus.ParentPacket.ParentComm;
                                if (!currentStatus.ParentComm.Contains(dcomm))
                                {
                                    currentStatus.ParentComm.Add(dcomm);
                                }
                            }
                        }
                        else
                        { 
                            // Non-double leaves follow the same borrowing rule as doubles, without
                            // any value handling.
                            if (currentStatus.ParentComm == null &&
                                currentStatus.ParentPacket.ParentComm != null)
                            {
                                currentStatus.ParentComm = currentStatus.ParentPacket.ParentComm;
                                if (!currentStatus.ParentComm.Contains(comm))
                                {
                                    currentStatus.ParentComm.Add(comm);
                                }
                            }
                        }

                        // A leaf that the borrowing step left without a parent goes into the
                        // packet's container, or failing that into the enclosing packet's
                        // container.
                        if (comm.Parent == null)
                        {
                            if (currentStatus.ParentComm != null)
                            {
                                currentStatus.ParentComm.Add(comm);
                            }
                            else if (currentStatus.ParentPacket.ParentComm != null)
                            {
                                currentStatus.ParentPacket.ParentComm.Add(comm);
                            }
                        }

                        // A fresh wrapper per item means items of one iteration never share a
                        // container.
                        currentStatus.ParentComm = new SimpleContainerComm();
                        currentStatus.ParentComm.Add(comm);
                    }

                    // Later lines of this iteration go through the general path against the
                    // container set above.
                    currentStatus.Status = LocalAction.InsideIteration;
                    return;
                }
                catch(Exception ex)
                {
                    // Every exception in the iteration branch is reported with this same text,
                    // whatever its cause.
                    string msg = "Error in object (" + fullVariableName + ") is null.";
                    doc.DebugOut(msg);
                }
            }

            //ensure that something added has correct structure.
            IContainerComm structureContainer = currentStatus.ParentComm;

            // All four conditions must hold for intermediate containers to be created. Inside
            // arrays, in packets without a ParentName, and for the opening name itself,
            // structureContainer stays the packet's own container.
            if (currentStatus.Status != LocalAction.InsideArray && 
                !string.IsNullOrEmpty(currentStatus.ParentName) && 
                fullVariableName.StartsWith(currentStatus.ParentName) &&
                fullVariableName != currentStatus.ParentName)
            {
                // Example: parent "rack" and name "rack.a.b.c" give diff "a.b.c"; containers "a"
                // and "b" are ensured and "c" is the leaf.
                string diff = fullVariableName.Substring(currentStatus.ParentName.Length +1);

                // A single segment needs no intermediate container, so structureContainer stays
                // the packet's container.
                if(diff.Contains("."))
                {
                    // The first segment is handled here and the middle segments in the loop; the
                    // last segment is left for GetCommFromVar to resolve inside the container
                    // reached.
                    string[] diffPath = diff.Split('.');
                    if(structureContainer.GetChildByName(diffPath[0]) == null)
                    {
                        SimpleContainerComm subcomm = new SimpleContainerComm();
                        subcomm.Name = diffPath[0];
                        structureContainer.Add(subcomm);
                        structureContainer = subcomm;
                    }
                    else
                    {
                        ICommBase id = structureContainer.GetChildByName(diffPath[0]);
                        if (id is IContainerComm)
                        {
                            structureContainer = id as IContainerComm;
                        }
                    }

                    // Example: diffPath {"a","b","c"} runs the loop only for i = 1, so it ensures
                    // "b" under "a"; "c" is never created here.
                    for (int i = 1; i < diffPath.Length - 1; i++)
                    {
                        if (structureContainer.GetChildByName(diffPath[i]) == null)
                        {
                            SimpleContainerComm subcomm = new SimpleContainerComm();
                            subcomm.Name = diffPath[i];
                            structureContainer.Add(subcomm);
                            structureContainer = subcomm;
                        }
                        else
                        {
                            ICommBase id = structureContainer.GetChildByName(diffPath[i]);
                            // A child with the same name that is not a container is passed over,
                            // and the search goes on from the current container.
                            if (id is IContainerComm)
                            {
                                structureContainer = id as IContainerComm;
                            }
                        }
                    }
                }
            }

            if (structureContainer == null)
            {
                structureContainer = currentStatus.ParentComm;
            }

            //modify existing object
            if (action.ToLower() == "arraylist") action = "list";
            comm = null;
            switch (action)
            {
                case "assignment":
                    // The leaf is resolved in the container reached by the structure step, which
                    // is why that step runs before the switch.
                    comm = GetCommFromVar(fullVariableName, structureContainer);

                    if (comm == null)
                    {
                        string msg =
                            string.Format("Error in assignment comm (" + fullVariableName + ") is null.");
                        doc.DebugOut(msg);
                        return;
                    }

                    // Each assignment appends to Description, so a name assigned twice carries
                    // both traces.
                    comm.Description += "; oldName=" + fullVariableName;
                    // Line number and raw text from StreamData are added so a wrong value can be
                    // traced to the line it came from.
                    comm.Description += "; lineno=" + StreamData.GetLastLineNumber();
                    comm.Description += "; stream=" + StreamData.GetLastLine();
                    currentStatus.LastComm = comm;

                    if (variable == null)
                    {
                        string msg =
                            string.Format("Error in assignment variable (" + fullVariableName + ") is null.");
                        doc.DebugOut(msg);
                        return;
                    }

                    // Branch order matters. A string goes to a StringComm first, and any other
                    // non-null value reaches a StringComm only through the catch-all branch
                    // further down, where ToString is used.
                    if ((comm as StringComm) != null && variable is string)
                    {
                        StringComm ocomm = comm as StringComm;
                        ocomm.Value = (string)variable;
                    }
                    else if((comm as BoolComm) != null && variable is bool)
                    {
                        BoolComm ocomm = comm as BoolComm;
                        ocomm.Value = (bool)variable;
                    }
                    else if ((comm as BoolComm) != null && variable is int)
                    {
                        // Integer flags map to booleans: 0 gives false and every other value gives
                        // true.
                        BoolComm ocomm = comm as BoolComm;
                        if ((int)variable == 0) ocomm.Value = false;
                        else ocomm.Value = true;
                    }
                    else if ((comm as IntegerComm) != null && variable is int)
                    {
                        IntegerComm ocomm = comm as IntegerComm;
                        ocomm.Value = (int)variable;

                        //set system model default unit for module
                        if(comm.Parent.Name== "Units Module" && !string.IsNullOrEmpty(extraInfo) && variable is int)
                        {
                            Quantities quantity = (Quantities)Enum.Parse(typeof(Quantities), extraInfo);
                            // Only the default-unit table changes here; the unit tables of the
                            // open packets are left alone.
                            m_quantityDefaultUnits[quantity] = (int)variable;
                        }
                    }
                    else if((comm is DoubleComm) && variable is double )
                    {
                        DoubleComm dcomm = (DoubleComm)comm;
                        dcomm.Value = (double)variable;
                        dcomm.Description += "; value=" + variable;

                        if (fullVariableName == "convertGraphLength")
                        {
                            m_graphicsConvert = dcomm.Value;
                        }

                        //assuming quantity has to refer by name with local quanity not assigned.
                        if (string.IsNullOrEmpty(dcomm.Quantity) &&
                            !string.IsNullOrEmpty(extraInfo))
                        {
                            // extraInfo becomes the quantity only when it is a known quantity
                            // name, so other extra text such as "convert" is not taken as a
                            // quantity.
                            if (m_commQuantityToQuantity.ContainsKey(extraInfo))
                            {
                                dcomm.Quantity = extraInfo;
                            }
                        }

                        if (!string.IsNullOrEmpty(dcomm.Quantity) &&
                            (currentStatus != null))
                        {
                            //add to dictionary for later unit assignment
                            currentStatus.QuantityDoubles[fullVariableName] = dcomm;

                            // A unit given for this name in the current packet wins over one
                            // inherited from the parent packet.
                            if (currentStatus.UnitsValues.ContainsKey(fullVariableName) ||
                                (currentStatus.ParentPacket != null && currentStatus.ParentPacket.UnitsValues.ContainsKey(fullVariableName)))
                            {
                                // Unit conversion reads only the stored unit index; the
                                // default-unit table set for the Units Module is not consulted
                                // here.
                                double temp = dcomm.Value;

                                // Example: a stored 2000 with convertGraphLength 1000 gives a
                                // preferred value of 2.
                                if (extraInfo == "convert")
                                {
                                    temp /= m_graphicsConvert;
                                }

                                Quantities quantity = m_commQuantityToQuantity[dcomm.Quantity];
                                string unit = "";
                                string unitStr = "";
                                string unitData = "";
                                // The current packet's tables are checked first, so its
                                // UnitsValues and UnitsData are used together and never mixed with
                                // the parent's.
                                if (currentStatus.UnitsValues.ContainsKey(fullVariableName))
                                {
                                    unit = m_quantityToUnits[quantity][currentStatus.UnitsValues[fullVariableName]];
                                    unitStr = currentStatus.UnitsValues[fullVariableName].ToString();
                                    unitData = currentStatus.UnitsData[fullVariableName];                                    
                                }
                                else //use default supplied by parent
                                {
                                    // The parent's UnitsData must hold the same key, as
                                    // unit_assignment writes both tables together.
                                    unit = m_quantityToUnits[quantity][currentStatus.ParentPacket.UnitsValues[fullVariableName]];
                                    unitStr = currentStatus.ParentPacket.UnitsValues[fullVariableName].ToString();
                                    unitData = currentStatus.ParentPacket.UnitsData[fullVariableName];                                    
                                }

                                dcomm.PreferredUnits = unit;
                                dcomm.PreferredValue = temp;
                                dcomm.Description += "; unit=" + unitStr + unitData;
                            }
                        }
                    }
                    else if ((comm as StringComm) != null)
                    {
                        // variable is non-null here, because a null value returned earlier.
                        StringComm ocomm = comm as StringComm;
                        ocomm.Value = variable.ToString();
                    }
                    else if ((comm as ColorComm) != null && variable is Color)
                    {
                        ColorComm ocomm = comm as ColorComm;
                        // Only a System.Drawing.Color value is accepted for a ColorComm; any other
                        // value type goes to the error message below.
                        ocomm.SetFromSystemColor((Color)variable);
                    }
                    else
                    {
                        // This also covers type mismatches such as a string value for a BoolComm;
                        // the target is left unchanged.
                        string msg = string.Format("Error in assignment (" + fullVariableName + ").");
                        doc.DebugOut(msg);
                    }
                    break;
                // A unit line either applies to a value already read, or is kept by name until the
                // value is assigned.
                case "unit_assignment":
                    // extraInfo carries the full variable name that the unit belongs to, the same
                    // key used by QuantityDoubles.
                    DoubleComm matchingDoubleComm = null;
                    if (currentStatus != null)
                    {
                        // A value already read takes the unit at once; otherwise the unit is
                        // stored by name so that the assignment of that value can apply it.
                        if (currentStatus.QuantityDoubles.ContainsKey(extraInfo))
                        {
                            matchingDoubleComm = currentStatus.QuantityDoubles[extraInfo];
                        }
                        else
                        {
                            // A second unit line for the same name overwrites both the stored
                            // trace and the stored index.
                            currentStatus.UnitsData[extraInfo] = "; unitline=" + StreamData.GetLastLineNumber() + "; unitraw=" + StreamData.GetLastLine();

                            if (variable is int)
                            {
                                // Altitude units use their own index list, mapped onto length unit
                                // indexes before lookup.
                                if(name == "Altitude Units")
                                {
                                    // The altitude index must be within
                                    // m_altitudeIndexToLengthIndex; otherwise the lookup throws.
                                    currentStatus.UnitsValues[extraInfo] = m_altitudeIndexToLengthIndex[(int)variable];
                                }
                                else
                                {
                                    currentStatus.UnitsValues[extraInfo] = (int)variable;
                                }
                            }
                            else if (variable is string)
                            {
                                // Text units are resolved through the length unit names; a name
                                // not in that table throws KeyNotFoundException.
                                currentStatus.UnitsValues[extraInfo] = m_lengthUnitToIndex[(string)variable];
                            }
                        }
                    }

                    // When the unit was only stored for later, matchingDoubleComm is null and the
                    // Error3 message is also written.
                    if (matchingDoubleComm != null &&
                        !string.IsNullOrEmpty(matchingDoubleComm.Quantity))
                    {
                        // The index is resolved in the same way as for stored units: by length
                        // unit name for text, through the altitude table for altitude, and used as
                        // given otherwise.
                        int index = 0;
                        if (variable is string)
                        {
                            index = m_lengthUnitToIndex[(string)variable];
                        }
                        else //is an index already of a table or list or something
                        {
                            if (name == "Altitude Units")
                            {
                                index = m_altitudeIndexToLengthIndex[(int)variable];
                            }
                            else
                            {
                                index = (int)variable;
                            }
                        }

                        // PreferredValue gets the raw value here, with no division by
                        // m_graphicsConvert, unlike the assignment path for values flagged
                        // "convert".
                        double rawValue = matchingDoubleComm.Value;
                        Quantities quantity = m_commQuantityToQuantity[matchingDoubleComm.Quantity];
                        // The index has to be within the unit list of this quantity, otherwise the
                        // lookup throws.
                        string unit = m_quantityToUnits[quantity][index];
                        matchingDoubleComm.PreferredUnits = unit;
                        matchingDoubleComm.PreferredValue = rawValue;
                        // The raw variable is written into Description, so a text unit name
                        // appears as text and an index as a number.
                        matchingDoubleComm.Description += "; unit=" + variable;
                        matchingDoubleComm.Description += string.Format("; unitline={0}; unitraw={1}; Success;",
                                                            StreamData.GetLastLineNumber(), StreamData.GetLastLine());
                    }
                    else
                    {
                        string msg = "Error3 in unit_assignment (" + fullVariableName + ") ("+extraInfo+").";
                        doc.DebugOut(msg);
                    }
                    break;
                case "list":
                    // List and object lines only locate the item in the structure container and
                    // tag it with its full name; its fields come in later lines.
                    comm = GetCommFromVar(fullVariableName, structureContainer);
                    if (comm == null)
                    {
                        string msg =
                            string.Format("Error in list (" + fullVariableName + ") is null.");
                        doc.DebugOut(msg);
                        return;
                    }

                    comm.Tag = fullVariableName;
                    break;
                case "object":
                    // If the lookup fails, the containers already made by the structure step stay
                    // in the tree.
                    comm = GetCommFromVar(fullVariableName, structureContainer);
                    if (comm == null)
                    {
                        string msg = "Error in object (" + fullVariableName + ") is null.";
                        doc.DebugOut(msg);
                        return;
                    }
                    comm.Tag = fullVariableName;
                    break;

                // Unknown actions change nothing in the switch, although the structure step above
                // may already have added intermediate containers.
                default:
                    //do nothing
                    break;
            }
        }
    }
}

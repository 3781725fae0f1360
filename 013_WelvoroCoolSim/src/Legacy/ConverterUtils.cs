/*
 * Holds process-wide conversion tables and registers a comm factory callback. The static
 * constructor builds all of it once, before any member of the class is used. The constructor hands
 * converterCommHandler to CommFactory along with this assembly, and the handler builds comm
 * objects from a type name through reflection. It then fills paired quantity-to-comm-name maps, a
 * length-unit index map and per-quantity lists of unit names. The order of each list is what turns
 * a numeric unit index into a name. ConvertUnits reads those lists to turn a quantity name and an
 * index into a unit string, and returns an empty string when the quantity has no list.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;

namespace Welvoro.CoolSim.Legacy
{
    /// <summary>
    /// Utility classes for Data Parser
    /// </summary>
    public partial class ConverterUtils
    {
        /// <summary>
        /// Unit names for each quantity, in a fixed order; a position in a list is the unit index
        /// that ConvertUnits takes. The field is public and mutable, so reordering a list changes
        /// which name every index yields.
        /// </summary>
        public static Dictionary<Quantities, List<String>> m_quantityToUnits = null;

        /// <summary>
        /// Enum-to-name map that mirrors m_commQuantityToQuantity entry for entry, so both must
        /// change together when a quantity is added.
        /// </summary>
        static private Dictionary<ConverterUtils.Quantities, String> m_quantityToCommQuantity = null;

        static private Dictionary<String, ConverterUtils.Quantities> m_commQuantityToQuantity = null;

        static private Dictionary<String, ICommBase> m_variableToComm = null;

        static private Dictionary<string, ICommBase> m_seedCommMap = null;

        /// <summary>
        /// Maps length-unit words to positions in the Length unit list, e.g. "inch" gives 1, which
        /// ConvertUnits("Length", 1) turns into "in".
        /// </summary>
        static private Dictionary<String, int> m_lengthUnitToIndex = null;

        /// <summary>
        /// Four-entry index table filled by the static constructor; valid indices are 0 to 3.
        /// </summary>
        static private int[] m_altitudeIndexToLengthIndex = null;

        /// <summary>
        /// Created empty by the static constructor; no default unit is registered in this class.
        /// </summary>
        static private Dictionary<ConverterUtils.Quantities, int> m_quantityDefaultUnits = null;

        static Stack<IContainerComm> m_lastParent;

        static Stack<DoubleComm> m_waitingForUnits;

        static Stack<List<String>> m_loopStack;

        static CreateCommHandler m_commHandler;

        static Stack<ConverterUtils.InfoPacket> m_parseStatus;

        static ConverterUtils.InfoPacket m_lastInfoPacket;

        static String m_lastStatus;

        static private Welvoro.CoolSim.Comms.Room m_room = null;

        static private double m_graphicsConvert;

        /// <summary>
        /// Initialized at its declaration, which runs before the static constructor body.
        /// </summary>
        static Dictionary<String, ConverterUtils.InfoPacket> m_containerDictionary = new Dictionary<String, ConverterUtils.InfoPacket>();

        static ConverterUtils()
        {
            // Register the Comm handler
            m_parseStatus = new Stack<InfoPacket>();
            // Keeping the delegate in a static field keeps the instance registered with
            // CommFactory referenced for the life of the process.
            m_commHandler = new CreateCommHandler(converterCommHandler);
            // Registration comes first in the constructor, ahead of the table building below.
            CommFactory.AddFactory(m_commHandler, Assembly.GetExecutingAssembly());
            ConverterUtils.m_variableToComm = new Dictionary< String, ICommBase >();
            ConverterUtils.m_seedCommMap = new Dictionary<string, ICommBase>();
            ConverterUtils.m_lastParent = new Stack<IContainerComm>();
            ConverterUtils.m_waitingForUnits = new Stack<DoubleComm>();
            m_loopStack = new Stack<List<string>>();
            // Seeds the loop stack with one empty list so it starts non-empty and a Peek succeeds
            // before any push.
            m_loopStack.Push(new List<string>());
            m_quantityDefaultUnits = new Dictionary<ConverterUtils.Quantities, int>();
            
            m_quantityToCommQuantity = new Dictionary<Quantities, string>();
            // Only FlowRate is stored under a name that differs from its enum name
            // ("VolumeFlowRate"); every other quantity uses its own enum name, and Unknown is
            // paired too.
            m_quantityToCommQuantity[Quantities.CoolingCapacity] = "CoolingCapacity";
            m_quantityToCommQuantity[Quantities.FlowRate] = "VolumeFlowRate";
            m_quantityToCommQuantity[Quantities.HeatLoad] = "HeatLoad";
            m_quantityToCommQuantity[Quantities.Power] = "Power";
            m_quantityToCommQuantity[Quantities.Length] = "Length";
            m_quantityToCommQuantity[Quantities.Pressure] = "Pressure";
            m_quantityToCommQuantity[Quantities.Temperature] = "Temperature";
            m_quantityToCommQuantity[Quantities.RelativeTemperature] = "RelativeTemperature";
            m_quantityToCommQuantity[Quantities.Velocity] = "Velocity";
            m_quantityToCommQuantity[Quantities.WallThermalResistance] = "WallThermalResistance";
            m_quantityToCommQuantity[Quantities.Density] = "Density";
            m_quantityToCommQuantity[Quantities.Area] = "Area";
            m_quantityToCommQuantity[Quantities.Unknown] = "";

            m_commQuantityToQuantity = new Dictionary<string, Quantities>();
            // Inverse of the map above, so a round trip such as FlowRate to "VolumeFlowRate" and
            // back returns FlowRate.
            m_commQuantityToQuantity["VolumeFlowRate"] = Quantities.FlowRate;
            m_commQuantityToQuantity["HeatLoad"] = Quantities.HeatLoad;
            m_commQuantityToQuantity["Power"] = Quantities.Power;
            m_commQuantityToQuantity["CoolingCapacity"] = Quantities.CoolingCapacity;
            m_commQuantityToQuantity["Length"] = Quantities.Length;
            m_commQuantityToQuantity["Pressure"] = Quantities.Pressure;
            m_commQuantityToQuantity["Temperature"] = Quantities.Temperature;
            m_commQuantityToQuantity["RelativeTemperature"] =
                Quantities.RelativeTemperature;
            m_commQuantityToQuantity["Velocity"] = Quantities.Velocity;
            m_commQuantityToQuantity["WallThermalResistance"] = Quantities.WallThermalResistance;
            m_commQuantityToQuantity["Density"] = Quantities.Density;
            m_commQuantityToQuantity["Area"] = Quantities.Area;
            m_commQuantityToQuantity[""] = Quantities.Unknown;

            m_lengthUnitToIndex = new Dictionary<string, int>();
            // Values are positions in the Length unit list built below (ft, in, m, cm, mm, km,
            // mi), so feet goes to 0, which is "ft", and m goes to 2, which is "m".
            m_lengthUnitToIndex["feet"] = 0;
            m_lengthUnitToIndex["inch"] = 1;
            m_lengthUnitToIndex["cm"] = 3;
            m_lengthUnitToIndex["mm"] = 4;
            m_lengthUnitToIndex["m"] = 2;
            
            m_altitudeIndexToLengthIndex = new int[4];
            m_altitudeIndexToLengthIndex[0] = 2;
            m_altitudeIndexToLengthIndex[1] = 5;
            m_altitudeIndexToLengthIndex[2] = 0;
            m_altitudeIndexToLengthIndex[3] = 6;

            // Create quantity to unit (strings) map
            m_quantityToUnits = new Dictionary<Quantities, List<String>>();
            // Length holds seven names, and positions 5 and 6 ("km", "mi") have no word in
            // m_lengthUnitToIndex.
            m_quantityToUnits[Quantities.Length] = new List<String>();
            m_quantityToUnits[Quantities.Length].Add("ft");
            m_quantityToUnits[Quantities.Length].Add("in");
            m_quantityToUnits[Quantities.Length].Add("m");
            m_quantityToUnits[Quantities.Length].Add("cm");
            m_quantityToUnits[Quantities.Length].Add("mm");
            m_quantityToUnits[Quantities.Length].Add("km");
            m_quantityToUnits[Quantities.Length].Add("mi");

            m_quantityToUnits[Quantities.Temperature] = new List<String>();
            // Temperature and RelativeTemperature get separate lists holding the same four names
            // in the same order, so one index names the same unit for both.
            m_quantityToUnits[Quantities.Temperature].Add("F");
            m_quantityToUnits[Quantities.Temperature].Add("K");
            m_quantityToUnits[Quantities.Temperature].Add("C");
            m_quantityToUnits[Quantities.Temperature].Add("R");
            
            m_quantityToUnits[Quantities.FlowRate] = new List<String>();
            m_quantityToUnits[Quantities.FlowRate].Add("cfm");
            m_quantityToUnits[Quantities.FlowRate].Add("m3/s");
            
            m_quantityToUnits[Quantities.CoolingCapacity] = new List<String>();
            // CoolingCapacity, HeatLoad and Power are given identical seven-name lists, so index
            // 4, for example, gives "Btu/h" for all three.
            m_quantityToUnits[Quantities.CoolingCapacity].Add("kW");
            m_quantityToUnits[Quantities.CoolingCapacity].Add("W");
            m_quantityToUnits[Quantities.CoolingCapacity].Add("ft-lbf/s");
            m_quantityToUnits[Quantities.CoolingCapacity].Add("hp");
            m_quantityToUnits[Quantities.CoolingCapacity].Add("Btu/h");
            m_quantityToUnits[Quantities.CoolingCapacity].Add("erg/s");
            m_quantityToUnits[Quantities.CoolingCapacity].Add("ton");
            
            m_quantityToUnits[Quantities.HeatLoad] = new List<String>();
            m_quantityToUnits[Quantities.HeatLoad].Add("kW");
            m_quantityToUnits[Quantities.HeatLoad].Add("W");
            m_quantityToUnits[Quantities.HeatLoad].Add("ft-lbf/s");
            m_quantityToUnits[Quantities.HeatLoad].Add("hp");
            m_quantityToUnits[Quantities.HeatLoad].Add("Btu/h");
            m_quantityToUnits[Quantities.HeatLoad].Add("erg/s");
            m_quantityToUnits[Quantities.HeatLoad].Add("ton");
            
            m_quantityToUnits[Quantities.Power] = new List<String>();
            m_quantityToUnits[Quantities.Power].Add("kW");
            m_quantityToUnits[Quantities.Power].Add("W");
            m_quantityToUnits[Quantities.Power].Add("ft-lbf/s");
            m_quantityToUnits[Quantities.Power].Add("hp");
            m_quantityToUnits[Quantities.Power].Add("Btu/h");
            m_quantityToUnits[Quantities.Power].Add("erg/s");
            m_quantityToUnits[Quantities.Power].Add("ton");
            
            m_quantityToUnits[Quantities.Pressure] = new List<String>();
            // One pressure name contains a space ("in H2O"), so any code that compares unit
            // strings must keep it.
            m_quantityToUnits[Quantities.Pressure].Add("in H2O");
            m_quantityToUnits[Quantities.Pressure].Add("Pa");
            m_quantityToUnits[Quantities.Pressure].Add("lbf/ft2");
            
            m_quantityToUnits[Quantities.Velocity] = new List<String>();
            m_quantityToUnits[Quantities.Velocity].Add("ft/min");
            m_quantityToUnits[Quantities.Velocity].Add("m/s");
            m_quantityToUnits[Quantities.Velocity].Add("ft/s");

            m_quantityToUnits[Quantities.WallThermalResistance] = new List<String>();
            m_quantityToUnits[Quantities.WallThermalResistance].Add("h-ft2-F/Btu");
            m_quantityToUnits[Quantities.WallThermalResistance].Add("m2-K/W");

            m_quantityToUnits[Quantities.Density] = new List<String>();
            m_quantityToUnits[Quantities.Density].Add("lbm/ft3");
            m_quantityToUnits[Quantities.Density].Add("kg/m3");
            
            m_quantityToUnits[Quantities.RelativeTemperature] = new List<String>();
            m_quantityToUnits[Quantities.RelativeTemperature].Add("F");
            m_quantityToUnits[Quantities.RelativeTemperature].Add("K");
            m_quantityToUnits[Quantities.RelativeTemperature].Add("C");
            m_quantityToUnits[Quantities.RelativeTemperature].Add("R");
        }

        public static ICommBase converterCommHandler(string type)
        {
            ICommBase comm = null;
            // Type.GetType returns null when no type matches, and resolves names without an
            // assembly qualifier only against this assembly and the core library. If the
            // constructed object does not implement ICommBase, the cast throws
            // InvalidCastException.
            Type objectType = Type.GetType(type);
            if (objectType != null)
            {
                // The object is built with its public parameterless constructor; a type without
                // one gives null.
                comm = (ICommBase)objectType.GetConstructor(Type.EmptyTypes)?.Invoke(null);
            }
            return comm;
        }

        /// <summary>
        /// Returns the name at unitIndex in the quantity's unit list, e.g. ("Pressure", 1) gives
        /// "Pa" and ("Velocity", 0) gives "ft/min". unitIndex must lie between 0 and the list count
        /// minus one, because the List indexer throws ArgumentOutOfRangeException otherwise.
        /// </summary>
        public static String ConvertUnits(string quantity, int unitIndex)
        {
            String unitName = String.Empty;

            // The exact, case-sensitive name check guards Enum.Parse, so "pressure" or a numeric
            // string such as "3" yields an empty string instead of being parsed. Area and Unknown
            // pass the name check but have no unit list, so they also yield an empty string.
            if ((Enum.GetNames(typeof(Quantities)).Contains(quantity)) &&
            (m_quantityToUnits.ContainsKey((ConverterUtils.Quantities)Enum.Parse(
            typeof(ConverterUtils.Quantities), quantity))))
            {
                unitName = m_quantityToUnits[(ConverterUtils.Quantities)Enum.Parse(
                    typeof(ConverterUtils.Quantities), quantity)][unitIndex];
            }

            return unitName;
        }
    }
}

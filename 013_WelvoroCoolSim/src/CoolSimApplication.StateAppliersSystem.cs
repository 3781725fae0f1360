/*
 * Fills a single Defaults applier with built-in property sets for every simulation object kind,
 * and lets saved preferences take the place of individual sets. Each group follows the same path:
 * build an id with GetIdForTypeProps, check the Preferences container under the "General" category
 * with that id, and then either add the stored container renamed to the id or write string values
 * into props and pass them to AddDefaultForType. The props and propTypes dictionaries are shared
 * by every group, so each group's values depend on where the Clear calls sit before it. The Room,
 * CRAC and block sections use nested loops over fixed string sets to give each selector
 * combination its own id. The Defaults and Actions appliers are attached to the root only after
 * the last group, and the root is then added to the current application.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.CoolSim.Actions;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.StateAppliers;
using Welvoro.Graphics.Interfaces;
using System.Collections.Generic;
using System.Drawing;
using System.Runtime.Remoting.Messaging;

namespace Welvoro.CoolSim
{
    public partial class CoolSimApplication : MainApplicationComm, IEngineHolder
    {

        /// <summary>
        /// Builds the state-applier tree ("StateAppliers" holding "Main", "Defaults" and
        /// "Actions"), adds it to the application and returns it. Each object kind gets a default
        /// group keyed by its type name plus the selector properties in propTypes; a saved
        /// "General" preference under that key is used instead of the built-in values.
        /// </summary>
        public virtual Welvoro.Comm.Gui.Interfaces.IStateApplierSpecSystem CreateStateAppliersSystem(Comm.Context.ICommContext context)
        {
            // Reused for every group's built-in property values. It must be cleared before each
            // group is filled, or keys from the previous group leak into the next default.
            Dictionary<string, string> props = new Dictionary<string, string>();
            // Reused for the selector properties that go into each group key. It must be cleared
            // before each key is built, or earlier selectors end up in the wrong key.
            Dictionary<string, string> propTypes = new Dictionary<string, string>();
            // The same application object supplies the Preferences container here and receives the
            // finished tree at the end of the method, so both steps act on whichever application
            // the context reports as current.
            IApplicationComm app = context.CurrentApplication;
            // The cast assumes the application is a container with a "Preferences" entry of type
            // PreferencesComm; if it is not, this throws before any defaults are built.
            PreferencesComm prefs = (PreferencesComm)((IContainerComm)app)["Preferences"];

            // The root is declared as the interface type, and that same reference is returned to
            // the caller after it has been added to the application.
            Welvoro.Comm.Gui.Interfaces.IStateApplierSpecSystem stateAppliers;
            stateAppliers = new Welvoro.Comm.Gui.Extensions.StateAppliersSpecSystem();
            stateAppliers.Name = "StateAppliers";
            Comm.Context.StateApplierContainer mainAppliers;

            // Main is the first child attached to the root, ahead of Defaults and Actions. Nothing
            // in this method adds anything to it.
            mainAppliers = new Welvoro.Comm.Context.StateApplierContainer();
            mainAppliers.Name = "Main";
            stateAppliers.Add(mainAppliers);
            Comm.Context.DefaultsStateApplier defaults;

            // Every group below goes into this one applier, whether it comes from preferences or
            // from built-in values. It is not attached to the root until all groups are done, near
            // the end of the method.
            defaults = new Welvoro.Comm.Context.DefaultsStateApplier();
            defaults.Name = "Defaults";

            Welvoro.CoolSim.StateAppliers.ActionsStateApplier actions;
            // Nothing is added to the Actions applier in this method. The only action built here,
            // the room's Edit action, goes into Defaults instead.
            actions = new ActionsStateApplier();
            actions.Name = "Actions";


            // An empty selector set makes the room key depend on the type name alone.
            propTypes.Clear();
            // This room id is used twice: once to register the room default, and again as the
            // TypeGroup of the Room group below. Both therefore name the same id.
            string strRoomGroup = Welvoro.Comm.Context.DefaultsStateApplier.GetIdForTypeProps("Welvoro.CoolSim.Comms.Room", propTypes);
            // Every group uses this check-then-load pattern with the category "General" and the id
            // just computed. A saved preference replaces a default only when its id matches
            // exactly, selectors included.
            if (prefs.HasPreference("General", strRoomGroup, context))
            {
                // The stored preference object is used whole in place of the built-in values,
                // renamed to the group key so it can be found under the same id as a built-in
                // default.
                var room = (IStateApplierContainer)prefs.GetPreferenceObject("General", strRoomGroup, context);
                room.Name = strRoomGroup;
                // A loaded preference is added as a ready-made container. The else branch instead
                // passes the id and the flat props dictionary to AddDefaultForType. Both paths end
                // in the same Defaults applier.
                defaults.Add(room);
            }
            else
            {
                // Values are stored as text with their units inside the string, such as "2.0 ft"
                // or "70.0 F". This method does not parse or check any of them.
                props["Floor Tile Size"] = "2.0 ft";

                props["Supply Plenum Height"] = "1.5 ft";
                props["Return Plenum Height"] = "0.0 ft";
                props["Same For All Walls"] = "True";
                props["All Adjacent Wall Temperature"] = "70.0 F";
                props["All Adjacent Wall Resistance"] = "0.352";
                props["Tile Leakage Percent"] = "0";
                // Sea-level air density, which matches UseAltitude being False below.
                props["Density"] = "1.225 kg/m3"; //Altitude=0
                props["UseAltitude"] = "False";
                // X and Y each get a label type and a start index of 0. Z is given no label
                // entries in this default.
                props["XAxisLabelStartIndex"] = "0";
                props["XAxisLabelType"] = "Alphabet";
                props["ZAxisLabelStartIndex"] = "0";
                props["ZAxisLabelType"] = "Integer";

                // This is registered under the same id that HasPreference was asked about. On any
                // later call where a preference exists under this id, this branch is skipped and
                // none of these values are written.
                defaults.AddDefaultForType(strRoomGroup, props);
            }


            // Clears the room values so they are not copied into the CRAC defaults that follow.
            props.Clear();

            // The room gets an extra type group carrying an "Edit" action. It is added whether or
            // not a room preference exists, so a saved preference never takes the editor action
            // away.
            Welvoro.CoolSim.StateAppliers.TypeGroupStateApplier roomGroup = new TypeGroupStateApplier();
            // Name is the fixed text "Room", while TypeGroup carries the computed room id. If the
            // room selectors change, the id here follows them automatically.
            roomGroup.Name = "Room";
            roomGroup.TypeGroup = strRoomGroup;

            StateAppliers.ActionStateApplier roomActionApplier = new ActionStateApplier();
            roomActionApplier.Name = "Edit";
            // ActionType is a fully qualified type name held in a string, so renaming or moving
            // that class is not caught by the compiler and needs this literal updated by hand.
            roomActionApplier.ActionType = "Welvoro.CoolSim.Actions.ActionOpenEditor";

            roomGroup.Add(roomActionApplier);

            // The Edit group sits in Defaults next to the room default, after it in insertion
            // order, and not in the Actions applier.
            defaults.Add(roomGroup);

            // There are four combinations of raised floor and ceiling return, each with its own
            // CRAC key. Inside every combination, keys that also carry Flow and Ceiling Extension
            // are built as well.
            foreach (var expectRaisedFloor in new string[] { bool.TrueString, bool.FalseString })
            {
                // The two loops visit the pairs in this order: True/True, True/False, False/True,
                // False/False. Each pair produces one base CRAC id and then six more in the nested
                // loop, seven ids per pair.
                foreach (var expectedCeilingReturn in new string[] { bool.TrueString, bool.FalseString })
                {
                    // Both dictionaries are cleared at the top of each pair, because the previous
                    // pair's nested loop leaves its Upflow values and selectors behind.
                    props.Clear();
                    propTypes.Clear();

                    // These selector values are bool.TrueString and bool.FalseString ("True" and
                    // "False"), so any lookup has to use the same spelling and case.
                    propTypes["ExpectRaisedFloor"] = expectRaisedFloor;
                    propTypes["ExpectCeilingReturn"] = expectedCeilingReturn;
                    // The base id carries only these two selectors. For example, the first pass
                    // builds it from ExpectRaisedFloor "True" and ExpectCeilingReturn "True".
                    string strCracGroup = Welvoro.Comm.Context.DefaultsStateApplier.GetIdForTypeProps("Welvoro.CoolSim.Comms.Crac", propTypes);
                    // The base id and the six ids built below differ, so a preference saved for
                    // one of them does not replace the others.
                    if (prefs.HasPreference("General", strCracGroup, context))
                    {
                        var crac = (IStateApplierContainer)prefs.GetPreferenceObject("General", strCracGroup, context);
                        crac.Name = strCracGroup;
                        defaults.Add(crac);
                    }
                    else
                    {
                        // Starting values. Both branches below overwrite all of them, so these
                        // only matter if the branches are changed.
                        string strFlow = "Frontflow";
                        string ceilingExt = expectedCeilingReturn;
                        string directionX = "0";
                        string directionY = "0";
                        string directionZ = "1";

                        // With a raised floor the unit is Downflow, with flow straight down (Y =
                        // -1). Without one it is Frontflow. The two ceiling-return sub-branches
                        // differ only in Ceiling Extension.
                        if (expectRaisedFloor == bool.TrueString)
                        {
                            // Example: the pair True/False takes this else-path and gives Downflow
                            // with Ceiling Extension "False" and direction (0, -1, 0). The pair
                            // True/True gives the same values but with Ceiling Extension "True".
                            if (expectedCeilingReturn == bool.TrueString)
                            {
                                strFlow = "Downflow";
                                ceilingExt = bool.TrueString;
                                directionX = "0";
                                directionY = "-1";
                                directionZ = "0";
                            }
                            else
                            {
                                strFlow = "Downflow";
                                ceilingExt = bool.FalseString;
                                directionX = "0";
                                directionY = "-1";
                                directionZ = "0";
                            }
                        }
                        else
                        {
                            // With no raised floor, Ceiling Extension is "False" for either
                            // ceiling-return value. For example, the pair False/True gives
                            // Frontflow with Ceiling Extension "False".
                            strFlow = "Frontflow";
                            ceilingExt = bool.FalseString;
                            directionX = "0";
                            directionY = "0";
                            directionZ = "1";
                        }
                        // strFlow is only ever "Frontflow" or "Downflow" here, so the "Upflow"
                        // case in the switch below is never reached from this block.
                        props["Flow"] = strFlow;
                        // The selector values are also written as properties, so each base default
                        // carries the same ExpectRaisedFloor and ExpectCeilingReturn text that its
                        // id was built from.
                        props["ExpectCeilingReturn"] = expectedCeilingReturn;
                        props["ExpectRaisedFloor"] = expectRaisedFloor;
                        // Every CRAC default written in this method uses this same RGBA of (0, 0,
                        // 0.75, 1.0).
                        props["Color.R"] = "0.0";
                        props["Color.G"] = "0.0";
                        props["Color.B"] = "0.75";
                        props["Color.A"] = "1.0";
                        // Fan On "False" with Coil On "True" is shared by every CRAC default here.
                        // The supplemental cooler default below differs and sets Fan On to "True".
                        props["Fan On"] = "False";
                        props["Coil On"] = "True";
                        props["Ceiling Extension"] = ceilingExt;
                        // The 75 F thermostat and 20 F drop are repeated unchanged in every CRAC
                        // variant. Supply Temperature is written per case in the switch, and every
                        // case uses 60 F.
                        props["Thermostat Temperature"] = "75 F";
                        props["Temperature Drop"] = "20 F";
                        // MakerName "User Defined" also appears in the rack-row default, so both
                        // object kinds start with the same maker text.
                        props["MakerName"] = "User Defined";
                        props["Flow Direction.X"] = directionX;
                        props["Flow Direction.Y"] = directionY;
                        props["Flow Direction.Z"] = directionZ;

                        // This switch overrides the flow direction set just above. Frontflow ends
                        // up pointing -Z, although the branch above set +Z.
                        switch (strFlow)
                        {
                            case "Frontflow":
                                // Frontflow has the larger flow rate of the two reachable cases:
                                // 4000 cfm against 3200 cfm for Downflow. Its capacity is the
                                // smaller one: 17.59 kW against 28 kW.
                                props["Flow Rate"] = "4000 cfm";
                                props["Cooling Capacity"] = "17.59 kW";
                                props["Supply Temperature"] = "60 F";

                                // Cooling Method is the same "3" in every CRAC default written in
                                // this method.
                                props["Cooling Method"] = "3";
                                // Sizes are in metres: 0.3048 m is 1 ft, 1.8288 m is 6 ft and
                                // 1.0668 m is 3.5 ft.
                                props["Size.X"] = "0.3048";
                                props["Size.Y"] = "1.8288";
                                props["Size.Z"] = "1.0668";
                                // For Frontflow, Flow Direction and Front Flow Direction are
                                // identical, both (0, 0, -1).
                                props["Flow Direction.X"] = "0";
                                props["Flow Direction.Y"] = "0";
                                props["Flow Direction.Z"] = "-1";
                                props["Front Flow Direction.X"] = "0";
                                props["Front Flow Direction.Y"] = "0";
                                props["Front Flow Direction.Z"] = "-1";
                                break;
                            case "Downflow":
                                props["Cooling Capacity"] = "28 kW";
                                props["Flow Rate"] = "3200 cfm";
                                props["Supply Temperature"] = "60 F";

                                // The same metric sizes written in exponent form: 0.889 m, 1.8288
                                // m and 1.27 m.
                                props["Size.X"] = "8.890000E-001";
                                props["Size.Y"] = "1.828800E+000";
                                props["Size.Z"] = "1.270000E+000";
                                // For Downflow, both vectors are (0, -1, 0), matching the values
                                // the raised-floor branch wrote before the switch.
                                props["Flow Direction.X"] = "0";
                                props["Flow Direction.Y"] = "-1";
                                props["Flow Direction.Z"] = "0";
                                props["Front Flow Direction.X"] = "0";
                                props["Front Flow Direction.Y"] = "-1";
                                props["Front Flow Direction.Z"] = "0";
                                break;
                            case "Upflow":
                                props["Flow"] = "Upflow";
                                props["ExpectCeilingReturn"] = expectedCeilingReturn;
                                props["ExpectRaisedFloor"] = expectRaisedFloor;
                                props["Color.R"] = "0.0";
                                props["Color.G"] = "0.0";
                                props["Color.B"] = "0.75";
                                props["Color.A"] = "1.0";
                                props["Fan On"] = "False";
                                props["Coil On"] = "True";
                                // The extension is on when there is no raised floor or when there
                                // is a ceiling return.
                                props["Ceiling Extension"] = expectRaisedFloor == bool.FalseString || expectedCeilingReturn == bool.TrueString ? bool.TrueString : bool.FalseString;
                                props["Cooling Method"] = "3";
                                props["Flow Direction.X"] = "0";
                                props["Flow Direction.Y"] = "1";
                                props["Flow Direction.Z"] = "0";
                                props["Front Flow Direction.X"] = "0";
                                props["Front Flow Direction.Y"] = "0";
                                props["Front Flow Direction.Z"] = "1";
                                props["Flow Rate"] = "3200 cfm";
                                props["Thermostat Temperature"] = "75 F";
                                props["Cooling Capacity"] = "25 kW";
                                props["Temperature Drop"] = "20 F";
                                props["Supply Temperature"] = "60 F";

                                props["Size.X"] = "1.2192";
                                props["Size.Y"] = "1.8288";
                                props["Size.Z"] = "0.6096";
                                props["MakerName"] = "User Defined";
                                break;
                            default:
                                break;
                        }
                        // This registers the base id for the current pair. The nested loop then
                        // registers three more defaults for each ceiling-extension value.
                        defaults.AddDefaultForType(strCracGroup, props);
                    }
                    // For each ceiling-extension value, separate keys are built for the Downflow,
                    // Frontflow and Upflow variants. That gives 4 × 2 × 3 = 24 keys, on top of the
                    // 4 keys above that carry no flow selector.
                    foreach (var ceilingExt in new string[] { bool.TrueString, bool.FalseString })
                    {
                        // The key still uses the loop value ceilingExt, but the stored value is
                        // forced to True when there is a raised floor. For example, a raised floor
                        // with ceilingExt "False" gives the key "False" but the value "True".
                        string storedCeilingExt = ceilingExt;
                        if (expectRaisedFloor == bool.TrueString) storedCeilingExt = bool.TrueString;
                        // props is emptied even though the base default above was registered from
                        // it. Each of the three variants rebuilds its values from nothing.
                        props.Clear();
                        propTypes.Clear();

                        // Example of a four-selector id: raised floor "True", ceiling return
                        // "False" and loop value "True" give Flow "Downflow", Ceiling Extension
                        // "True", ExpectRaisedFloor "True" and ExpectCeilingReturn "False".
                        propTypes["Flow"] = "Downflow";
                        propTypes["Ceiling Extension"] = ceilingExt;
                        propTypes["ExpectRaisedFloor"] = expectRaisedFloor;
                        propTypes["ExpectCeilingReturn"] = expectedCeilingReturn;
                        // Reuses strCracGroup; the key from the outer combination has already been
                        // registered by this point.
                        strCracGroup = Welvoro.Comm.Context.DefaultsStateApplier.GetIdForTypeProps("Welvoro.CoolSim.Comms.Crac", propTypes);

                        // This lookup uses the four-selector id, so a preference saved for the
                        // matching base id is not used for this variant.
                        if (prefs.HasPreference("General", strCracGroup, context))
                        {
                            var downFlow = (IStateApplierContainer)prefs.GetPreferenceObject("General", strCracGroup, context);
                            downFlow.Name = strCracGroup;
                            defaults.Add(downFlow);
                        }
                        else
                        {

                            // The Downflow variant repeats the reachable Downflow case above: 28
                            // kW, 3200 cfm, the exponent-form sizes and (0, -1, 0) for both
                            // vectors. The only difference is that Ceiling Extension comes from
                            // storedCeilingExt.
                            props["Flow"] = "Downflow";
                            props["ExpectCeilingReturn"] = expectedCeilingReturn;
                            props["ExpectRaisedFloor"] = expectRaisedFloor;
                            props["Color.R"] = "0.0";
                            props["Color.G"] = "0.0";
                            props["Color.B"] = "0.75";
                            props["Color.A"] = "1.0";
                            props["Fan On"] = "False";
                            props["Coil On"] = "True";
                            // With no raised floor, storedCeilingExt equals the loop value. For
                            // example, the pair False/True with loop value "False" stores "False"
                            // under a key that also says "False".
                            props["Ceiling Extension"] = storedCeilingExt;
                            props["Cooling Method"] = "3";
                            props["Flow Direction.X"] = "0";
                            props["Flow Direction.Y"] = "-1";
                            props["Flow Direction.Z"] = "0";
                            props["Front Flow Direction.X"] = "0";
                            props["Front Flow Direction.Y"] = "-1";
                            props["Front Flow Direction.Z"] = "0";
                            props["Flow Rate"] = "3200 cfm";
                            props["Thermostat Temperature"] = "75 F";
                            props["Cooling Capacity"] = "28 kW";
                            props["Temperature Drop"] = "20 F";
                            props["Supply Temperature"] = "60 F";

                            props["Size.X"] = "8.890000E-001";
                            props["Size.Y"] = "1.828800E+000";
                            props["Size.Z"] = "1.270000E+000";
                            props["MakerName"] = "User Defined";
                            // Two Downflow defaults are registered per pair, one for each
                            // ceiling-extension value, even when both store the same Ceiling
                            // Extension.
                            defaults.AddDefaultForType(strCracGroup, props);
                        }

                        // The dictionaries are cleared between variants, so the Downflow sizes and
                        // directions are not left in the Frontflow default.
                        props.Clear();
                        propTypes.Clear();

                        // Frontflow ids are built for every pair, including raised-floor pairs
                        // whose base default is Downflow.
                        propTypes["Flow"] = "Frontflow";
                        propTypes["Ceiling Extension"] = ceilingExt;
                        propTypes["ExpectRaisedFloor"] = expectRaisedFloor;
                        propTypes["ExpectCeilingReturn"] = expectedCeilingReturn;
                        strCracGroup = Welvoro.Comm.Context.DefaultsStateApplier.GetIdForTypeProps("Welvoro.CoolSim.Comms.Crac", propTypes);

                        if (prefs.HasPreference("General", strCracGroup, context))
                        {
                            var frontFlow = (IStateApplierContainer)prefs.GetPreferenceObject("General", strCracGroup, context);
                            frontFlow.Name = strCracGroup;
                            defaults.Add(frontFlow);
                        }
                        else
                        {
                            // As with the base default, the selector values are repeated as
                            // properties. Ceiling Extension is the exception and does not follow
                            // the key.
                            props["Flow"] = "Frontflow";
                            props["ExpectCeilingReturn"] = expectedCeilingReturn;
                            props["ExpectRaisedFloor"] = expectRaisedFloor;
                            // Frontflow defaults always store Ceiling Extension as False, whatever
                            // the key's ceilingExt value.
                            props["Ceiling Extension"] = bool.FalseString;
                            props["Color.R"] = "0.0";
                            props["Color.G"] = "0.0";
                            props["Color.B"] = "0.75";
                            props["Color.A"] = "1.0";
                            props["Fan On"] = "False";
                            props["Coil On"] = "True";
                            props["Cooling Method"] = "3";
                            // These are the same (0, 0, -1) vectors that the per-pair Frontflow
                            // case ends with.
                            props["Flow Direction.X"] = "0";
                            props["Flow Direction.Y"] = "0";
                            props["Flow Direction.Z"] = "-1";
                            props["Front Flow Direction.X"] = "0";
                            props["Front Flow Direction.Y"] = "0";
                            props["Front Flow Direction.Z"] = "-1";
                            // This is 4800 cfm, while the per-combination Frontflow default above
                            // uses 4000 cfm.
                            props["Flow Rate"] = "4800 cfm";
                            props["Thermostat Temperature"] = "75 F";
                            props["Cooling Capacity"] = "17.59 kW";
                            props["Temperature Drop"] = "20 F";
                            props["Supply Temperature"] = "60 F";

                            // The sizes match the per-pair Frontflow case: 0.3048 by 1.8288 by
                            // 1.0668 metres, that is 1 ft by 6 ft by 3.5 ft.
                            props["Size.X"] = "0.3048";
                            props["Size.Y"] = "1.8288";
                            props["Size.Z"] = "1.0668";
                            props["MakerName"] = "User Defined";
                            // Two Frontflow defaults are registered per pair. Their ids differ
                            // only by Ceiling Extension, and their stored values are identical.
                            defaults.AddDefaultForType(strCracGroup, props);
                        }

                        // This clear keeps the Frontflow values, including its 4800 cfm flow rate,
                        // out of the Upflow default.
                        props.Clear();
                        propTypes.Clear();

                        // Upflow defaults exist only under these four-selector ids. None of the
                        // base ids above stores Flow "Upflow".
                        propTypes["Flow"] = "Upflow";
                        propTypes["Ceiling Extension"] = ceilingExt;
                        propTypes["ExpectRaisedFloor"] = expectRaisedFloor;
                        propTypes["ExpectCeilingReturn"] = expectedCeilingReturn;
                        strCracGroup = Welvoro.Comm.Context.DefaultsStateApplier.GetIdForTypeProps("Welvoro.CoolSim.Comms.Crac", propTypes);

                        if (prefs.HasPreference("General", strCracGroup, context))
                        {
                            var upflow = (IStateApplierContainer)prefs.GetPreferenceObject("General", strCracGroup, context);
                            upflow.Name = strCracGroup;
                            defaults.Add(upflow);
                        }
                        else
                        {
                            // Upflow uses 25 kW and 3200 cfm. The switch above already holds the
                            // same figures in its Upflow case.
                            props["Flow"] = "Upflow";
                            props["ExpectCeilingReturn"] = expectedCeilingReturn;
                            props["ExpectRaisedFloor"] = expectRaisedFloor;
                            props["Color.R"] = "0.0";
                            props["Color.G"] = "0.0";
                            props["Color.B"] = "0.75";
                            props["Color.A"] = "1.0";
                            props["Fan On"] = "False";
                            props["Coil On"] = "True";
                            // With no raised floor this is always True. With a raised floor
                            // storedCeilingExt is already True, so this also yields True. Every Upflow
                            // default here therefore has the extension on.
                            props["Ceiling Extension"] = storedCeilingExt == bool.TrueString || expectRaisedFloor == bool.FalseString ? bool.TrueString : bool.FalseString;
                            props["Cooling Method"] = "3";
                            // Flow points straight up (0, 1, 0) while the front faces +Z (0, 0,
                            // 1), so for Upflow the two vectors differ. For Frontflow and Downflow
                            // they are equal.
                            props["Flow Direction.X"] = "0";
                            props["Flow Direction.Y"] = "1";
                            props["Flow Direction.Z"] = "0";
                            props["Front Flow Direction.X"] = "0";
                            props["Front Flow Direction.Y"] = "0";
                            props["Front Flow Direction.Z"] = "1";
                            props["Flow Rate"] = "3200 cfm";
                            props["Thermostat Temperature"] = "75 F";
                            props["Cooling Capacity"] = "25 kW";
                            props["Temperature Drop"] = "20 F";
                            props["Supply Temperature"] = "60 F";

                            // 1.2192 by 1.8288 by 0.6096 metres is 4 ft by 6 ft by 2 ft.
                            props["Size.X"] = "1.2192";
                            props["Size.Y"] = "1.8288";
                            props["Size.Z"] = "0.6096";
                            props["MakerName"] = "User Defined";

                            // This is the last registration of each nested pass. After the final
                            // pair, props and propTypes still hold these Upflow entries.
                            defaults.AddDefaultForType(strCracGroup, props);
                        }
                    }
                }
            }

            // Both dictionaries are cleared here because the CRAC loops leave the last Upflow
            // values and selectors in them.
            props.Clear();
            propTypes.Clear();

            // The rack row id has the single selector FlowType "FrontRear", and the same value is
            // written into props below.
            propTypes["FlowType"] = "FrontRear";
            string strRowGroup = Welvoro.Comm.Context.DefaultsStateApplier.GetIdForTypeProps("Welvoro.CoolSim.Comms.RackRow", propTypes);
            if (prefs.HasPreference("General", strRowGroup, context))
            {
                var rackrow = (IStateApplierContainer)prefs.GetPreferenceObject("General", strRowGroup, context);
                rackrow.Name = strRowGroup;
                defaults.Add(rackrow);
            }
            else
            {
                // The value FlowType "FrontRear" is the same as the selector, so a new row carries
                // the property its id was built from.
                props["FlowType"] = "FrontRear";
                props["MakerName"] = "User Defined";
                props["Color.R"] = "0.0";
                props["Color.G"] = "0.0";
                props["Color.B"] = "0.0";
                props["Color.A"] = "0.0";
                props["Heat Load"] = "4 kW";
                props["Temperature Rise"] = "20 F";
                props["Temperature Rise Expected"] = "25 F";
                // 3.048 m is 10 ft, and 0.9144 m is 3 ft.
                props["Size.X"] = "3.048";
                props["Size.Y"] = "1.8288";
                props["Size.Z"] = "0.9144";
                props["Transform.Axis.Y"] = "1.0";
                // The row runs along +X while flow points along -Z. The two vectors are
                // perpendicular, so air crosses the row rather than running along it.
                props["Row Direction.X"] = "1.0";
                props["Row Direction.Y"] = "0.0";
                props["Row Direction.Z"] = "0.0";
                props["Flow Direction.X"] = "0.0";
                props["Flow Direction.Y"] = "0.0";
                props["Flow Direction.Z"] = "-1.0";
                // 5 racks at 411 cfm each is 2055 cfm per row.
                props["Flow Rate Per Rack"] = "411 cfm";
                // 0.6096 m is 2 ft; five racks of this width give 3.048 m, which matches Size.X.
                props["Default Rack Width"] = ".6096";
                props["Default Rack Count"] = "5";
                // The rack count is stored under two keys, and both are set to the same value.
                props["Racks.DefaultRackCount"] = "5";
                // Racks.0.* is the template for the rack at index 0: 0.6096 by 2.1336 by 1.0668
                // metres, that is 2 ft by 7 ft by 3.5 ft.
                props["Racks.0.Size.X"] = "0.6096";
                props["Racks.0.Size.Y"] = "2.1336";
                props["Racks.0.Size.Z"] = "1.0668";
                // The rack-row values stay in props until the clear that follows, which is why
                // that clear must come before the next group is filled.
                defaults.AddDefaultForType(strRowGroup, props);
            }


            // props is cleared here so the rack-row values do not carry into this group.
            props.Clear();
            propTypes.Clear();
            // propTypes was just cleared, so this id is built from the type name alone.
            string strSCGroup = Welvoro.Comm.Context.DefaultsStateApplier.GetIdForTypeProps("Welvoro.CoolSim.Comms.SupplementalCooler", propTypes);
            if (prefs.HasPreference("General", strSCGroup, context))
            {
                var supplementalCooler = (IStateApplierContainer)prefs.GetPreferenceObject("General", strSCGroup, context);
                supplementalCooler.Name = strSCGroup;
                defaults.Add(supplementalCooler);
            }
            else
            {


                props["Make"] = "Liebert-XDV";
                props["Model"] = "XDV8";
                props["Color.R"] = "1.0";
                props["Color.G"] = "0.0";
                props["Color.B"] = "0.0";
                props["Color.A"] = "1.0";
                // The default airflow points along +Z, the opposite direction to the rack row's
                // -Z.
                props["Flow Direction.X"] = "0.0";
                props["Flow Direction.Y"] = "0.0";
                props["Flow Direction.Z"] = "1.0";
                props["Flow Rate"] = "1000 cfm";
                // Mounted 7 ft above the floor by default.
                props["Transform.Translation.Y"] = "7.0 ft";
                // Unlike the CRAC defaults, the fan starts on here.
                props["Fan On"] = "True";
                props["Coil On"] = "True";
                defaults.AddDefaultForType(strSCGroup, props);
            }

            // props is cleared here so the supplemental-cooler values do not carry into the PDU
            // default.
            props.Clear();
            propTypes.Clear();
            // This id has no selectors. The later PDU id adds BlockType, so the two PDU defaults
            // register side by side.
            string strPDUGroup = Welvoro.Comm.Context.DefaultsStateApplier.GetIdForTypeProps("Welvoro.CoolSim.Comms.PDU", propTypes);
            if (prefs.HasPreference("General", strPDUGroup, context))
            {
                var pdu = (IStateApplierContainer)prefs.GetPreferenceObject("General", strPDUGroup, context);
                pdu.Name = strPDUGroup;
                defaults.Add(pdu);
            }
            else
            {


                props["Color.R"] = "1.0";
                props["Color.G"] = "0.0";
                props["Color.B"] = "0.0";
                props["Color.A"] = "1.0";
                props["Flow Rate"] = "618.909 cfm";
                props["Heat Load"] = "1 kW";
                // Sizes here are bare metre values: 0.9144 by 1.8288 by 0.6096, that is 3 ft by 6
                // ft by 2 ft. The InRoom PDU below writes its sizes with "ft" in the string.
                props["Size.X"] = "0.9144";
                props["Size.Y"] = "1.8288";
                props["Size.Z"] = "0.6096";
                props["Transform.Axis.Y"] = "1.0";
                defaults.AddDefaultForType(strPDUGroup, props);
            }


            propTypes.Clear();
            props.Clear();
            // The units-module key includes Length Units = "1", so a preference saved under a
            // different length unit uses a different key.
            propTypes["Length Units"] = "1";
            // Only Length Units is part of the id. The other unit settings are values and have no
            // effect on which id is looked up.
            string strUnitsModuleGroup = Welvoro.Comm.Context.DefaultsStateApplier.GetIdForTypeProps("Welvoro.CoolSim.Comms.UnitsModule", propTypes);
            if (prefs.HasPreference("General", strUnitsModuleGroup, context))
            {
                var unitsModule = (IStateApplierContainer)prefs.GetPreferenceObject("General", strUnitsModuleGroup, context);
                unitsModule.Name = strUnitsModuleGroup;
                defaults.Add(unitsModule);
            }
            else
            {
                // Every unit setting is "1", the same text the id uses for Length Units.
                props["Length Units"] = "1";
                props["Temperature Units"] = "1";
                props["Pressure Units"] = "1";
                props["Flowrate Units"] = "1";
                props["Cooling Capacity Units"] = "1";
                props["Heat Load Units"] = "1";
                props["Velocity Units"] = "1";
                defaults.AddDefaultForType(strUnitsModuleGroup, props);
            }

            props.Clear();
            propTypes.Clear();

            // The selector value is repeated in props below, so objects that are created keep the
            // property their key was built from.
            propTypes["Location"] = "InRoom";
            // Baffles and inlets/outlets below use the same Location selector, but each id also
            // includes its own type name.
            string strBaffleGroup = Welvoro.Comm.Context.DefaultsStateApplier.GetIdForTypeProps("Welvoro.CoolSim.Comms.Baffle", propTypes);
            if (prefs.HasPreference("General", strBaffleGroup, context))
            {
                var baffle = (IStateApplierContainer)prefs.GetPreferenceObject("General", strBaffleGroup, context);
                baffle.Name = strBaffleGroup;
                defaults.Add(baffle);
            }
            else
            {
                props["Color.R"] = "0.5019608";
                props["Color.G"] = "0.5019608";
                props["Color.B"] = "0";
                props["Color.A"] = "1";
                // Size.Z is 0 and Plane is "XY", so the default has no extent along Z.
                props["Size.X"] = "1";
                props["Size.Y"] = "3.048";
                props["Size.Z"] = "0";
                props["Allow Flow"] = "True";
                props["Percent Open Area"] = "5";
                props["Location"] = "InRoom";
                props["Plane"] = "XY";
                defaults.AddDefaultForType(strBaffleGroup, props);
            }
            props.Clear();
            propTypes.Clear();

            propTypes["Location"] = "InRoom";
            // The inlet/outlet values below match the baffle values except for the colour, which
            // here is opaque white (1, 1, 1, 1).
            string strInletOutletGroup = Welvoro.Comm.Context.DefaultsStateApplier.GetIdForTypeProps("Welvoro.CoolSim.Comms.InletsOutlets", propTypes);
            if (prefs.HasPreference("General", strInletOutletGroup, context))
            {
                var inOutlet = (IStateApplierContainer)prefs.GetPreferenceObject("General", strInletOutletGroup, context);
                inOutlet.Name = strInletOutletGroup;
                defaults.Add(inOutlet);
            }
            else
            {
                props["Color.R"] = "1";
                props["Color.G"] = "1";
                props["Color.B"] = "1";
                props["Color.A"] = "1";
                props["Size.X"] = "1";
                props["Size.Y"] = "3.048";
                props["Size.Z"] = "0";
                props["Allow Flow"] = "True";
                props["Percent Open Area"] = "5";
                // As with the baffle, Location repeats the selector "InRoom" and Plane stays "XY"
                // with Size.Z 0.
                props["Location"] = "InRoom";
                props["Plane"] = "XY";
                defaults.AddDefaultForType(strInletOutletGroup, props);
            }
            props.Clear();
            propTypes.Clear();

            // This key differs from the earlier PDU key only by the BlockType selector, so both
            // defaults exist side by side.
            propTypes["BlockType"] = "InRoom";
            string strPDUInRoomGroup = Welvoro.Comm.Context.DefaultsStateApplier.GetIdForTypeProps("Welvoro.CoolSim.Comms.PDU", propTypes);
            if (prefs.HasPreference("General", strPDUInRoomGroup, context))
            {
                var pdu = (IStateApplierContainer)prefs.GetPreferenceObject("General", strPDUInRoomGroup, context);
                pdu.Name = strPDUInRoomGroup;
                defaults.Add(pdu);
            }
            else
            {
                props["Color.R"] = "1.0";
                props["Color.G"] = "0.0";
                props["Color.B"] = "0.0";
                props["Color.A"] = "1.0";
                // These sizes are 3 ft by 6 ft by 3 ft with units in the string. The first PDU
                // default used 0.9144 by 1.8288 by 0.6096, which is 3 ft by 6 ft by 2 ft.
                props["Size.X"] = "3 ft";
                props["Size.Y"] = "6 ft";
                props["Size.Z"] = "3 ft";
                // The flow rate, 156 cfm, differs from the first PDU default's 618.909 cfm. The
                // heat load, 1 kW, is the same in both.
                props["Flow Rate"] = "156 cfm";
                props["Heat Load"] = "1 kW";
                // The key selects BlockType "InRoom", but the stored value is "General".
                props["BlockType"] = "General";
                defaults.AddDefaultForType(strPDUInRoomGroup, props);
            }
            props.Clear();
            propTypes.Clear();

            // The tile key includes its size; 0.6096 m is a 2 ft tile, which matches the room's
            // Floor Tile Size.
            propTypes["Size.X"] = ".6096";
            propTypes["Size.Z"] = ".6096";
            string strTileGroup = Welvoro.Comm.Context.DefaultsStateApplier.GetIdForTypeProps("Welvoro.CoolSim.Comms.Tile", propTypes);
            if (prefs.HasPreference("General", strTileGroup, context))
            {
                var tile = (IStateApplierContainer)prefs.GetPreferenceObject("General", strTileGroup, context);
                tile.Name = strTileGroup;
                defaults.Add(tile);
            }
            else
            {
                // The values repeat the selector text ".6096" exactly, with Size.Y 0, so the
                // default tile is a flat 2 ft square.
                props["Size.X"] = ".6096";
                props["Size.Y"] = "0";
                props["Size.Z"] = ".6096";
                props["Percent Open Area"] = "25";
                props["Transform.Translation.Y"] = "0";
                // Open area is stored under two keys, and both are kept at the same value.
                props["Percent Open Area per TILE"] = "25";
                defaults.AddDefaultForType(strTileGroup, props);
            }
            props.Clear();
            propTypes.Clear();


            // The tile row id has no selectors, so the tile size above does not take part in it.
            string strTileRowGroup = Welvoro.Comm.Context.DefaultsStateApplier.GetIdForTypeProps("Welvoro.CoolSim.Comms.TileRow", propTypes);
            if (prefs.HasPreference("General", strTileRowGroup, context))
            {
                var tileRow = (IStateApplierContainer)prefs.GetPreferenceObject("General", strTileRowGroup, context);
                tileRow.Name = strTileRowGroup;
                defaults.Add(tileRow);
            }
            else
            {
                // Rows of tiles run along +X by default, the same direction as the rack row.
                props["Row Direction.X"] = "1.0";
                props["Row Direction.Y"] = "0.0";
                props["Row Direction.Z"] = "0.0";
                props["Individual Tile Specification"] = "False";
                props["Enable Auto Alignment"] = "True";
                props["Transform.Translation.Y"] = "0";
                // Tiles.0.* describes the template for tile index 0.
                props["Tiles.DefaultTileCount"] = "5";
                // Only tile 0 gets a Make and an open area here, with "Generic" and "25", which is
                // the same 25 percent as the tile default.
                props["Tiles.0.Make"] = "Generic";
                props["Tiles.0.Percent Open Area"] = "25";
                defaults.AddDefaultForType(strTileRowGroup, props);
            }
            props.Clear();
            propTypes.Clear();

            // Only ceiling grills get a default here.
            propTypes["GrillLocation"] = "Ceiling";
            // The grill id carries GrillLocation "Ceiling", and the value below repeats it.
            string strGrillGroup = Welvoro.Comm.Context.DefaultsStateApplier.GetIdForTypeProps("Welvoro.CoolSim.Comms.Grill", propTypes);
            if (prefs.HasPreference("General", strGrillGroup, context))
            {
                var grill = (IStateApplierContainer)prefs.GetPreferenceObject("General", strGrillGroup, context);
                grill.Name = strGrillGroup;
                defaults.Add(grill);
            }
            else
            {
                props["Color.R"] = "0.9607";
                props["Color.G"] = "0.8705";
                props["Color.B"] = "0.702";
                props["Color.A"] = "1";
                // 1.2192 by 0.6096 metres is 4 ft by 2 ft, and with Size.Y 0 the grill is flat.
                props["Size.X"] = "1.2192";
                props["Size.Y"] = "0";
                props["Size.Z"] = "0.6096";
                // Grills open 50 percent by default, double the 25 percent used for tiles and
                // cutouts.
                props["Percent Open Area"] = "50";
                props["GrillLocation"] = "Ceiling";
                defaults.AddDefaultForType(strGrillGroup, props);
            }
            props.Clear();
            propTypes.Clear();

            string strCutoutGroup = Welvoro.Comm.Context.DefaultsStateApplier.GetIdForTypeProps("Welvoro.CoolSim.Comms.Cutout", propTypes);
            if (prefs.HasPreference("General", strCutoutGroup, context))
            {
                var cutout = (IStateApplierContainer)prefs.GetPreferenceObject("General", strCutoutGroup, context);
                cutout.Name = strCutoutGroup;
                defaults.Add(cutout);
            }
            else
            {
                props["Color.R"] = "0.5";
                props["Color.G"] = "0.0";
                props["Color.B"] = "0.0";
                props["Color.A"] = "1";
                // 0.3048 metres is 1 ft, so the default cutout is a flat 1 ft square at floor
                // height.
                props["Size.X"] = ".3048";
                props["Size.Y"] = "0";
                props["Size.Z"] = ".3048";
                // The normal points down (-Y).
                props["Normal.Y"] = "-1";
                props["Percent Open Area"] = "25";
                props["Transform.Translation.Y"] = "0";
                defaults.AddDefaultForType(strCutoutGroup, props);
            }
            props.Clear();
            propTypes.Clear();

            string strDuctGroup = Welvoro.Comm.Context.DefaultsStateApplier.GetIdForTypeProps("Welvoro.CoolSim.Comms.NewDuct", propTypes);
            if (prefs.HasPreference("General", strDuctGroup, context))
            {
                var newDuct = (IStateApplierContainer)prefs.GetPreferenceObject("General", strDuctGroup, context);
                newDuct.Name = strDuctGroup;
                defaults.Add(newDuct);
            }
            else
            {
                // Axis "X" lines up with the long side: Size.X is 6.096, and Y and Z form a 0.6096
                // by 0.6096 cross-section.
                props["Axis"] = "X";
                props["Size.X"] = "6.096";
                props["Size.Y"] = "0.6096";
                props["Size.Z"] = "0.6096";
                // 2.7432 m is 9 ft; 6.096 m is 20 ft.
                props["Transform.Translation.Y"] = "2.7432";
                defaults.AddDefaultForType(strDuctGroup, props);
            }

            props.Clear();
            propTypes.Clear();

            // The sensor id has no selectors, so a single default covers all sensors.
            string strSensorGroup = Welvoro.Comm.Context.DefaultsStateApplier.GetIdForTypeProps("Welvoro.CoolSim.Comms.Sensor", propTypes);
            if (prefs.HasPreference("General", strSensorGroup, context))
            {
                var sensor = (IStateApplierContainer)prefs.GetPreferenceObject("General", strSensorGroup, context);
                sensor.Name = strSensorGroup;
                defaults.Add(sensor);
            }
            else
            {
                props["Axis"] = "Y";
                props["Color.R"] = "0.0";
                props["Color.G"] = "1.0";
                props["Color.B"] = "0.0";
                props["Color.A"] = "1.0";
                // All three sizes are 0.125, so the default sensor is a cube.
                props["Size.X"] = "0.125";
                props["Size.Y"] = "0.125";
                props["Size.Z"] = "0.125";
                props["Transform.Translation.Y"] = "10";
                defaults.AddDefaultForType(strSensorGroup, props);
            }
            props.Clear();
            propTypes.Clear();

            string strVelocityGroup = Welvoro.Comm.Context.DefaultsStateApplier.GetIdForTypeProps("Welvoro.CoolSim.Comms.VelocityIO", propTypes);
            if (prefs.HasPreference("General", strVelocityGroup, context))
            {
                var velocityIO = (IStateApplierContainer)prefs.GetPreferenceObject("General", strVelocityGroup, context);
                velocityIO.Name = strVelocityGroup;
                defaults.Add(velocityIO);
            }
            else
            {
                props["Axis"] = "Y";
                props["Color.R"] = "0.0";
                props["Color.G"] = "1.0";
                props["Color.B"] = "0.0";
                props["Color.A"] = "1.0";
                // These values follow the baffle default except for the green colour and Size.Y,
                // which is 1.0 here instead of 3.048.
                props["Size.X"] = "1";
                props["Size.Y"] = "1.0";
                props["Size.Z"] = "0";
                props["Allow Flow"] = "True";
                props["Percent Open Area"] = "5";
                props["Location"] = "InRoom";
                props["Plane"] = "XY";
                defaults.AddDefaultForType(strVelocityGroup, props);
            }

            props.Clear();
            propTypes.Clear();

            // This is the only id in the method built from a type outside the
            // Welvoro.CoolSim.Comms namespace.
            string strGeometryLineGroup = Welvoro.Comm.Context.DefaultsStateApplier.GetIdForTypeProps("Welvoro.Comm.Graphics.Geometry.GeometryLineComm", propTypes);
            if (prefs.HasPreference("General", strGeometryLineGroup, context))
            {
                // This group calls GetPreferenceAsObject, while every other group calls
                // GetPreferenceObject.
                var geometryLine = (IStateApplierContainer)prefs.GetPreferenceAsObject("General", strGeometryLineGroup, context);
                geometryLine.Name = strGeometryLineGroup;
                defaults.Add(geometryLine);
            }
            else
            {
                props["Color.R"] = "1.0";
                props["Color.G"] = "1.0";
                props["Color.B"] = "1.0";
                props["Color.A"] = "1.0";
                // Line width is given with a unit, "5 in", in the same style as the cylinder
                // radius further down.
                props["Line Width"] = "5 in";
                defaults.AddDefaultForType(strGeometryLineGroup, props);

            }

            props.Clear();
            propTypes.Clear();

            string strChillerGroup = Welvoro.Comm.Context.DefaultsStateApplier.GetIdForTypeProps("Welvoro.CoolSim.Comms.Chiller", propTypes);
            if (prefs.HasPreference("General", strChillerGroup, context))
            {
                var chiller = (IStateApplierContainer)prefs.GetPreferenceObject("General", strChillerGroup, context);
                chiller.Name = strChillerGroup;
                defaults.Add(chiller);
            }
            else
            {
                props["Axis"] = "Y";
                // These channel values fall well outside the 0–1 range used by the other colours.
                props["Color.R"] = "1.18";
                props["Color.G"] = "33.73";
                props["Color.B"] = "25.49";
                props["Color.A"] = "1.0";
                // 0.9144 by 1.8288 by 0.6096 is 3 ft by 6 ft by 2 ft, the same as the first PDU
                // default.
                props["Size.X"] = "0.9144";
                props["Size.Y"] = "1.8288";
                props["Size.Z"] = "0.6096";
                props["Transform.Translation.Y"] = "1.0";
                defaults.AddDefaultForType(strChillerGroup, props);
            }

            // props is not cleared before this group or the pump group. Every key is rewritten in
            // each case, so the values match.
            propTypes.Clear();

            // This id has no selectors, like the chiller and pump ids on either side of it.
            string strCoolingTowerGroup = Welvoro.Comm.Context.DefaultsStateApplier.GetIdForTypeProps("Welvoro.CoolSim.Comms.CoolingTower", propTypes);
            if (prefs.HasPreference("General", strCoolingTowerGroup, context))
            {
                var coolingTower = (IStateApplierContainer)prefs.GetPreferenceObject("General", strCoolingTowerGroup, context);
                coolingTower.Name = strCoolingTowerGroup;
                defaults.Add(coolingTower);
            }
            else
            {
                // These are the chiller's values written again, so the cooling tower default
                // matches the chiller's apart from its id.
                props["Axis"] = "Y";
                props["Color.R"] = "1.18";
                props["Color.G"] = "33.73";
                props["Color.B"] = "25.49";
                props["Color.A"] = "1.0";
                props["Size.X"] = "0.9144";
                props["Size.Y"] = "1.8288";
                props["Size.Z"] = "0.6096";
                props["Transform.Translation.Y"] = "1.0";
                defaults.AddDefaultForType(strCoolingTowerGroup, props);
            }

            propTypes.Clear();

            string strPumpGroup = Welvoro.Comm.Context.DefaultsStateApplier.GetIdForTypeProps("Welvoro.CoolSim.Comms.Pump", propTypes);
            if (prefs.HasPreference("General", strPumpGroup, context))
            {
                var pump = (IStateApplierContainer)prefs.GetPreferenceObject("General", strPumpGroup, context);
                pump.Name = strPumpGroup;
                defaults.Add(pump);
            }
            else
            {
                // The pump default repeats the same nine chiller values once more.
                props["Axis"] = "Y";
                props["Color.R"] = "1.18";
                props["Color.G"] = "33.73";
                props["Color.B"] = "25.49";
                props["Color.A"] = "1.0";
                props["Size.X"] = "0.9144";
                props["Size.Y"] = "1.8288";
                props["Size.Z"] = "0.6096";
                props["Transform.Translation.Y"] = "1.0";
                defaults.AddDefaultForType(strPumpGroup, props);
            }

            // Blocks share one list of BlockType values, and each block shape gets one key per
            // type.
            props.Clear();

            // This list is reused by four loops below: rectangular, cylindrical, regular polygon
            // and irregular polygon blocks. Each value therefore yields 1 + 3 + 1 + 1 = 6 block
            // ids, and adding a value adds six more.
            List<string> blockGroups = new List<string>();
            blockGroups.Add("General");
            blockGroups.Add("Column");
            blockGroups.Add("Beam");
            blockGroups.Add("Plenum");
            blockGroups.Add("Ceiling");
            blockGroups.Add("InRoom");
            foreach (var grp in blockGroups)
            {
                propTypes.Clear();
                propTypes["BlockType"] = grp;
                // Example: for grp "Column", the id is built from the rectangular-block type name
                // with BlockType "Column".
                string strRectGroup = Welvoro.Comm.Context.DefaultsStateApplier.GetIdForTypeProps("Welvoro.CoolSim.Comms.RectangularBlock", propTypes);
                if (prefs.HasPreference("General", strRectGroup, context))
                {
                    var rectBlock = (IStateApplierContainer)prefs.GetPreferenceObject("General", strRectGroup, context);
                    rectBlock.Name = strRectGroup;
                    defaults.Add(rectBlock);
                }
                else
                {
                    // Every rectangular block starts opaque black, 0.5 by 2 by 0.5.
                    props["Color.R"] = "0";
                    props["Color.G"] = "0";
                    props["Color.B"] = "0";
                    props["Color.A"] = "1";
                    props["Size.X"] = "0.5";
                    props["Size.Y"] = "2";
                    props["Size.Z"] = "0.5";
                    // BlockType repeats the selector, so each default carries the type its id was
                    // built from.
                    props["BlockType"] = grp;
                    defaults.AddDefaultForType(strRectGroup, props);
                }
                // props is cleared inside the loop, so each BlockType starts from an empty set of
                // values.
                props.Clear();
            }

            // Cable trays are rectangular blocks under their own BlockType keys, separate from the
            // shared list above.
            propTypes.Clear();
            // CableTrayOH is not in blockGroups, so the loops never create it, and this id is
            // built separately with the same rectangular-block type.
            propTypes["BlockType"] = "CableTrayOH";
            string strCableTrayOHGroup = Welvoro.Comm.Context.DefaultsStateApplier.GetIdForTypeProps("Welvoro.CoolSim.Comms.RectangularBlock", propTypes);
            if (prefs.HasPreference("General", strCableTrayOHGroup, context))
            {
                var rectBlock = (IStateApplierContainer)prefs.GetPreferenceObject("General", strCableTrayOHGroup, context);
                rectBlock.Name = strCableTrayOHGroup;
                defaults.Add(rectBlock);
            }
            else
            {
                // Only the two cable-tray defaults set a Name property. Other block defaults leave
                // it out.
                props["Name"] = "CABLETRAYOH";
                props["Color.R"] = "0.467";
                props["Color.G"] = "0.726";
                props["Color.B"] = "0.467";
                props["Color.A"] = "0.5";
                // The overhead tray sits 7.75 ft up, and the underfloor tray below sits at -0.5
                // ft, beneath floor level.
                props["Transform.Translation.Y"] = "7.75 ft";
                // Both trays share the same 6 ft by 0.5 ft by 2 ft size and 0.5 alpha. They differ
                // only in colour, height and BlockType.
                props["Size.X"] = "6 ft";
                props["Size.Y"] = "0.5 ft";
                props["Size.Z"] = "2 ft";
                props["BlockType"] = "CableTrayOH";
                defaults.AddDefaultForType(strCableTrayOHGroup, props);
            }

            props.Clear();
            propTypes.Clear();
            propTypes["BlockType"] = "CableTrayUF";
            // Same pattern as the overhead tray, with BlockType "CableTrayUF" as the only
            // selector.
            string strCableTrayUFGroup = Welvoro.Comm.Context.DefaultsStateApplier.GetIdForTypeProps("Welvoro.CoolSim.Comms.RectangularBlock", propTypes);
            if (prefs.HasPreference("General", strCableTrayUFGroup, context))
            {
                var rectBlock = (IStateApplierContainer)prefs.GetPreferenceObject("General", strCableTrayUFGroup, context);
                rectBlock.Name = strCableTrayUFGroup;
                defaults.Add(rectBlock);
            }
            else
            {
                props["Name"] = "CABLETRAYUF";
                props["Color.R"] = "0.7216";
                props["Color.G"] = "0.573";
                props["Color.B"] = "0.561";
                props["Color.A"] = "0.5";
                props["Transform.Translation.Y"] = "-0.5 ft";
                props["Size.X"] = "6 ft";
                props["Size.Y"] = "0.5 ft";
                props["Size.Z"] = "2 ft";
                props["BlockType"] = "CableTrayUF";
                defaults.AddDefaultForType(strCableTrayUFGroup, props);
            }
            props.Clear();

            // Cylinders get a key for each BlockType and axis: 6 × 3 = 18 keys.
            foreach (var grp in blockGroups)
            {
                // Each BlockType gets a default for each of the three axes, so an axis value
                // reaches the id as well as the stored value.
                foreach (var axis in new string[] { "X", "Y", "Z" })
                {
                    propTypes.Clear();
                    propTypes["BlockType"] = grp;
                    propTypes["CylinderAxis"] = axis;
                    // Example: grp "Beam" with axis "Y" gives an id built from BlockType "Beam"
                    // and CylinderAxis "Y".
                    string strCyGroup = Welvoro.Comm.Context.DefaultsStateApplier.GetIdForTypeProps("Welvoro.CoolSim.Comms.CylindricalBlock", propTypes);
                    if (prefs.HasPreference("General", strCyGroup, context))
                    {
                        var cylBlock = (IStateApplierContainer)prefs.GetPreferenceObject("General", strCyGroup, context);
                        cylBlock.Name = strCyGroup;
                        defaults.Add(cylBlock);
                    }
                    else
                    {
                        props["Color.R"] = "1.0";
                        props["Color.G"] = "0.58";
                        props["Color.B"] = "0.1";
                        props["Color.A"] = "1.0";
                        // Radius and height are the same for every axis. Only CylinderAxis and the
                        // translation key change.
                        props["Cylinder Radius"] = "5 in";
                        props["Cylinder Height"] = "25 ft";
                        props["CylinderAxis"] = axis;
                        // The translation is set only on the chosen axis. For example, axis "Z"
                        // sets Transform.Translation.Z.
                        props["Transform.Translation." + axis] = "1.0";
                        props["BlockType"] = grp;

                        defaults.AddDefaultForType(strCyGroup, props);
                    }
                    // Without this clear, the translation key from one axis would stay in props
                    // for the next. For example, axis "Y" would also carry
                    // Transform.Translation.X.
                    props.Clear();
                }
            }

            // props is not cleared inside this loop. After the first group, the same keys are
            // rewritten, so each default holds the same values except BlockType.
            foreach (var grp in blockGroups)
            {
                propTypes.Clear();
                propTypes["BlockType"] = grp;
                // Example: grp "Plenum" gives an id built from the regular-polygon type name with
                // BlockType "Plenum".
                string strTrGroup = Welvoro.Comm.Context.DefaultsStateApplier.GetIdForTypeProps("Welvoro.CoolSim.Comms.RegularPolygonBlock", propTypes);
                if (prefs.HasPreference("General", strTrGroup, context))
                {
                    var triBlock = (IStateApplierContainer)prefs.GetPreferenceObject("General", strTrGroup, context);
                    triBlock.Name = strTrGroup;
                    defaults.Add(triBlock);
                }
                else
                {
                    props["Color.R"] = "0.27";
                    props["Color.G"] = "0.7";
                    props["Color.B"] = "0.0";
                    props["Color.A"] = "1.0";
                    // There is no Size.Y here; height comes from ExtrusionLength "10". Three
                    // vertices with edge length 0.5 are given.
                    props["Size.X"] = "0.5";
                    props["ExtrusionLength"] = "10";
                    props["Size.Z"] = "0.5";
                    props["NumberOfVertices"] = "3";
                    props["Edge Length"] = "0.5";
                    props["BlockType"] = grp;
                    defaults.AddDefaultForType(strTrGroup, props);
                    // This is set after AddDefaultForType, so it does not reach the first group
                    // that is added. It is carried into later groups through the uncleared props.
                    props["Transform.Translation.Y"] = "0";
                }
            }

            // This clear keeps ExtrusionLength, Edge Length and Transform.Translation.Y from the
            // regular-polygon loop out of the irregular-polygon defaults.
            props.Clear();

            // props is not cleared inside this loop and no BlockType value is written, so all six
            // irregular-polygon defaults hold identical values and differ only in their ids.
            foreach (var grp in blockGroups)
            {
                propTypes.Clear();
                propTypes["BlockType"] = grp;
                string strPolyGroup = Welvoro.Comm.Context.DefaultsStateApplier.GetIdForTypeProps("Welvoro.CoolSim.Comms.IrregularPolygonBlock", propTypes);
                if (prefs.HasPreference("General", strPolyGroup, context))
                {
                    var polyBlock = (IStateApplierContainer)prefs.GetPreferenceObject("General", strPolyGroup, context);
                    polyBlock.Name = strPolyGroup;
                    defaults.Add(polyBlock);
                }
                else
                {
                    props["Color.R"] = "0.26";
                    props["Color.G"] = "0.26";
                    props["Color.B"] = "1";
                    props["Color.A"] = "1";
                    // Size.Y is 10, the same figure the regular polygons store as ExtrusionLength.
                    props["Size.X"] = "1";
                    props["Size.Y"] = "10";
                    props["Size.Z"] = "1";
                    // The vertices form a triangle: (0,0), (0,1), (1,1).
                    props["NumberOfVertices"] = "3";
                    props["Vertices.0.0"] = "0";
                    props["Vertices.0.1"] = "0";
                    props["Vertices.1.0"] = "0";
                    props["Vertices.1.1"] = "1";
                    props["Vertices.2.0"] = "1";
                    props["Vertices.2.1"] = "1";
                    // After the last pass, props still holds these polygon values when the method
                    // returns.
                    defaults.AddDefaultForType(strPolyGroup, props);
                }
            }

            // Defaults and actions are added after every group has been filled, so the registered
            // tree is complete.
            stateAppliers.Add(defaults);
            stateAppliers.Add(actions);


            // The tree is attached to the application before it is returned, so the caller
            // receives the same object that the application now holds.
            app.Add(stateAppliers);

            // The return value is the root itself, with Main, Defaults and Actions as its children
            // in that order.
            return stateAppliers;
        }
    }
}

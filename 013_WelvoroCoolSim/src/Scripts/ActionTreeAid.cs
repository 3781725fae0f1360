using System.Linq;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Commands;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim.Commands;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Extensions;

namespace Welvoro.CoolSim.Scripts
{
    internal static class ActionTreeAid
    {
        /// <summary>
        /// Returns true only when every check passes: the rule action, a non-editor target, a
        /// non-null object and a match with at least one of the given type names. An empty types
        /// array always returns false.
        /// </summary>
        public static bool CanRun(ICommContext context, params string[] types)
        {
            // Restrict when to show a menu command
            var cancel = false;
            // The menu is offered only when the rule action is "FinishedRun"; any other action
            // cancels it, whatever the later checks find.
            cancel |= RuleAid.Action(context.GetDataItem("RuleAction")) != "FinishedRun";

            // If target is an editor don't add this task to that editor
            var target = context.GetObject("Target");
            Py.Cat(target.Name);
            // A target that is an editor view cancels the menu, so these entries are never added
            // to an editor's own menu.
            cancel = cancel || CommFactory.IsOfType(target.GetType(), "EditorViewSpec");

            // what action tree is being built
            var obj = context.GetObject("ForObjectId");
            cancel |= obj == null;

            // The tree types here must match the entries in CoolSim.acm - this one can be any of them
            cancel = cancel || !types.Any(t => CommFactory.IsOfType(obj.GetType(), t));

            return !cancel;
        }

        /// <summary>
        /// Returns the "CurrentRun" container from the context that the caller fills with menu
        /// entries. The cast throws if that object is not an IContainerComm.
        /// </summary>
        public static IContainerComm Tasks(ICommContext context, ICommBase obj, bool named)
        {
            var cp = context.CurrentApplication.Session.CurrentContext.CurrentRootDocument;
            var tasks = (IContainerComm)context.GetObject("CurrentRun");
            if (named)
            {
                Py.Cat(obj.Name);
                _ = tasks.Count;
            }
            return tasks;
        }

        /// <summary>
        /// A named placeholder entry. Callers that add several separators under the same DataPath
        /// pass distinct names.
        /// </summary>
        public static NullCommand Separator(string dataPath, string name = "Separator") => new NullCommand { DataPath = dataPath, Name = name };

        /// <summary>
        /// Adds three submenus in a fixed order: Hide, Nearly Hide and Show. Hide and Nearly Hide
        /// each hold a selected-object entry and an all-of-type entry. Show holds only the
        /// all-of-type entry. The submenu label is the verb plus labelEnd, so " " gives "Hide " and
        /// "" gives "Hide".
        /// </summary>
        public static void AddVisibilityGroups(IContainerComm tasks, ICommBase obj, string selectedName, string allName, string labelEnd, bool hideAllTargets = false, bool allTargets = false, string hideIcon = null)
        {
            // The object must be a GuidComm or this cast throws. Its GUID is the DataPath for
            // every entry added here.
            var guid = ((GuidComm)obj).GUID;
            var type = obj.FullType;

            var hide = new CommandContainer();
            if (hideIcon != null)
                hide.SmallIconResource = hideIcon;
            hide.DataPath = guid;
            hide.Name = "Hide" + labelEnd;
            tasks.Add(hide);
            hide.Add(new HideSelectedObjectCommand { Name = selectedName, ForObjectType = type, DataPath = guid });
            var hideAll = new HideObjectsCommand { Name = allName, ForObjectType = type, DataPath = guid };
            // hideAllTargets affects only the Hide submenu's all-of-type entry. allTargets sets
            // TargetPaths on all three all-of-type entries.
            if (hideAllTargets || allTargets)
                hideAll.TargetPaths = guid;
            hide.Add(hideAll);

            var nearly = new CommandContainer { DataPath = guid, Name = "Nearly Hide" + labelEnd };
            tasks.Add(nearly);
            nearly.Add(new NearelyHideSelectedObjects { Name = selectedName, ForObjectType = type, DataPath = guid });
            var nearlyAll = new NearlyHideObjectsCommand { Name = allName, ForObjectType = type, DataPath = guid };
            if (allTargets)
                nearlyAll.TargetPaths = guid;
            nearly.Add(nearlyAll);

            var show = new CommandContainer { DataPath = guid, Name = "Show" + labelEnd };
            tasks.Add(show);
            var showAll = new ShowObjectsCommand { Name = allName, ForObjectType = type, DataPath = guid };
            if (allTargets)
                showAll.TargetPaths = guid;
            show.Add(showAll);
        }

        /// <summary>
        /// Builds the "Add to Library" entry for the object's full type. Like the other helpers, it
        /// requires obj to be a GuidComm.
        /// </summary>
        public static AddToLibraryCommand Library(ICommBase obj, string name) => new AddToLibraryCommand { Name = name, ForObjectType = obj.FullType, DataPath = ((GuidComm)obj).GUID };
    }


    [CompiledScript("BaffleActionTree")]
    public class BaffleActionTree : CompiledScriptEntry
    {
        /// <summary>
        /// Returns whether this script can be run based on the context.
        /// </summary>
        /// <param name="context">Object containing context for interactions with objects.</param>
        /// <returns>True if this script can be run, false otherwise.</returns>
        public override bool CanRun(ICommContext context) => ActionTreeAid.CanRun(context, "Baffle");

        /// <summary>
        /// Performs this command.
        /// </summary>
        /// <param name="context">Contains the communications objects required for interaction with objects.</param>
        public override void DoWork(ICommContext context)
        {
            // Context properties
            var obj = context.GetObject("ForObjectId");
            var tasks = ActionTreeAid.Tasks(context, obj, named: true);
            var guid = ((GuidComm)obj).GUID;
            var type = obj.FullType;
            tasks.Add(ActionTreeAid.Separator(guid));
            tasks.Add(new RotateBaffleCommand { Name = "Rotate", ForObjectType = type, DataPath = guid, TargetPaths = guid });
            // Reset is offered only when the baffle is rotated. At an angle of 0 there is nothing
            // to reset, and the cast requires the object to be a Baffle.
            if ((((Baffle)obj).Transform.Angle).Value != 0)
                tasks.Add(new ResetBaffleCommand { Name = "Reset", ForObjectType = type, DataPath = guid, TargetPaths = guid });
            tasks.Add(ActionTreeAid.Separator(guid));
            // This is the only caller that passes hideAllTargets and a hide icon, so only its "All
            // Baffles" hide entry targets this baffle's path.
            ActionTreeAid.AddVisibilityGroups(tasks, obj, obj.Name, "All Baffles", " ", true, false, "Hide_Object_Context_48x48");
        }
    }


    [CompiledScript("BlockActionTree")]
    public class BlockActionTree : CompiledScriptEntry
    {
        /// <summary>
        /// Returns whether this script can be run based on the context.
        /// </summary>
        /// <param name="context">Object containing context for interactions with objects.</param>
        /// <returns>True if this script can be run, false otherwise.</returns>
        public override bool CanRun(ICommContext context) => ActionTreeAid.CanRun(context, "IBlock") && !CommFactory.IsOfType(context.GetObject("ForObjectId").GetType(), "PDU");

        /// <summary>
        /// Performs this command.
        /// </summary>
        /// <param name="context">Contains the communications objects required for interaction with objects.</param>
        public override void DoWork(ICommContext context)
        {
            // Context properties
            var obj = context.GetObject("ForObjectId");
            var tasks = ActionTreeAid.Tasks(context, obj, named: true);
            var guid = ((GuidComm)obj).GUID;

            tasks.Add(ActionTreeAid.Separator(guid));
            ActionTreeAid.AddVisibilityGroups(tasks, obj, obj.Name, "All Blocks", " ", false, false, null);
        }
    }


    [CompiledScript("CracActionTree")]
    public class CracActionTree : CompiledScriptEntry
    {
        /// <summary>
        /// Returns whether this script can be run based on the context.
        /// </summary>
        /// <param name="context">Object containing context for interactions with objects.</param>
        /// <returns>True if this script can be run, false otherwise.</returns>
        public override bool CanRun(ICommContext context) => ActionTreeAid.CanRun(context, "Crac");

        /// <summary>
        /// Performs this command.
        /// </summary>
        /// <param name="context">Contains the communications objects required for interaction with objects.</param>
        public override void DoWork(ICommContext context)
        {
            // Context properties
            var obj = context.GetObject("ForObjectId");
            var tasks = ActionTreeAid.Tasks(context, obj, named: true);
            var guid = ((GuidComm)obj).GUID;
            var type = obj.FullType;

            // Sensor Connections is the first entry, placed ahead of the first separator.
            tasks.Add(new AttachDetachSensorsCommand { Name = "Sensor Connections…", ForObjectType = type, DataPath = guid });
            // The AHU editor entry appears only when the application runs in beta mode.
            if (context.CurrentApplication.IsRunningInBetaMode(context))
                tasks.Add(new OpenAHUEditorCommand { Name = "Open AHU Editor", ForObjectType = type, DataPath = guid, TargetPaths = guid });
            tasks.Add(ActionTreeAid.Separator(guid));
            ActionTreeAid.AddVisibilityGroups(tasks, obj, obj.Name, "All CRACs", " ", false, false, null);
            tasks.Add(ActionTreeAid.Separator(guid));
            tasks.Add(ActionTreeAid.Library(obj, "Add to Library…"));
        }
    }


    [CompiledScript("CutoutActionTree")]
    public class CutoutActionTree : CompiledScriptEntry
    {
        /// <summary>
        /// Returns whether this script can be run based on the context.
        /// </summary>
        /// <param name="context">Object containing context for interactions with objects.</param>
        /// <returns>True if this script can be run, false otherwise.</returns>
        public override bool CanRun(ICommContext context) => ActionTreeAid.CanRun(context, "Cutout");

        /// <summary>
        /// Performs this command.
        /// </summary>
        /// <param name="context">Contains the communications objects required for interaction with objects.</param>
        public override void DoWork(ICommContext context)
        {
            // Context properties
            var obj = context.GetObject("ForObjectId");
            var tasks = ActionTreeAid.Tasks(context, obj, named: true);
            var guid = ((GuidComm)obj).GUID;

            tasks.Add(ActionTreeAid.Separator(guid));
            ActionTreeAid.AddVisibilityGroups(tasks, obj, obj.Name, "All Cutouts", " ", false, false, null);
        }
    }


    [CompiledScript("DiffuserActionTree")]
    public class DiffuserActionTree : CompiledScriptEntry
    {
        /// <summary>
        /// Returns whether this script can be run based on the context.
        /// </summary>
        /// <param name="context">Object containing context for interactions with objects.</param>
        /// <returns>True if this script can be run, false otherwise.</returns>
        public override bool CanRun(ICommContext context) => ActionTreeAid.CanRun(context, "Diffuser");

        /// <summary>
        /// Performs this command.
        /// </summary>
        /// <param name="context">Contains the communications objects required for interaction with objects.</param>
        public override void DoWork(ICommContext context)
        {
            // Context properties
            var obj = context.GetObject("ForObjectId");
            // The diffuser menu is unnamed and has only the Duct Designer entry, with no
            // visibility or library entries.
            var tasks = ActionTreeAid.Tasks(context, obj, named: false);
            var guid = ((GuidComm)obj).GUID;

            tasks.Add(ActionTreeAid.Separator(guid));
            tasks.Add(new EditObjectCommand { Name = "Open Duct Designer", ForObjectType = obj.FullType, DataPath = guid, TargetPaths = guid });
        }
    }


    [CompiledScript("DuctActionTree")]
    public class DuctActionTree : CompiledScriptEntry
    {
        /// <summary>
        /// Returns whether this script can be run based on the context.
        /// </summary>
        /// <param name="context">Object containing context for interactions with objects.</param>
        /// <returns>True if this script can be run, false otherwise.</returns>
        public override bool CanRun(ICommContext context) => ActionTreeAid.CanRun(context, "NewDuct");

        /// <summary>
        /// Performs this command.
        /// </summary>
        /// <param name="context">Contains the communications objects required for interaction with objects.</param>
        public override void DoWork(ICommContext context)
        {
            // Context properties
            var obj = context.GetObject("ForObjectId");
            var tasks = ActionTreeAid.Tasks(context, obj, named: false);
            var guid = ((GuidComm)obj).GUID;
            var type = obj.FullType;

            tasks.Add(ActionTreeAid.Separator(guid));
            tasks.Add(new EditObjectCommand { Name = "Open Duct Designer", ForObjectType = type, DataPath = guid, TargetPaths = guid });
            tasks.Add(ActionTreeAid.Separator(guid));
            tasks.Add(new AddDuctCommand { Name = "Add Duct", ForObjectType = type, DataPath = guid, TargetPaths = guid });
            tasks.Add(new AddDiffuserCommand { Name = "Add Diffuser", ForObjectType = type, DataPath = guid, TargetPaths = guid });
            tasks.Add(ActionTreeAid.Separator(guid));
            // Ducts pass allTargets, so their hide, nearly-hide and show all-of-type entries all
            // target this duct's path.
            ActionTreeAid.AddVisibilityGroups(tasks, obj, obj.Name, "All Ducts", " ", false, true, null);
        }
    }


    [CompiledScript("GrillActionTree")]
    public class GrillActionTree : CompiledScriptEntry
    {
        /// <summary>
        /// Returns whether this script can be run based on the context.
        /// </summary>
        /// <param name="context">Object containing context for interactions with objects.</param>
        /// <returns>True if this script can be run, false otherwise.</returns>
        public override bool CanRun(ICommContext context) => ActionTreeAid.CanRun(context, "Grill");

        /// <summary>
        /// Performs this command.
        /// </summary>
        /// <param name="context">Contains the communications objects required for interaction with objects.</param>
        public override void DoWork(ICommContext context)
        {
            // Context properties
            var obj = context.GetObject("ForObjectId");
            var tasks = ActionTreeAid.Tasks(context, obj, named: true);
            var guid = ((GuidComm)obj).GUID;

            tasks.Add(ActionTreeAid.Separator(guid));
            ActionTreeAid.AddVisibilityGroups(tasks, obj, obj.Name, "All Grilles", " ", false, false, null);
        }
    }


    [CompiledScript("GroupActionTree")]
    public class GroupActionTree : CompiledScriptEntry
    {
        /// <summary>
        /// Returns whether this script can be run based on the context.
        /// </summary>
        /// <param name="context">Object containing context for interactions with objects.</param>
        /// <returns>True if this script can be run, false otherwise.</returns>
        public override bool CanRun(ICommContext context) => ActionTreeAid.CanRun(context, "GeometryGroup");

        /// <summary>
        /// Performs this command.
        /// </summary>
        /// <param name="context">Contains the communications objects required for interaction with objects.</param>
        public override void DoWork(ICommContext context)
        {
            // Context properties
            var obj = context.GetObject("ForObjectId");
            var tasks = ActionTreeAid.Tasks(context, obj, named: false);
            var guid = ((GuidComm)obj).GUID;
            var type = obj.FullType;

            var edit = new EditGroupCommand { Name = "Edit Group", ForObjectType = type, DataPath = guid, TargetPaths = guid };
            tasks.Add(edit);
            // This separator and the next two take their DataPath from a command's GUID, not from
            // the group's. The two that share ungroup.GUID are told apart only by the names
            // "Separator1" and "Separator2".
            tasks.Add(ActionTreeAid.Separator(edit.GUID));
            var ungroup = new UngroupObjectsCommand { Name = "Ungroup", ForObjectType = type, DataPath = guid, TargetPaths = guid };
            tasks.Add(ungroup);
            tasks.Add(ActionTreeAid.Separator(ungroup.GUID, "Separator1"));
            tasks.Add(new UngroupAllObjectsCommand { Name = "Ungroup All", ForObjectType = type, DataPath = guid, TargetPaths = guid });
            tasks.Add(ActionTreeAid.Separator(ungroup.GUID, "Separator2"));
            // Export is the only entry here with a CommandKey, and it has no TargetPaths.
            var export = new ExportGroupCommand { Name = "Export", CommandKey = "ExportGroup", ForObjectType = type, DataPath = guid };
            tasks.Add(export);
            tasks.Add(ActionTreeAid.Separator(guid));
            tasks.Add(ActionTreeAid.Library(obj, "Add to Library…"));
        }
    }


    [CompiledScript("MultiSelectionActionTree")]
    public class MultiSelectionActionTree : CompiledScriptEntry
    {
        /// <summary>
        /// Returns whether this script can be run based on the context.
        /// </summary>
        /// <param name="context">Object containing context for interactions with objects.</param>
        /// <returns>True if this script can be run, false otherwise.</returns>
        public override bool CanRun(ICommContext context) => ActionTreeAid.CanRun(context, "MultiselectionComm");

        /// <summary>
        /// Performs this command.
        /// </summary>
        /// <param name="context">Contains the communications objects required for interaction with objects.</param>
        public override void DoWork(ICommContext context)
        {
            // Context properties
            var obj = context.GetObject("ForObjectId");
            var tasks = ActionTreeAid.Tasks(context, obj, named: false);

            // The multi-selection menu is built by MultiSelectionMenuComm, which receives the
            // selection's Tag.
            new MultiSelectionMenuComm { Tag = obj.Tag }.Run(context);
        }
    }


    [CompiledScript("PDUActionTree")]
    public class PDUActionTree : CompiledScriptEntry
    {
        /// <summary>
        /// Returns whether this script can be run based on the context.
        /// </summary>
        /// <param name="context">Object containing context for interactions with objects.</param>
        /// <returns>True if this script can be run, false otherwise.</returns>
        public override bool CanRun(ICommContext context) => ActionTreeAid.CanRun(context, "PDU");

        /// <summary>
        /// Performs this command.
        /// </summary>
        /// <param name="context">Contains the communications objects required for interaction with objects.</param>
        public override void DoWork(ICommContext context)
        {
            // Context properties
            var obj = context.GetObject("ForObjectId");
            var tasks = ActionTreeAid.Tasks(context, obj, named: true);
            var guid = ((GuidComm)obj).GUID;

            tasks.Add(ActionTreeAid.Separator(guid));
            ActionTreeAid.AddVisibilityGroups(tasks, obj, obj.Name, "All PDUs", " ", false, false, null);
        }
    }


    [CompiledScript("PlantActionTree")]
    public class PlantActionTree : CompiledScriptEntry
    {
        /// <summary>
        /// The chiller's and the pump's menus, whose entry opens the object's editor by the name
        /// EditObjectCommand knows it by.
        /// </summary>
        public override bool CanRun(ICommContext context) => ActionTreeAid.CanRun(context, "Chiller", "Pump");

        public override void DoWork(ICommContext context)
        {
            var obj = context.GetObject("ForObjectId");
            var tasks = ActionTreeAid.Tasks(context, obj, named: true);
            var guid = ((GuidComm)obj).GUID;
            tasks.Add(new EditObjectCommand { Name = obj is Chiller ? "Open Chiller Editor" : "open Pump Editor", ForObjectType = obj.FullType, DataPath = guid, TargetPaths = guid });
        }
    }


    [CompiledScript("RackActionTree")]
    public class RackActionTree : CompiledScriptEntry
    {
        /// <summary>
        /// Returns whether this script can be run based on the context.
        /// </summary>
        /// <param name="context">Object containing context for interactions with objects.</param>
        /// <returns>True if this script can be run, false otherwise.</returns>
        public override bool CanRun(ICommContext context) => ActionTreeAid.CanRun(context, new[] { "RackRow", "Rack" });

        /// <summary>
        /// Performs this command.
        /// </summary>
        /// <param name="context">Contains the communications objects required for interaction with objects.</param>
        public override void DoWork(ICommContext context)
        {
            // Context properties
            var obj = context.GetObject("ForObjectId");
            var tasks = ActionTreeAid.Tasks(context, obj, named: true);
            var guid = ((GuidComm)obj).GUID;

            tasks.Add(ActionTreeAid.Separator(guid));
            // An empty labelEnd gives the labels "Hide", "Nearly Hide" and "Show" without the
            // trailing space the other trees use.
            ActionTreeAid.AddVisibilityGroups(tasks, obj, obj.Name, "All Racks", "", false, false, null);
            tasks.Add(ActionTreeAid.Separator(guid));
            tasks.Add(ActionTreeAid.Library(obj, "Add to Library…"));
        }
    }


    [CompiledScript("RoomActionTree")]
    public class RoomActionTree : CompiledScriptEntry
    {
        /// <summary>
        /// Each pair is { menu label, object type name }. Index 0 becomes the entry Name and index
        /// 1 becomes ForObjectType, so both must be present in every row.
        /// </summary>
        static readonly string[][] s_objectTypes =
        {
            new[] { "Baffles", "Baffle" },
            new[] { "Blocks", "IBlock" },
            new[] { "CRACs", "Crac" },
            new[] { "Cable Cutouts", "Cutout" },
            new[] { "Grilles", "Grill" },
            new[] { "PDU", "PDU" },
            new[] { "Racks", "RackRow" },
            new[] { "Tiles", "TileRow" },
            new[] { "Ducts", "NewDuct" },
            new[] { "Sensors", "Sensor" },
            new[] { "Chillers", "Chiller" },
            new[] { "VelocityIOs", "VelocityIO" }
        };

        /// <summary>
        /// Only these types get a Refresh entry, which reuses ShowObjectsCommand for each type.
        /// </summary>
        static readonly string[][] s_refreshObjectTypes =
        {
            new[] { "CRACs", "Crac" },
            new[] { "PDU", "PDU" },
            new[] { "Racks", "RackRow" },
            new[] { "VelocityIOs", "VelocityIO" }
        };


        /// <summary>
        /// Returns whether this script can be run based on the context.
        /// </summary>
        /// <param name="context">Object containing context for interactions with objects.</param>
        /// <returns>True if this script can be run, false otherwise.</returns>
        public override bool CanRun(ICommContext context) => ActionTreeAid.CanRun(context, "Room");

        /// <summary>
        /// Performs this command.
        /// </summary>
        /// <param name="context">Contains the communications objects required for interaction with objects.</param>
        public override void DoWork(ICommContext context)
        {
            // Context properties
            var obj = context.GetObject("ForObjectId");
            var tasks = ActionTreeAid.Tasks(context, obj, named: true);
            var guid = ((GuidComm)obj).GUID;

            tasks.Add(ActionTreeAid.Separator(guid));
            // Commands to hide objects by type
            var hide = ByType(tasks, guid, "Hide");
            // The Hide, Nearly Hide and Show submenus each list every type in s_objectTypes, in
            // table order.
            foreach (var s_objectType in s_objectTypes)
                hide.Add(new HideObjectsCommand { Name = s_objectType[0], ForObjectType = s_objectType[1], DataPath = guid });
            // Commands to nearly hide objects by type
            var nearly = ByType(tasks, guid, "Nearly Hide");
            foreach (var s_objectType in s_objectTypes)
                nearly.Add(new NearlyHideObjectsCommand { Name = s_objectType[0], ForObjectType = s_objectType[1], DataPath = guid });
            // Commands to refresh objects by type
            var refresh = ByType(tasks, guid, "Refresh");
            foreach (var s_objectType in s_refreshObjectTypes)
                refresh.Add(new ShowObjectsCommand { Name = s_objectType[0], ForObjectType = s_objectType[1], DataPath = guid });
            // Commands to show objects by type
            var show = ByType(tasks, guid, "Show");
            foreach (var s_objectType in s_objectTypes)
                show.Add(new ShowObjectsCommand { Name = s_objectType[0], ForObjectType = s_objectType[1], DataPath = guid });

            tasks.Add(ActionTreeAid.Separator(guid));
            // "Show All" uses obj.Type, while every other tree uses FullType for ForObjectType.
            tasks.Add(new ShowAllObjectsCommand { Name = "Show All", ForObjectType = obj.Type, DataPath = guid });
        }

        /// <summary>
        /// Creates a named submenu under the room's DataPath and adds it to tasks immediately, so
        /// submenus appear in the order they are created.
        /// </summary>
        static CommandContainer ByType(IContainerComm tasks, string guid, string name)
        {
            var result = new CommandContainer { DataPath = guid, Name = name };
            tasks.Add(result);
            return result;
        }
    }


    [CompiledScript("SensorActionTree")]
    public class SensorActionTree : CompiledScriptEntry
    {
        /// <summary>
        /// Returns whether this script can be run based on the context.
        /// </summary>
        /// <param name="context">Object containing context for interactions with objects.</param>
        /// <returns>True if this script can be run, false otherwise.</returns>
        public override bool CanRun(ICommContext context) => ActionTreeAid.CanRun(context, "Sensor");

        /// <summary>
        /// Performs this command.
        /// </summary>
        /// <param name="context">Contains the communications objects required for interaction with objects.</param>
        public override void DoWork(ICommContext context)
        {
            // Context properties
            var obj = context.GetObject("ForObjectId");
            var tasks = ActionTreeAid.Tasks(context, obj, named: true);
            var guid = ((GuidComm)obj).GUID;

            var sep = ActionTreeAid.Separator(guid);
            tasks.Add(sep);
            tasks.Add(sep);
            // Show Connections lists this sensor's links. It carries no TargetPaths.
            tasks.Add(new ShowSensorConnectionsCommand { Name = "Show Connections", ForObjectType = obj.FullType, DataPath = guid });
            tasks.Add(ActionTreeAid.Separator(guid));
            ActionTreeAid.AddVisibilityGroups(tasks, obj, obj.Name, "All Sensors", " ", false, false, null);
            tasks.Add(ActionTreeAid.Separator(guid));
            tasks.Add(ActionTreeAid.Library(obj, "Add to Library…"));
        }
    }


    [CompiledScript("SupplementalCoolerActionTree")]
    public class SupplementalCoolerActionTree : CompiledScriptEntry
    {
        /// <summary>
        /// Returns whether this script can be run based on the context.
        /// </summary>
        /// <param name="context">Object containing context for interactions with objects.</param>
        /// <returns>True if this script can be run, false otherwise.</returns>
        public override bool CanRun(ICommContext context) => ActionTreeAid.CanRun(context, "SupplementalCooler");
    }


    [CompiledScript("TileRowActionTree")]
    public class TileRowActionTree : CompiledScriptEntry
    {
        /// <summary>
        /// Returns whether this script can be run based on the context.
        /// </summary>
        /// <param name="context">Object containing context for interactions with objects.</param>
        /// <returns>True if this script can be run, false otherwise.</returns>
        public override bool CanRun(ICommContext context) => ActionTreeAid.CanRun(context, "TileRow");

        /// <summary>
        /// Performs this command.
        /// </summary>
        /// <param name="context">Contains the communications objects required for interaction with objects.</param>
        public override void DoWork(ICommContext context)
        {
            // Context properties
            var obj = context.GetObject("ForObjectId");
            var tasks = ActionTreeAid.Tasks(context, obj, named: true);
            var guid = ((GuidComm)obj).GUID;

            tasks.Add(ActionTreeAid.Separator(guid));
            // Tile rows use the fixed label "Selected Tile" instead of the object's name for the
            // selected-object entries.
            ActionTreeAid.AddVisibilityGroups(tasks, obj, "Selected Tile", "All Tiles", " ", false, false, null);
            tasks.Add(ActionTreeAid.Separator(guid));
            tasks.Add(ActionTreeAid.Library(obj, "Add to Library…"));
        }
    }
}

/*
 * Builds the named systems the application is made of: a per-object-type action set for the
 * geometry view, an action set for message objects, a macros system, an object-cache tree of state
 * appliers, a data store and a group of script shells. Each factory takes an ICommContext and
 * returns its system. The macros, data store and shell factories also add their result to
 * context.CurrentApplication. The geometry, message and object-cache factories only return theirs.
 * The geometry builder shares one delete template across containers and retargets its
 * ForObjectType before each Duplicate, so the order of those two steps matters throughout.
 */
using Welvoro.CoolSim.Actions;
using Welvoro.CoolSim.ExecutionContainers;
using Welvoro.CoolSim.Extensions;
using Welvoro.CoolSim.StateAppliers;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Graphics.Interfaces;

namespace Welvoro.CoolSim
{
	public partial class CoolSimApplication : MainApplicationComm, IEngineHolder
	{
		/// <summary>
		/// Builds the per-object-type action set for the geometry view: one container per object
		/// type, each holding the actions offered for that type. Containers are added to the system
		/// before their actions are filled in, so the system already holds every container when it
		/// is returned.
		/// </summary>
		protected Welvoro.Comm.Extensions.IExecutionContainerSystem createGeometryObjectExecutionSystem(ICommContext context)
		{
			// The system is named "GeometryTasks", and its containers are added below in a fixed
			// order. There are 22 containers in all, from Room through NewDuct.
			GraphicsObjectActionSystem rv_ = new GraphicsObjectActionSystem() { Name = "GeometryTasks" };
			// This editor action is configured but never added to any container in this method.
			ActionOpenEditor actionOpenEditor = new ActionOpenEditor();
			// The $(...) tokens such as "$(DataPath)" and "$(ObjectName)" are stored exactly as
			// written. Nothing in this method expands them.
			actionOpenEditor.Name = "OpenEditor";
			actionOpenEditor.EditingObjectId = "$(DataPath)";
			actionOpenEditor.FriendlyLabel = "Edit $(ObjectName)";
			actionOpenEditor.PriorityWeight = 100;
			// Shared delete template. Its ForObjectType is overwritten before each Duplicate call,
			// so each copy keeps the type that was set just before it. Reordering the assignment
			// and the Duplicate would give a container a delete action bound to the previous type.
			ActionRemoveObject action = new ActionRemoveObject
			{
				Name = "DeleteObject",
				DataPath = "$(DataPath)",
				FriendlyLabel = "Remove $(ObjectName)",
				PriorityWeight = 100
			};
			// Every container here uses the FinishedRun rule.
			GraphicsObjectExecutionContainer roomContainer = new GraphicsObjectExecutionContainer
			{
				Name = "Room",
				ForObjectType = "Welvoro.CoolSim.Comms.Room",
				Rules = "FinishedRun",
				RuleKeys = "Room"
			};
			// Room's RuleKeys value matches its Name, "Room". No other container sets RuleKeys, so
			// anything keyed on it only sees rooms.
			rv_.Add(roomContainer);
			// The room gets an editor but no delete action, so rooms cannot be removed through
			// this menu. It is also the only container with RuleKeys set.
			roomContainer.PassedActions.Add(new ActionOpenEditor
			{
				Name = "OpenEditor",
				EditingObjectId = "$(DataPath)",
				FriendlyLabel = "Edit $(ObjectName)",
				RuleApplyPath = "$(CurrentApplication)/Rules/Main/Editors/Room ApplyValues",
				RuleRefreshPath = "$(CurrentApplication)/Rules/Main/Editors/Room RefreshValues",
				RuleBuildSpecPath = "$(CurrentApplication)/Rules/Main/Editors/Room",
				RuleValidatePath = "$(CurrentApplication)/Rules/Main/Editors/Room ValidateValues",
				ForObjectType = roomContainer.ForObjectType,
				PriorityWeight = 100
			});
			// Baffle is the first container that gets both an editor and a copy of the shared
			// delete template.
			GraphicsObjectExecutionContainer baffleContainer = new GraphicsObjectExecutionContainer
			{
				Name = "Baffle",
				ForObjectType = "Welvoro.CoolSim.Comms.Baffle",
				Rules = "FinishedRun"
			};
			rv_.Add(baffleContainer);
			// The rule-bearing editors follow one path pattern:
			// "$(CurrentApplication)/Rules/Main/Editors/<Type>" for the build spec, plus the
			// suffixes " ApplyValues", " RefreshValues" and " ValidateValues". For example, the
			// Baffle apply path ends in "Editors/Baffle ApplyValues". Renaming an editor rule
			// means changing all four strings together.
			baffleContainer.PassedActions.Add(new ActionOpenEditor
			{
				Name = "OpenEditor",
				EditingObjectId = "$(DataPath)",
				FriendlyLabel = "Edit $(ObjectName)",
				RuleApplyPath = "$(CurrentApplication)/Rules/Main/Editors/Baffle ApplyValues",
				RuleRefreshPath = "$(CurrentApplication)/Rules/Main/Editors/Baffle RefreshValues",
				RuleBuildSpecPath = "$(CurrentApplication)/Rules/Main/Editors/Baffle",
				RuleValidatePath = "$(CurrentApplication)/Rules/Main/Editors/Baffle ValidateValues",
				PriorityWeight = 100,
				ForObjectType = baffleContainer.ForObjectType
			});
			// Set the type on the template first, then add a copy under the same name, so the
			// baffle container gets its own delete action.
			action.ForObjectType = baffleContainer.ForObjectType;
			// Passing action.Name keeps every copy named "DeleteObject". The copies differ only in
			// the container that holds them and in the ForObjectType they were given.
			baffleContainer.PassedActions.Add(action.Duplicate(action.Name));
			// Inlets/outlets get only an editor with no rule paths and no delete action, like the
			// diffuser, sensor, velocity, chiller, pump and duct containers below.
			GraphicsObjectExecutionContainer inletsOutletsContainer;
			// Here the container is assigned and added to the system in one expression. This has
			// the same effect as the separate declare-then-add form used for the other containers.
			// The Name is spelled "InletsOutLets" with a capital L, unlike the type string, so a
			// lookup by name must use that exact spelling.
			rv_.Add((ICommBase)(inletsOutletsContainer = new GraphicsObjectExecutionContainer
			{
				Name = "InletsOutLets",
				ForObjectType = "Welvoro.CoolSim.Comms.InletsOutlets",
				Rules = "FinishedRun"
			}));
			// This editor sets no ForObjectType and no rule paths, unlike the editors that have
			// rules.
			inletsOutletsContainer.PassedActions.Add(new ActionOpenEditor
			{
				Name = "OpenEditor",
				EditingObjectId = "$(DataPath)",
				FriendlyLabel = "Edit $(ObjectName)",
				PriorityWeight = 100
			});
			// PDU gets its own editor rules. The IBlock container further down excludes this type
			// by its full name, so the two strings must stay identical.
			GraphicsObjectExecutionContainer pduContainer = new GraphicsObjectExecutionContainer
			{
				Name = "PDU",
				ForObjectType = "Welvoro.CoolSim.Comms.PDU",
				Rules = "FinishedRun"
			};
			rv_.Add(pduContainer);
			pduContainer.PassedActions.Add(new ActionOpenEditor
			{
				Name = "OpenEditor",
				EditingObjectId = "$(DataPath)",
				FriendlyLabel = "Edit $(ObjectName)",
				RuleApplyPath = "$(CurrentApplication)/Rules/Main/Editors/PDU ApplyValues",
				RuleRefreshPath = "$(CurrentApplication)/Rules/Main/Editors/PDU RefreshValues",
				RuleBuildSpecPath = "$(CurrentApplication)/Rules/Main/Editors/PDU",
				RuleValidatePath = "$(CurrentApplication)/Rules/Main/Editors/PDU ValidateValues",
				PriorityWeight = 100,
				ForObjectType = pduContainer.ForObjectType
			});
			// Until this line the template still carries the Baffle type. After it, ForObjectType
			// is "Welvoro.CoolSim.Comms.PDU", and the copy made next takes that value.
			action.ForObjectType = pduContainer.ForObjectType;
			// Second delete copy, after Baffle. Across the method the template is retargeted
			// eleven times: Baffle, PDU, TileRow, Tile, Grill, Cutout, IBlock, Crac, RackRow, Rack
			// and SupplementalCooler.
			pduContainer.PassedActions.Add(action.Duplicate(action.Name));
			// TileRow and Tile below have separate containers and separate editor rule sets, each
			// named after its type.
			GraphicsObjectExecutionContainer tileRowContainer = new GraphicsObjectExecutionContainer
			{
				Name = "TileRow",
				ForObjectType = "Welvoro.CoolSim.Comms.TileRow",
				Rules = "FinishedRun"
			};
			rv_.Add(tileRowContainer);
			tileRowContainer.PassedActions.Add(new ActionOpenEditor
			{
				Name = "OpenEditor",
				EditingObjectId = "$(DataPath)",
				FriendlyLabel = "Edit $(ObjectName)",
				RuleApplyPath = "$(CurrentApplication)/Rules/Main/Editors/TileRow ApplyValues",
				RuleRefreshPath = "$(CurrentApplication)/Rules/Main/Editors/TileRow RefreshValues",
				RuleBuildSpecPath = "$(CurrentApplication)/Rules/Main/Editors/TileRow",
				RuleValidatePath = "$(CurrentApplication)/Rules/Main/Editors/TileRow ValidateValues",
				ForObjectType = tileRowContainer.ForObjectType,
				PriorityWeight = 100
			});
			// The template is retargeted from PDU to TileRow before this copy.
			action.ForObjectType = tileRowContainer.ForObjectType;
			// Third delete copy.
			tileRowContainer.PassedActions.Add(action.Duplicate(action.Name));
			GraphicsObjectExecutionContainer tileContainer = new GraphicsObjectExecutionContainer
			{
				Name = "Tile",
				ForObjectType = "Welvoro.CoolSim.Comms.Tile",
				Rules = "FinishedRun"
			};
			rv_.Add(tileContainer);
			// The Tile editor uses the "Tile" rule names, not the "TileRow" ones above.
			tileContainer.PassedActions.Add(new ActionOpenEditor
			{
				Name = "OpenEditor",
				EditingObjectId = "$(DataPath)",
				FriendlyLabel = "Edit $(ObjectName)",
				RuleApplyPath = "$(CurrentApplication)/Rules/Main/Editors/Tile ApplyValues",
				RuleRefreshPath = "$(CurrentApplication)/Rules/Main/Editors/Tile RefreshValues",
				RuleBuildSpecPath = "$(CurrentApplication)/Rules/Main/Editors/Tile",
				RuleValidatePath = "$(CurrentApplication)/Rules/Main/Editors/Tile ValidateValues",
				ForObjectType = tileContainer.ForObjectType,
				PriorityWeight = 100
			});
			// The template is retargeted from TileRow to Tile.
			action.ForObjectType = tileContainer.ForObjectType;
			// Fourth delete copy.
			tileContainer.PassedActions.Add(action.Duplicate(action.Name));
			GraphicsObjectExecutionContainer grillContainer = new GraphicsObjectExecutionContainer
			{
				Name = "Grill",
				ForObjectType = "Welvoro.CoolSim.Comms.Grill",
				Rules = "FinishedRun"
			};
			rv_.Add(grillContainer);
			grillContainer.PassedActions.Add(new ActionOpenEditor
			{
				Name = "OpenEditor",
				EditingObjectId = "$(DataPath)",
				FriendlyLabel = "Edit $(ObjectName)",
				RuleApplyPath = "$(CurrentApplication)/Rules/Main/Editors/Grill ApplyValues",
				RuleRefreshPath = "$(CurrentApplication)/Rules/Main/Editors/Grill RefreshValues",
				RuleBuildSpecPath = "$(CurrentApplication)/Rules/Main/Editors/Grill",
				RuleValidatePath = "$(CurrentApplication)/Rules/Main/Editors/Grill ValidateValues",
				ForObjectType = grillContainer.ForObjectType,
				PriorityWeight = 100
			});
			// The template is retargeted from Tile to Grill.
			action.ForObjectType = grillContainer.ForObjectType;
			// Fifth delete copy.
			grillContainer.PassedActions.Add(action.Duplicate(action.Name));
			GraphicsObjectExecutionContainer cutoutContainer = new GraphicsObjectExecutionContainer
			{
				Name = "Cutout",
				ForObjectType = "Welvoro.CoolSim.Comms.Cutout",
				Rules = "FinishedRun"
			};
			rv_.Add(cutoutContainer);
			cutoutContainer.PassedActions.Add(new ActionOpenEditor
			{
				Name = "OpenEditor",
				EditingObjectId = "$(DataPath)",
				FriendlyLabel = "Edit $(ObjectName)",
				RuleApplyPath = "$(CurrentApplication)/Rules/Main/Editors/Cutout ApplyValues",
				RuleRefreshPath = "$(CurrentApplication)/Rules/Main/Editors/Cutout RefreshValues",
				RuleBuildSpecPath = "$(CurrentApplication)/Rules/Main/Editors/Cutout",
				RuleValidatePath = "$(CurrentApplication)/Rules/Main/Editors/Cutout ValidateValues",
				ForObjectType = cutoutContainer.ForObjectType,
				PriorityWeight = 100
			});
			// The template is retargeted from Grill to Cutout.
			action.ForObjectType = cutoutContainer.ForObjectType;
			// Sixth delete copy.
			cutoutContainer.PassedActions.Add(action.Duplicate(action.Name));
			GraphicsObjectExecutionContainer diffuserContainer = new GraphicsObjectExecutionContainer
			{
				Name = "Diffuser",
				ForObjectType = "Welvoro.CoolSim.Comms.Diffuser",
				Rules = "FinishedRun"
			};
			rv_.Add(diffuserContainer);
			// Here FriendlyLabel comes before EditingObjectId. Object initializers run their
			// setters in the written order, so this only changes which setter runs first.
			diffuserContainer.PassedActions.Add(new ActionOpenEditor
			{
				Name = "OpenEditor",
				FriendlyLabel = "Edit $(ObjectName)",
				EditingObjectId = "$(DataPath)",
				PriorityWeight = 100
			});
			// Matches every IBlock object except PDUs. PDUs have their own container above with
			// their own editor rules, and the exclusion stops a PDU from also picking up the
			// generic block actions.
			GraphicsObjectExecutionContainer blockContainer = new GraphicsObjectExecutionContainer
			{
				Name = "IBlock",
				ForObjectType = "Welvoro.CoolSim.Comms.IBlock",
				Rules = "FinishedRun",
				ExcludeObjectTypes = "Welvoro.CoolSim.Comms.PDU"
			};
			// The IBlock container's ForObjectType names an interface, not a concrete class as in
			// most other containers.
			rv_.Add(blockContainer);
			// The IBlock editor is the only one that sets five rule paths: build spec, apply,
			// refresh, validate and before-commit.
			blockContainer.PassedActions.Add(new ActionOpenEditor
			{
				// Of all the editors, only the block editor sets a before-commit rule.
				Name = "OpenEditor",
				EditingObjectId = "$(DataPath)",
				FriendlyLabel = "Edit $(ObjectName)",
				RuleBuildSpecPath = "$(CurrentApplication)/Rules/Main/Editors/Block",
				RuleApplyPath = "$(CurrentApplication)/Rules/Main/Editors/Block ApplyValues",
				RuleRefreshPath = "$(CurrentApplication)/Rules/Main/Editors/Block RefreshValues",
				RuleValidatePath = "$(CurrentApplication)/Rules/Main/Editors/Block ValidateValues",
				RuleBeforeCommit = "$(CurrentApplication)/Rules/Main/Editors/Block BeforeCommit",
				PriorityWeight = 100,
				ForObjectType = blockContainer.ForObjectType
			});
			// The template is retargeted from Cutout to the IBlock interface name. The block
			// delete copy therefore carries the interface type string.
			action.ForObjectType = blockContainer.ForObjectType;
			// Seventh delete copy.
			blockContainer.PassedActions.Add(action.Duplicate(action.Name));
			GraphicsObjectExecutionContainer cracContainer = new GraphicsObjectExecutionContainer
			{
				Name = "Crac",
				ForObjectType = "Welvoro.CoolSim.Comms.Crac",
				Rules = "FinishedRun"
			};
			rv_.Add(cracContainer);
			// The Crac editor follows the same four-path rule pattern, under "Editors/Crac".
			cracContainer.PassedActions.Add(new ActionOpenEditor
			{
				Name = "OpenEditor",
				EditingObjectId = "$(DataPath)",
				FriendlyLabel = "Edit $(ObjectName)",
				RuleApplyPath = "$(CurrentApplication)/Rules/Main/Editors/Crac ApplyValues",
				RuleRefreshPath = "$(CurrentApplication)/Rules/Main/Editors/Crac RefreshValues",
				RuleBuildSpecPath = "$(CurrentApplication)/Rules/Main/Editors/Crac",
				RuleValidatePath = "$(CurrentApplication)/Rules/Main/Editors/Crac ValidateValues",
				PriorityWeight = 100,
				ForObjectType = cracContainer.ForObjectType
			});
			// The template is retargeted from IBlock to Crac.
			action.ForObjectType = cracContainer.ForObjectType;
			// Eighth delete copy.
			cracContainer.PassedActions.Add(action.Duplicate(action.Name));
			// Sensor, VelocityIO and Chiller below each get a bare editor with no rules and no
			// delete copy.
			GraphicsObjectExecutionContainer sensorContainer = new GraphicsObjectExecutionContainer
			{
				Name = "Sensor",
				ForObjectType = "Welvoro.CoolSim.Comms.Sensor",
				Rules = "FinishedRun"
			};
			rv_.Add(sensorContainer);
			sensorContainer.PassedActions.Add(new ActionOpenEditor
			{
				Name = "OpenEditor",
				EditingObjectId = "$(DataPath)",
				FriendlyLabel = "Edit $(ObjectName)",
				PriorityWeight = 100
			});
			GraphicsObjectExecutionContainer velocityIOContainer = new GraphicsObjectExecutionContainer
			{
				Name = "VelocityIO",
				ForObjectType = "Welvoro.CoolSim.Comms.VelocityIO",
				Rules = "FinishedRun"
			};
			rv_.Add(velocityIOContainer);
			velocityIOContainer.PassedActions.Add(new ActionOpenEditor
			{
				Name = "OpenEditor",
				EditingObjectId = "$(DataPath)",
				FriendlyLabel = "Edit $(ObjectName)",
				PriorityWeight = 100
			});
			GraphicsObjectExecutionContainer chillerContainer = new GraphicsObjectExecutionContainer
			{
				Name = "Chiller",
				ForObjectType = "Welvoro.CoolSim.Comms.Chiller",
				Rules = "FinishedRun"
			};
			rv_.Add(chillerContainer);
			chillerContainer.PassedActions.Add(new ActionOpenEditor
			{
				Name = "OpenEditor",
				EditingObjectId = "$(DataPath)",
				FriendlyLabel = "Edit $(ObjectName)",
				PriorityWeight = 100
			});
			// This container is added directly inside the Add call with no variable, because
			// nothing is added to it afterwards.
			rv_.Add(new GraphicsObjectExecutionContainer
			{
				// Cooling towers get a container with no actions added.
				Name = "CoolingTower",
				ForObjectType = "Welvoro.CoolSim.Comms.CoolingTower",
				Rules = "FinishedRun"
			});
			// Pump follows the same bare-editor pattern as Chiller.
			GraphicsObjectExecutionContainer pumpContainer = new GraphicsObjectExecutionContainer
			{
				Name = "Pump",
				ForObjectType = "Welvoro.CoolSim.Comms.Pump",
				Rules = "FinishedRun"
			};
			rv_.Add(pumpContainer);
			pumpContainer.PassedActions.Add(new ActionOpenEditor
			{
				Name = "OpenEditor",
				EditingObjectId = "$(DataPath)",
				FriendlyLabel = "Edit $(ObjectName)",
				PriorityWeight = 100
			});
			// Rows of racks reuse the Rack editor rule paths and are not given separate RackRow
			// rules.
			GraphicsObjectExecutionContainer rackRowContainer = new GraphicsObjectExecutionContainer
			{
				Name = "RackRow",
				ForObjectType = "Welvoro.CoolSim.Comms.RackRow",
				Rules = "FinishedRun"
			};
			rv_.Add(rackRowContainer);
			// The RackRow and Rack editors point at the same four "Editors/Rack" paths. Changing
			// one path affects both object types.
			rackRowContainer.PassedActions.Add(new ActionOpenEditor
			{
				Name = "OpenEditor",
				EditingObjectId = "$(DataPath)",
				FriendlyLabel = "Edit $(ObjectName)",
				RuleApplyPath = "$(CurrentApplication)/Rules/Main/Editors/Rack ApplyValues",
				RuleRefreshPath = "$(CurrentApplication)/Rules/Main/Editors/Rack RefreshValues",
				RuleBuildSpecPath = "$(CurrentApplication)/Rules/Main/Editors/Rack",
				RuleValidatePath = "$(CurrentApplication)/Rules/Main/Editors/Rack ValidateValues",
				PriorityWeight = 100,
				ForObjectType = rackRowContainer.ForObjectType
			});
			// The template is retargeted from Crac to RackRow. The RackRow copy therefore differs
			// from the Rack copy in type even though the two editors share rules.
			action.ForObjectType = rackRowContainer.ForObjectType;
			// Ninth delete copy.
			rackRowContainer.PassedActions.Add(action.Duplicate(action.Name));
			GraphicsObjectExecutionContainer rackContainer = new GraphicsObjectExecutionContainer
			{
				Name = "Rack",
				ForObjectType = "Welvoro.CoolSim.Comms.Rack",
				Rules = "FinishedRun"
			};
			rv_.Add(rackContainer);
			rackContainer.PassedActions.Add(new ActionOpenEditor
			{
				Name = "OpenEditor",
				EditingObjectId = "$(DataPath)",
				FriendlyLabel = "Edit $(ObjectName)",
				RuleApplyPath = "$(CurrentApplication)/Rules/Main/Editors/Rack ApplyValues",
				RuleRefreshPath = "$(CurrentApplication)/Rules/Main/Editors/Rack RefreshValues",
				RuleBuildSpecPath = "$(CurrentApplication)/Rules/Main/Editors/Rack",
				RuleValidatePath = "$(CurrentApplication)/Rules/Main/Editors/Rack ValidateValues",
				PriorityWeight = 100,
				ForObjectType = rackContainer.ForObjectType
			});
			// The template is retargeted from RackRow to Rack.
			action.ForObjectType = rackContainer.ForObjectType;
			// Tenth delete copy.
			rackContainer.PassedActions.Add(action.Duplicate(action.Name));
			GraphicsObjectExecutionContainer supplementalCoolerContainer = new GraphicsObjectExecutionContainer
			{
				Name = "SupplementalCooler",
				ForObjectType = "Welvoro.CoolSim.Comms.SupplementalCooler",
				Rules = "FinishedRun"
			};
			rv_.Add(supplementalCoolerContainer);
			// The SupplementalCooler rule paths contain no spaces in the type part, so each suffix
			// is separated from the type by a single space, as with the other types.
			supplementalCoolerContainer.PassedActions.Add(new ActionOpenEditor
			{
				Name = "OpenEditor",
				EditingObjectId = "$(DataPath)",
				FriendlyLabel = "Edit $(ObjectName)",
				RuleApplyPath = "$(CurrentApplication)/Rules/Main/Editors/SupplementalCooler ApplyValues",
				RuleRefreshPath = "$(CurrentApplication)/Rules/Main/Editors/SupplementalCooler RefreshValues",
				RuleBuildSpecPath = "$(CurrentApplication)/Rules/Main/Editors/SupplementalCooler",
				RuleValidatePath = "$(CurrentApplication)/Rules/Main/Editors/SupplementalCooler ValidateValues",
				PriorityWeight = 100,
				ForObjectType = supplementalCoolerContainer.ForObjectType
			});
			// Final retarget, from Rack to SupplementalCooler.
			action.ForObjectType = supplementalCoolerContainer.ForObjectType;
			// Eleventh and last delete copy. After it the template keeps the SupplementalCooler
			// type and is not used again.
			supplementalCoolerContainer.PassedActions.Add(action.Duplicate(action.Name));
			rv_.Add(new GraphicsObjectExecutionContainer
			{
				// Groups and multi-selections get containers with no actions added here.
				Name = "Group",
				ForObjectType = "Welvoro.CoolSim.Comms.GeometryGroup",
				Rules = "FinishedRun"
			});
			// This ForObjectType comes from the Welvoro.Comm.Graphics namespace rather than
			// Welvoro.CoolSim.Comms, unlike the other containers.
			rv_.Add(new GraphicsObjectExecutionContainer
			{
				Name = "MultiSelection",
				ForObjectType = "Welvoro.Comm.Graphics.Setup.MultiselectionComm",
				Rules = "FinishedRun"
			});
			GraphicsObjectExecutionContainer newDuctContainer;
			// Same combined assign-and-add form as InletsOutLets, so newDuctContainer refers to
			// the container the system holds.
			rv_.Add((ICommBase)(newDuctContainer = new GraphicsObjectExecutionContainer
			{
				Name = "NewDuct",
				ForObjectType = "Welvoro.CoolSim.Comms.NewDuct",
				Rules = "FinishedRun"
			}));
			// NewDuct gets a bare editor. Property order here matches the Diffuser editor.
			newDuctContainer.PassedActions.Add(new ActionOpenEditor
			{
				Name = "OpenEditor",
				FriendlyLabel = "Edit $(ObjectName)",
				EditingObjectId = "$(DataPath)",
				PriorityWeight = 100
			});
			// At this point the system holds 22 containers, 11 of them with a delete copy, and
			// three (CoolingTower, Group, MultiSelection) with no actions.
			return rv_;
		}

		/// <summary>
		/// Builds the action set for message objects: open, remove, and mark as read. All three
		/// share the message object type and the same priority weight.
		/// </summary>
		protected Welvoro.Comm.Extensions.IExecutionContainerSystem createSystemObjectsExecutionSystem(ICommContext context)
		{
			// This system is named "SystemTasks". Unlike the geometry containers, its container
			// sets no Rules value.
			var rv_ = new SystemObjectsActionSystem() { Name = "SystemTasks" };
			SystemObjectsExecutionContainer systemObjectsExecutionContainer;
			// The container matches the "Welvoro.Comm.Extensions.IMessageComm" interface name.
			// Each of its three actions copies that string from the container.
			rv_.Add((ICommBase)(systemObjectsExecutionContainer = new SystemObjectsExecutionContainer
			{
				Name = "MessageObjectActions",
				ForObjectType = "Welvoro.Comm.Extensions.IMessageComm"
			}));
			// The actions are added in the order open, delete, mark as read.
			systemObjectsExecutionContainer.PassedActions.Add(new ActionViewMessage
			{
				Name = "OpenMessage",
				DataPath = "$(DataPath)",
				FriendlyLabel = "Open Message",
				PriorityWeight = 100,
				ForObjectType = systemObjectsExecutionContainer.ForObjectType
			});
			// This is a fresh ActionRemoveObject named "DeleteMessage", separate from the geometry
			// delete template, so retargeting that template never touches it.
			systemObjectsExecutionContainer.PassedActions.Add(new ActionRemoveObject
			{
				Name = "DeleteMessage",
				DataPath = "$(DataPath)",
				FriendlyLabel = "Remove Message",
				PriorityWeight = 100,
				ForObjectType = systemObjectsExecutionContainer.ForObjectType
			});
			systemObjectsExecutionContainer.PassedActions.Add(new ActionMarkMessagesAsRead
			{
				// The label says "Clear All Messages", but the action type marks messages as read.
				Name = "MarkAsRead",
				DataPath = "$(DataPath)",
				FriendlyLabel = "Clear All Messages",
				PriorityWeight = 100,
				ForObjectType = systemObjectsExecutionContainer.ForObjectType
			});
			return rv_;
		}

		/// <summary>
		/// Creates the macros system and registers it on the current application before returning
		/// it, so the caller must not add it again.
		/// </summary>
		public ISpecSystem CreateMacrosSystem(ICommContext context)
		{
			// CurrentApplication is read once. If it is null, the Add call below throws
			// NullReferenceException before anything is returned.
			IApplicationComm obj = context.CurrentApplication;
			ISpecSystem item = new MacrosSystem
			{
				Name = "Macros"
			};
			// The caller receives the same instance that was just added to the application.
			obj.Add(item);
			return item;
		}

		/// <summary>
		/// Builds the object-cache tree of state appliers. The fetched Preferences object is not
		/// used here. The cast throws if the "Preferences" entry is not a PreferencesComm.
		/// </summary>
		public virtual IStateApplierSpecSystem CreateObjectCachesSystem(ICommContext context)
		{
			// The double cast goes through object to PreferencesComm. A null entry passes the cast
			// and leaves obj null, which changes nothing, because obj is not read afterwards.
			PreferencesComm obj = (PreferencesComm)(object)((IContainerComm)context.CurrentApplication)["Preferences"];
			// Five children are added in order: Main, Defaults, Actions, EventLists and
			// ExecutionContainers. Three are plain StateApplierContainers, and two are the
			// Defaults and Actions appliers.
			StateAppliersSpecSystem rv_ = new StateAppliersSpecSystem();
			((ICommBase)rv_).Name = "ObjectCache";
			((IContainerComm)rv_).Add((ICommBase)(new StateApplierContainer
			{
				Name = "Main"
			}));
			((IContainerComm)rv_).Add((ICommBase)(new DefaultsStateApplier
			{
				Name = "Defaults"
			}));
			((IContainerComm)rv_).Add((ICommBase)(new ActionsStateApplier
			{
				Name = "Actions"
			}));
			((IContainerComm)rv_).Add((ICommBase)(new StateApplierContainer
			{
				Name = "EventLists"
			}));
			((IContainerComm)rv_).Add((ICommBase)(new StateApplierContainer
			{
				Name = "ExecutionContainers"
			}));
			// Unlike the macros and data store systems, this tree is returned without being added
			// to the application here.
			return rv_;
		}

		/// <summary>
		/// Creates the data store and registers it on the current application, the same way the
		/// macros system is registered.
		/// </summary>
		public virtual IDataSystem CreateDataStoreSystem(ICommContext context)
		{
			// A null CurrentApplication makes the Add call throw, as in CreateMacrosSystem.
			IApplicationComm obj = context.CurrentApplication;
			IDataSystem item = new DataSystem
			{
				Name = "DataStore"
			};
			// The data store is registered under the name "DataStore" before it is returned.
			obj.Add(item);
			return item;
		}

		/// <summary>
		/// Creates the script shell groups. The system is attached to the application only after
		/// all five groups have been added to it.
		/// </summary>
		public IShellSystem CreateShellSystem(ICommContext context)
		{
			// The application is fetched first but used only at the end, after the groups are
			// built.
			IApplicationComm obj = context.CurrentApplication;
			IShellSystem rv_ = new ShellSystem();
			rv_.Name = "Shells";
			// Groups are added in this order: Interactive, Fast, Common, GUI, RSF. Each is an
			// empty ScriptEngineGroup that differs only by Name.
			rv_.Add((ICommBase)(new ScriptEngineGroup
			{
				Name = "Interactive"
			}));
			rv_.Add((ICommBase)(new ScriptEngineGroup
			{
				Name = "Fast"
			}));
			rv_.Add((ICommBase)(new ScriptEngineGroup
			{
				Name = "Common"
			}));
			rv_.Add((ICommBase)(new ScriptEngineGroup
			{
				Name = "GUI"
			}));
			rv_.Add((ICommBase)(new ScriptEngineGroup
			{
				Name = "RSF"
			}));
			// This is the opposite order to CreateGeneralSystem, which adds the Commands system to
			// the application before filling it.
			obj.Add(rv_);
			return rv_;
		}

		/// <summary>
		/// Starts as an empty string rather than null. It is protected, so derived classes can read
		/// or replace it.
		/// </summary>
		protected string m_workingDirectory = "";

		/// <summary>
		/// The constructor does no setup of its own. The systems in these files are built by the
		/// Create methods.
		/// </summary>
		public CoolSimApplication()
		{
		}
	}
}

/*
 * Root document of a cooling simulation model, holding one Room plus a fixed set of named child
 * containers and property atoms that the constructor creates. GetRoom returns the first Room
 * child, or builds, initializes and attaches a new one; many methods call it, so any of them can
 * create the room. AddGeometryObject picks a container by the object's runtime type, creating the
 * container when needed. It sets the vertical position, keeps shared sort lists in step, then
 * reparents, repairs, refreshes and records undo and redo snapshots. The refresh methods clear the
 * graphics engine under its lock before refreshing the room. After open, repairChildrenConnections
 * walks the containers recursively to rebuild the GUID parent and child links.
 */
namespace Welvoro.CoolSim
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using Welvoro.Comm;
    using Welvoro.Comm.Atoms;
    using Welvoro.Comm.Base;
    using Welvoro.RSFLib;
    using Welvoro.CoolSim.Interfaces;
    using Welvoro.CoolSim.Extensions;
    using Welvoro.Comm.Context;
    using Welvoro.Comm.Specs;
    using Welvoro.Comm.Containers;
    using Welvoro.Comm.Extensions;
    using Welvoro.Comm.Graphics;
    using Welvoro.Comm.Graphics.Interfaces;
    using Welvoro.Graphics.Interfaces;
    using Welvoro.Comm.Utils;
    using Welvoro.Comm.Graphics.Geometry;
    using Welvoro.Comm.Gui.ViewSpecs;
    using Welvoro.Comm.Gui;
    using System.ComponentModel;
    using System.Windows.Forms;
    using Welvoro.Comm.Gui.Interfaces;
    using Welvoro.CoolSim.Comms;

    /// <summary>
    /// Root document comm of a CoolSim model
    /// </summary>
    public class CoolSimDoc : GeometryDocumentComm, IUsesDataAssessment, IDocumentPropertyProxyHolder
    {
        /// <summary>
        /// Static, so it is shared by every document. RefreshGeometry(ICommContext) sets it from
        /// the "Optimize load time" preference just before room.RefreshObject and sets it back to
        /// false right after, so code run during that refresh can read the preference without
        /// looking it up again.
        /// </summary>
        public static bool isLoadedModel = false;
        /// <summary>
        /// Gets the ModelDescription used for the TreeView.
        /// </summary>
        /// <value>
        /// The model description.
        /// </value>
        public StringComm ModelDescription
        {
            // The accessors below look up a child by the exact key that the constructor used in
            // its Add calls and cast it to the atom type, so a key renamed here must also be
            // renamed there.
            get { return (StringComm)this["ModelDescription"]; }
        }

        public LocationInformationComm LocationInformation
        {
            get { return (LocationInformationComm)this["LocationInformation"]; }
        }

        public StringComm ProjectID
        {
            get { return (StringComm)this["ProjectID"]; }
        }

        public BoolComm ParellelRun
        {
            get { return (BoolComm)this["ParellelRun"]; }
        }

        public BoolComm ImportedFromLegacy
        {
            // The key contains spaces and differs from the property name; CreateFromLegacy sets
            // this flag to true after a legacy refresh succeeds.
            get { return (BoolComm)this["Imported From Legacy"]; }
        }


        /// <summary>
        /// Virtual proxy path: it returns an empty string and ignores assignments, so a derived
        /// class must override it to supply a real path.
        /// </summary>
        public virtual string DocumentProxyPath
        {
            get
            {
                return string.Empty;
            }
            set
            {
            }
        }
        /// <summary>
        /// Reports false on every read and drops any assigned value, in line with
        /// GetDocumentProxyObject returning null.
        /// </summary>
        public bool UseDocumentProxyHandler
        {
            get { return false; }
            set { }
        }
        /// <summary>
        /// Initializes a new instance of the <see cref="CoolSimDoc"/> class.
        /// </summary>
        public CoolSimDoc()
        {
            // EditorPropertiesHint is a comma-separated list that customUpdateFromEditor splits to
            // pick which properties merge back from an editor copy; here it names only
            // "ModelDescription".
            base.EditorHandlingHint = EditorHandlingHintType.DefaultHandling;
            this.EditorPropertiesHint = "ModelDescription";

            // Local caches are kept per document
            this.Add("LocalCaches", new CachingHandlerComm());
            // Starts false; only CreateFromLegacy sets it to true.
            this.Add("Imported From Legacy", new BoolComm(false));



            // Each entry is a path to a child container, with a dot marking nesting: "Block
            // Container.PDUs" means the "PDUs" container inside "Block Container". The paths must
            // match the Name values given to the containers added further down. "Pump Container",
            // "GeometryOrgPlane Container" and "Geometry Group Container" are added below but do
            // not appear in this list.
            m_browsableChildren = new List<string>();
            this.m_browsableChildren.Add("Crac Container");
            this.m_browsableChildren.Add("Sensor Container");
            this.m_browsableChildren.Add("Chiller Container");
            this.m_browsableChildren.Add("VelocityIO Container");
            this.m_browsableChildren.Add("GeometryPlane Container");
            this.m_browsableChildren.Add("GeometryLine Container");
            this.m_browsableChildren.Add("Block Container.PDUs");
            this.m_browsableChildren.Add("Block Container.Rectangular Blocks");
            this.m_browsableChildren.Add("Block Container.Cylindrical Blocks");
            this.m_browsableChildren.Add("Block Container.Regular Polygon Blocks");
            this.m_browsableChildren.Add("Block Container.Irregular Polygon Blocks");
            this.m_browsableChildren.Add("Duct Container");
            this.m_browsableChildren.Add("Rack Container");
            this.m_browsableChildren.Add("Tile Container");
            this.m_browsableChildren.Add("Baffle Container");
            this.m_browsableChildren.Add("InletsOutlets Container");
            this.m_browsableChildren.Add("Grill Container");
            this.m_browsableChildren.Add("Supplemental Cooling Container");
            this.m_browsableChildren.Add("Cable Container");

            // Label list with its own order and size (15 labels against 19 paths above), so
            // entries of the two lists do not pair up by index.
            this.m_browsableChildrenDisplayNames = new List<string>();
            this.m_browsableChildrenDisplayNames.Add("Cracs");
            this.m_browsableChildrenDisplayNames.Add("PDUs");
            this.m_browsableChildrenDisplayNames.Add("Racks");
            this.m_browsableChildrenDisplayNames.Add("Blocks.Rectangular Blocks");
            this.m_browsableChildrenDisplayNames.Add("Blocks.Cylindrical Blocks");
            this.m_browsableChildrenDisplayNames.Add("Blocks.Regular Polygon Blocks");
            this.m_browsableChildrenDisplayNames.Add("Blocks.Irregular Polygon Blocks");
            this.m_browsableChildrenDisplayNames.Add("NewDucts");
            this.m_browsableChildrenDisplayNames.Add("Tiles");
            this.m_browsableChildrenDisplayNames.Add("Baffles");
            this.m_browsableChildrenDisplayNames.Add("Grills");
            this.m_browsableChildrenDisplayNames.Add("Supplemental Cooling Systems");
            this.m_browsableChildrenDisplayNames.Add("Cable Cutouts");
            this.m_browsableChildrenDisplayNames.Add("Chillers");
            this.m_browsableChildrenDisplayNames.Add("VelocityIOs");

            // Each container gets a Name that matches its browsable path and an icon resource.
            // AddGeometryObject later finds these containers by type through GetCommChildren, not
            // by name, so the names serve browsing and lookups by key.
            this.Add(new CracContainer { Name = "Crac Container", SmallIconResource = "CRAC_Button_48x48.png" });
            this.Add(new SensorContainer { Name = "Sensor Container", SmallIconResource = "VFD_sensor_icon.png" });
            this.Add(new ChillerContainer { Name = "Chiller Container", SmallIconResource = "chiller_button48x48.png" });
            this.Add(new VelocityIOContainer { Name = "VelocityIO Container", SmallIconResource = "velocity_in_01_42_70.png" });
            this.Add(new PumpContainer { Name = "Pump Container", SmallIconResource = "pump_button_48x48.png" });
            this.Add(new GeometryPlaneContainer { Name = "GeometryPlane Container", SmallIconResource = "" });
            this.Add(new GeometryOrgPlaneContainer { Name = "GeometryOrgPlane Container", SmallIconResource = "" });
            // The block container holds five nested BlockContainers. AddGeometryObject looks them
            // up by these exact names ("PDUs", "Rectangular Blocks", "Cylindrical Blocks",
            // "Regular Polygon Blocks", "Irregular Polygon Blocks") and recreates any that is
            // missing.
            BlockContainer blockContainer = new BlockContainer
            {
                Name = "Block Container"
            };
            this.Add(blockContainer);
            blockContainer.Add(new BlockContainer { Name = "PDUs", SmallIconResource = "PDU_Button_48x48.png" });
            blockContainer.Add(new BlockContainer { Name = "Rectangular Blocks", SmallIconResource = "Rectangular_Block_Button_48x48.png" });
            blockContainer.Add(new BlockContainer { Name = "Cylindrical Blocks", SmallIconResource = "Cylindrical_Block_Button_48x48.png" });
            blockContainer.Add(new BlockContainer { Name = "Regular Polygon Blocks", SmallIconResource = "Polygon_Button_48x48.png" });
            blockContainer.Add(new BlockContainer { Name = "Irregular Polygon Blocks", SmallIconResource = "Polygon_Button_48x48.png" });
            this.Add(new DuctContainer { Name = "Duct Container", SmallIconResource = "Ducts_Diffusers_Button_48x48.png" });
            this.Add(new RackRowContainer { Name = "Rack Container", SmallIconResource = "RackRow_Button_48x48.png" });
            this.Add(new TileRowContainer { Name = "Tile Container", SmallIconResource = "Tile_Button_48x48.png" });
            this.Add(new BaffleContainer { Name = "Baffle Container", SmallIconResource = "Baffle_Button_48x48.png" });
            this.Add(new InletsOutletsContainer { Name = "InletsOutlets Container" });
            this.Add(new GrillContainer { Name = "Grill Container", SmallIconResource = "Ceiling_Grille_Button_48x48.png" });
            this.Add(new SupplementalCoolingContainer { Name = "Supplemental Cooling Container", SmallIconResource = "SupCool_Button_48x48.png" });
            this.Add(new CableContainer { SmallIconResource = "Cable_Cutout_Button_48x48.png", Name = "Cable Container" });
            this.Add(new GeometryGroupContainer { Name = "Geometry Group Container", SmallIconResource = "RackRow_Button_48x48.png" });

            // These atoms are added after the containers and are reached through the typed
            // accessors and DataAssessmentRoot by these keys.
            this.Add("ModelDescription", new StringComm(string.Empty));
            this.Add("LocationInformation", new LocationInformationComm());
            this.Add("AssessmentMacro", new CoolSimMacroComm());
            this.Add("DataAssessmentRoot", new DataAssessmentGroupComm());
            this.Add("ProjectID", new StringComm(string.Empty));
            this.Add("ParellelRun", new BoolComm(false));
        }

        /// <summary>
        /// Determines whether this instance has rack builder.
        /// </summary>
        /// <returns></returns>
        [LaunchableMethod("CoolSim")]
        public virtual bool HasRackBuilder()
        {
            // The constructor never adds this key, so a freshly constructed document returns false
            // until a child with that key is added.
            return this.Contains("RackBuilder Object Module");
        }

        /// <summary>
        /// Adds the context info.
        /// </summary>
        /// <param name="context">The context.</param>
        protected override void addContextInfo(ICommContext context)
        {
            // Base context data is added first; the document is then also registered under
            // "CurrentCoolSimDocument" so code holding only the context can reach it.
            base.addContextInfo(context);
            context.AddObjectItem("CurrentCoolSimDocument", this);
        }

        /// <summary>
        /// Removes the legacy data.
        /// </summary>
        /// <param name="context">The context.</param>
        public virtual void RemoveLegacyData(ICommContext context)
        {
            // Returns without work when no room is available, then enumerates containers named
            // "Legacy" found by the recursive search.
            Room room = GetRoom();
            if (room == null)
                return;
            foreach (IContainerComm container in room.GetCommChildrenByName<IContainerComm>("Legacy", true))
            {
            }
        }

        /// <summary>
        /// Creates from legacy.
        /// </summary>
        /// <param name="keepOldData">if set to <c>true</c> [keep old data].</param>
        /// <param name="context">The context.</param>
        /// <returns></returns>
        [LaunchableMethod("Graphics")]
        public override bool CreateFromLegacy(bool keepOldData, ICommContext context)
        {
            // If the graphics lock cannot be taken within the 1000 passed to AcquireLock, nothing
            // changes and false is returned. Otherwise the document is registered as
            // "LocalGeometryRootDocument" and all graphics are deleted. The lock is released
            // before the room is rebuilt from legacy data, so the rebuild itself runs without
            // holding it.
            if (GraphicsEngine.AcquireLock(1000))
            {
                context.AddObjectItem("LocalGeometryRootDocument", this);
                GraphicsEngine.DeleteAll();

                GraphicsEngine.ReleaseLock();
                Room room = GetRoom();
                if (room != null)
                {
                    room.RefreshFromLegacy(context);
                    // The flag is set only after RefreshFromLegacy returns, so a document whose
                    // room is missing keeps the flag false.
                    ImportedFromLegacy.Value = true;

                    if (!keepOldData)
                    {
                        foreach (IContainerComm container in room.GetCommChildrenByName<IContainerComm>("Legacy", true))
                        {
                        }
                    }

                    // True means the graphics were cleared and the room was rebuilt; false means
                    // the lock was not acquired or there was no room.
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Refreshes the geometry.
        /// </summary>
        /// <returns></returns>
        [LaunchableMethod("Graphics")]
        public override bool RefreshGeometry()
        {
            // Same lock, clear and release sequence as CreateFromLegacy, but it uses the
            // document's own CurrentContext. After the lock is taken, the result is simply whether
            // a room exists.
            if (GraphicsEngine.AcquireLock(1000))
            {
                this.CurrentContext.AddObjectItem("LocalGeometryRootDocument", this);
                GraphicsEngine.DeleteAll();

                GraphicsEngine.ReleaseLock();
                Room room = GetRoom();
                if (room != null)
                {
                    room.RefreshObject(this.CurrentContext);
                }
                return (room != null);
            }

            return false;
        }

        /// <summary>
        /// Refreshes the geometry.
        /// </summary>
        /// <param name="context">The context.</param>
        /// <returns></returns>
        [LaunchableMethod("Graphics")]
        public override bool RefreshGeometry(ICommContext context)
        {
            // Here the graphics are cleared and the lock released before the document is
            // registered in the supplied context. Both steps still finish before the room refresh
            // starts.
            if (GraphicsEngine.AcquireLock(1000))
            {
                GraphicsEngine.DeleteAll();

                GraphicsEngine.ReleaseLock();

                context.AddObjectItem("LocalGeometryRootDocument", this);

                Room room = GetRoom();

                if (room != null)
                {
                    // The preferences container is read from CurrentMainApplication, not
                    // CurrentApplication; the cast fails if the "Preferences" child does not
                    // implement IPreferencesComm.
                    IPreferencesComm preferenceContainer = (IPreferencesComm)((IContainerComm)context.CurrentMainApplication)["Preferences"];
                    // The static flag holds the preference only for the duration of
                    // room.RefreshObject. For example, with "Optimize load time" on, the flag is
                    // true during the refresh and false again once it returns.
                    isLoadedModel = preferenceContainer.GetPreferenceAsBool("Advanced/LoadTime", "Optimize load time", context);
                    room.RefreshObject(context);
                    isLoadedModel = false;
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Gets the root.
        /// </summary>
        /// <param name="context">The context.</param>
        /// <returns></returns>
        public override IDocumentComm GetRoot(ICommContext context)
        {
            // The document's root for callers of GetRoot is its Room, reached through
            // GetGeometricRoot, which can create the room if none exists.
            return GetGeometricRoot(context);
        }

        /// <summary>
        /// Gets the geometric root.
        /// </summary>
        /// <param name="context">The context.</param>
        /// <returns></returns>
        [LaunchableMethod("Graphics")]
        public override IGeometryComm GetGeometricRoot(ICommContext context)
        {
            return GetRoom();
        }


        /// <summary>
        /// Gets the room.
        /// </summary>
        /// <returns></returns>
        [LaunchableMethod("CoolSim")]
        public virtual Room GetRoom()
        {
            // Only the document's Room children are searched, and the first one wins. When there
            // is none, a room comes from the "Defaults" state applier if it has a default
            // registered for the Room type name, and otherwise from new Room(). Its geometry
            // containers are initialized and its units reset. It is then attached with base.Add,
            // which bypasses this class's Add override, and later calls find it as an existing
            // child.
            List<Room> rooms = GetCommChildren<Room>(false);
            Room room = null;
            if (rooms.Count > 0)
            {
                room = rooms[0];
                if (room != null)
                    return room;
            }

            // The chain of casts goes CurrentApplication, then "StateAppliers", then "Defaults".
            // Each cast throws InvalidCastException if the object found has a different type, and
            // CurrentContext must be set for this line to work.
            DefaultsStateApplier defaults = (DefaultsStateApplier)((IContainerComm)(IStateApplierSpecSystem)((IContainerComm)CurrentContext.CurrentApplication)["StateAppliers"])["Defaults"];

            if (defaults.HasDefaultForType("Welvoro.CoolSim.Comms.Room"))
                room = (Room)defaults.GetDefaultObject("Welvoro.CoolSim.Comms.Room");
            else
                room = new Room();
            foreach (IGeometryContainer geom in room.GetCommChildren<IGeometryContainer>(false))
            {
                geom.InitializeContainer(this.CurrentContext);
            }
            room.ResetUnits(true, this.CurrentContext);
            base.Add(room);

            return room;
        }

        /// <summary>
        /// Determines whether this instance [can add object] the specified item comm.
        /// </summary>
        /// <param name="itemComm">The item comm.</param>
        /// <returns>
        ///   <c>true</c> if this instance [can add object] the specified item comm; otherwise, <c>false</c>.
        /// </returns>
        public override bool CanAddObject(ICommBase itemComm)
        {
            // Accepts any geometry object on top of whatever the base type accepts.
            return itemComm is IGeometryComm || base.CanAddObject(itemComm);
        }

        /// <summary>
        /// Adds the specified item comm.
        /// </summary>
        /// <param name="itemComm">The item comm.</param>
        public override void Add(ICommBase itemComm, int insertAt)
        {
            // Geometry other than a Room goes through AddGeometryObject with addToRoom and autoFix
            // both true and the document's CurrentContext, so insertAt is ignored for it. A Room,
            // and anything that is not geometry, goes to base.Add at the requested position.
            if ((itemComm is IGeometryComm) && !(itemComm is Room))
            {
                this.AddGeometryObject((IGeometryComm)itemComm, true, true, this.CurrentContext);
            }
            else
            {
                base.Add(itemComm, insertAt);
            }
        }

        [LaunchableMethod("Graphics")]
        public override IGeometryComm AddGeometryObjectFromType(string id, CBTriplet<double, double, double> position, bool addToRoot, bool autoFix, ICommContext context)
        {
            // The defaults applier is read through CurrentContext, while the rest of the method
            // uses the context parameter. The id is turned into a full type name, and CommFactory
            // builds an instance of that type.
            DefaultsStateApplier defaults = (DefaultsStateApplier)((IContainerComm)(IStateApplierSpecSystem)((IContainerComm)CurrentContext.CurrentApplication)["StateAppliers"])["Defaults"];
            string type = DefaultsStateApplier.GetFullTypeFromId(id);
            IGeometryComm geom = (IGeometryComm)CommFactory.GetComm(type);
            // When the factory cannot build the type, an error naming both the type and the id is
            // logged and null is returned, so callers must check for null.
            if (null == geom)
            {
                context.CurrentApplication.GetMessageLibrary().AddError("Failed to Create Geometry Object", "Failed to create object with type "
                  + type + " with id = " + id
                  + "\nAddGeomertyObjectFromType()", context);
                return null;
            }

            // Each child geometry container of the new object is initialized before defaults are
            // applied to it.
            foreach (IGeometryContainer geomChild in geom.GetCommChildren<IGeometryContainer>(false))
            {
                geomChild.InitializeContainer(context);
            }

            // Id-specific defaults are tried first; the generic defaults for the type run only
            // when those return false, because && short-circuits. Only when both fail is the size
            // forced to 1 x 1 x 1 and a warning logged.
            if (!defaults.ApplyDefaults(geom, id) && !defaults.ApplyDefaults(geom))
            {
                geom.Size.X.Value = 1;
                geom.Size.Y.Value = 1;
                geom.Size.Z.Value = 1;
                context.CurrentApplication.GetMessageLibrary().AddWarning("Apply Default Propteries", string.Format("Failed to apply default properties for {0} with id = {1}\nAddGeomertyObjectFromType()", geom, id), context);
            }


            // The "General" / "Object Insert Position" preference string is parsed into an
            // ObjectInsertPlacementAdjustment, and DoPlacementReadjustment then positions the
            // object relative to the requested position.
            ObjectInsertPlacementAdjustment plac = Enum<ObjectInsertPlacementAdjustment>.Parse(((IPreferencesComm)((IContainerComm)context.CurrentMainApplication)["Preferences"]).GetPreferenceAsString("General", "Object Insert Position", context), false, true);
            CBTriple<double> pos = new CBTriple<double>(position.First, geom.Size.Y.Value * 0.5, position.Third);
            geom.DoPlacementReadjustment(plac, position, true, context);

            // This call passes isCopy false. For types whose branch below sets the vertical
            // translation on non-copies, that Y overrides whatever Y the placement readjustment
            // produced.
            this.AddGeometryObject(geom, addToRoot, autoFix, false, context);

            return geom;
        }

        /// <summary>
        /// Adds the geometry object.
        /// </summary>
        /// <param name="geom">The geom.</param>
        /// <param name="addToRoom">if set to <c>true</c> [add to room].</param>
        /// <param name="autoFix">if set to <c>true</c> [auto fix].</param>
        /// <param name="context">The context.</param>
        [LaunchableMethod("Graphics")]
        public override void AddGeometryObject(IGeometryComm geom, bool addToRoom, bool autoFix, bool isCopy, ICommContext context)
        {
            // This dictionary is passed to Repair in the autoFix step at the end of the method.
            Dictionary<string, object> dataChanges = new Dictionary<string, object>();

            // The type tests run in order and only the first match applies, so order matters:
            // Grill is explicitly excluded from the GeometryOrgPlaneComm test, and
            // SupplementalCooler is tested before GeometryGroup. An object that matches no test
            // lands in no container but still goes through the reparent, repair, refresh and
            // snapshot steps at the end.
            if (geom is Crac)
            {
                // Container lookup used by most branches: exactly one existing container is
                // reused. With zero containers, or more than one, a new container is created,
                // named after its Type and added, so two existing containers lead to a third.
                List<CracContainer> cracContainers = GetCommChildren<CracContainer>(false);
                CracContainer cracContainer = null;
                if (cracContainers.Count == 1)
                {
                    cracContainer = cracContainers[0];
                }
                else
                {
                    cracContainer = new CracContainer();
                    cracContainer.Name = cracContainer.Type;
                    Add(cracContainer);
                }

                // A new object, or any reference even when copied, is centred half its height
                // above First.Y of the room bounds. For example, with First.Y = 0 and Size.Y =
                // 2.0, the translation Y becomes 1.0.
                if (!isCopy || geom.IsReference)
                {
                    geom.Transform.Translation.Y.Value = GetRoom().GetRoomBounds(context).First.Y + (geom.Size.Y.Value * 0.5);
                }


                cracContainer.Add(geom);
                // After the add, every crac in the container is checked against the list returned
                // by CracSortContainer.GetInstance(). Cracs the list does not contain are
                // appended. For one it already holds, the first entry with the same Name is
                // replaced at the same index, so list order stays the same while the entry points
                // to the current object.
                CracSortContainer crcSortCont = CracSortContainer.GetInstance();
                foreach (Crac crc in cracContainer)
                {
                    if (crcSortCont.NotContain(crc))
                    {
                        crcSortCont.AddCrac(crc);
                    }

                    else
                    {
                        foreach (Crac crcSortContItem in crcSortCont.ItemList)
                        {
                            if (crc.Name == crcSortContItem.Name)
                            {
                                int index = crcSortCont.ItemList.IndexOf(crcSortContItem);
                                crcSortCont.ItemList.RemoveAt(index);
                                crcSortCont.ItemList.Insert(index, crc);
                                break;
                            }
                        }
                    }
                }
            }
            else if (geom is Sensor)
            {
                List<SensorContainer> sensorContainers = GetCommChildren<SensorContainer>(false);
                SensorContainer sensorContainer = null;
                if (sensorContainers.Count == 1)
                {
                    sensorContainer = sensorContainers[0];
                }
                else
                {
                    sensorContainer = new SensorContainer();
                    sensorContainer.Name = sensorContainer.Type;
                    Add(sensorContainer);
                }

                if (!isCopy || geom.IsReference)
                {
                    // Sensors do not use the room bounds. With a nonzero supply plenum height, Y
                    // is minus half of it, so a plenum of 0.6 gives -0.3. Otherwise Y is a tenth
                    // of the room height, so 3.0 gives 0.3.
                    if (GetRoom().SupplyPlenumHeight.Value != 0)
                    {
                        geom.Transform.Translation.Y.Value = (GetRoom().SupplyPlenumHeight.Value * 0.5) * -1;
                    }
                    else
                    {
                        geom.Transform.Translation.Y.Value = (GetRoom().Size.Y.Value * 0.1);
                    }
                }


                sensorContainer.Add(geom);
            }

            else if (geom is Chiller)
            {
                List<ChillerContainer> chillerContainers = GetCommChildren<ChillerContainer>(false);
                ChillerContainer chillerContainer = null;
                if (chillerContainers.Count == 1)
                {
                    chillerContainer = chillerContainers[0];
                }
                else
                {
                    chillerContainer = new ChillerContainer();
                    chillerContainer.Name = chillerContainer.Type;
                    Add(chillerContainer);
                }

                if (!isCopy || geom.IsReference)
                {
                    // Same placement as cracs: half the chiller's height above First.Y of the room
                    // bounds, applied to new objects and references.
                    geom.Transform.Translation.Y.Value = GetRoom().GetRoomBounds(context).First.Y + (geom.Size.Y.Value * 0.5);
                }

                chillerContainer.Add(geom);
            }

            else if (geom is InletsOutlets)
            {
                List<InletsOutletsContainer> inletOutletContainers = GetCommChildren<InletsOutletsContainer>(false);
                InletsOutletsContainer inletOutletContainer = null;
                if (inletOutletContainers.Count == 1)
                {
                    inletOutletContainer = inletOutletContainers[0];
                }
                else
                {
                    inletOutletContainer = new InletsOutletsContainer();
                    inletOutletContainer.Name = inletOutletContainer.Type;
                    Add(inletOutletContainer);
                }

                if (!isCopy || geom.IsReference)
                {
                    // Inlets and outlets get the same half-height placement above First.Y as cracs
                    // and chillers.
                    geom.Transform.Translation.Y.Value = GetRoom().GetRoomBounds(context).First.Y + (geom.Size.Y.Value * 0.5);
                }

                inletOutletContainer.Add(geom);

            }

            else if (geom is VelocityIO)
            {
                List<VelocityIOContainer> velocityIOContainers = GetCommChildren<VelocityIOContainer>(false);
                VelocityIOContainer velocityIOContainer = null;
                if (velocityIOContainers.Count == 1)
                {
                    velocityIOContainer = velocityIOContainers[0];
                }
                else
                {
                    velocityIOContainer = new VelocityIOContainer();
                    velocityIOContainer.Name = velocityIOContainer.Type;
                    Add(velocityIOContainer);
                }

                if (!isCopy || geom.IsReference)
                {
                    geom.Transform.Translation.Y.Value = GetRoom().GetRoomBounds(context).First.Y + (geom.Size.Y.Value * 0.5);
                }

                velocityIOContainer.Add(geom);
                // Keeps the list from VelContainer.GetInstance() in step the same way as the crac
                // sort list: new items are appended and matches by Name are replaced at their
                // index.
                VelContainer velContainer = VelContainer.GetInstance();
                foreach (VelocityIO vel in velocityIOContainer)
                {
                    if (velContainer.NotContain(vel))
                    {
                        velContainer.AddVelocityIO(vel);
                    }

                    else
                    {
                        foreach (VelocityIO velContainerItem in velContainer.velocityIOList)
                        {
                            if (vel.Name == velContainerItem.Name)
                            {
                                int index = velContainer.velocityIOList.IndexOf(velContainerItem);
                                velContainer.velocityIOList.RemoveAt(index);
                                velContainer.velocityIOList.Insert(index, vel);
                                break;
                            }
                        }
                    }
                }
            }

            else if (geom is GeometryPlaneComm)
            {
                // Planes are stored without any vertical adjustment.
                List<GeometryPlaneContainer> geometryPlaneContainers = GetCommChildren<GeometryPlaneContainer>(false);
                GeometryPlaneContainer geometryPlaneContainer = null;
                if (geometryPlaneContainers.Count == 1)
                {
                    geometryPlaneContainer = geometryPlaneContainers[0];
                }
                else
                {
                    geometryPlaneContainer = new GeometryPlaneContainer();
                    geometryPlaneContainer.Name = geometryPlaneContainer.Type;
                    Add(geometryPlaneContainer);
                }
                geometryPlaneContainer.Add(geom);
            }

            else if (geom is GeometryOrgPlaneComm && !(geom is Grill))
            {
                // Grills are excluded from this branch by the test above, so they reach the Grill
                // branch further down.
                List<GeometryOrgPlaneContainer> geometryOrgPlaneContainers = GetCommChildren<GeometryOrgPlaneContainer>(false);
                GeometryOrgPlaneContainer geometryOrgPlaneContainer = null;
                if (geometryOrgPlaneContainers.Count == 1)
                {
                    geometryOrgPlaneContainer = geometryOrgPlaneContainers[0];
                }
                else
                {
                    geometryOrgPlaneContainer = new GeometryOrgPlaneContainer();
                    geometryOrgPlaneContainer.Name = geometryOrgPlaneContainer.Type;
                    Add(geometryOrgPlaneContainer);
                }
                geometryOrgPlaneContainer.Add(geom);
            }

            else if (geom is CoolingTower)
            {
                List<CoolingTowerContainer> coolingTowerContainers = GetCommChildren<CoolingTowerContainer>(false);
                CoolingTowerContainer coolingTowerContainer = null;
                if (coolingTowerContainers.Count == 1)
                {
                    coolingTowerContainer = coolingTowerContainers[0];
                }
                else
                {
                    coolingTowerContainer = new CoolingTowerContainer();
                    coolingTowerContainer.Name = coolingTowerContainer.Type;
                    Add(coolingTowerContainer);
                }

                if (!isCopy || geom.IsReference)
                {
                    // Cooling towers get the same half-height placement above First.Y of the room
                    // bounds.
                    geom.Transform.Translation.Y.Value = GetRoom().GetRoomBounds(context).First.Y + (geom.Size.Y.Value * 0.5);
                }


                coolingTowerContainer.Add(geom);
            }

            else if (geom is Pump)
            {
                List<PumpContainer> pumpContainers = GetCommChildren<PumpContainer>(false);
                PumpContainer pumpContainer = null;
                if (pumpContainers.Count == 1)
                {
                    pumpContainer = pumpContainers[0];
                }
                else
                {
                    pumpContainer = new PumpContainer();
                    pumpContainer.Name = pumpContainer.Type;
                    Add(pumpContainer);
                }

                if (!isCopy || geom.IsReference)
                {
                    // Pumps get the same half-height placement above First.Y of the room bounds.
                    geom.Transform.Translation.Y.Value = GetRoom().GetRoomBounds(context).First.Y + (geom.Size.Y.Value * 0.5);
                }


                pumpContainer.Add(geom);
            }
            else if (geom is GeometryLineComm)
            {
                // Line geometry goes into a CSLineContainer, found or created the same way as the
                // other containers.
                List<CSLineContainer> csLineContainers = GetCommChildren<CSLineContainer>(false);
                CSLineContainer csLineContainer = null;
                if (csLineContainers.Count == 1)
                {
                    csLineContainer = csLineContainers[0];
                }
                else
                {
                    csLineContainer = new CSLineContainer();
                    csLineContainer.Name = csLineContainer.Type;
                    Add(csLineContainer);
                }

                if (!isCopy || geom.IsReference)
                {
                    geom.Transform.Translation.Y.Value = GetRoom().GetRoomBounds(context).First.Y + (geom.Size.Y.Value * 0.5);
                }


                csLineContainer.Add(geom);
            }
            else if (geom is RackRow)
            {
                List<RackRowContainer> rackContainers = GetCommChildren<RackRowContainer>(false);

                RackRowContainer rackContainer = null;
                if (rackContainers.Count == 1)
                {
                    rackContainer = rackContainers[0];
                }
                else
                {
                    rackContainer = new RackRowContainer();
                    rackContainer.Name = rackContainer.Type;
                    Add(rackContainer);
                }

                // Rack rows are placed only when the row is not a copy, not a reference, not
                // inheriting and not an archival item. This is stricter than the other branches,
                // where being a reference on its own forces placement.
                RackRow rackRow = (RackRow)geom;
                if (!isCopy && !geom.IsReference && !geom.IsInheriting && !geom.IsArchivalItem)
                {
                    geom.Transform.Translation.Y.Value = GetRoom().GetRoomBounds(context).First.Y + (geom.Size.Y.Value * 0.5);
                }

                rackContainer.Add(geom);

                // The single & evaluates both bools but gives the same result as &&. The row's
                // child locations are refreshed and racks are added until DefaultRackCount is
                // reached, then UpdateBounds runs. Any shift UpdateBounds caused is then
                // subtracted. For example, X = 5.0 moving to 5.4 gives diffX = 0.4, and X goes
                // back to 5.0. Children are refreshed again to follow the restored position.
                if (!isCopy & autoFix)
                {
                    double diffX, diffY, diffZ;
                    rackRow.RefreshChildLocations(context);
                    double xPos = rackRow.Transform.Translation.X.Value;
                    double yPos = rackRow.Transform.Translation.Y.Value;
                    double zPos = rackRow.Transform.Translation.Z.Value;
                    while (rackRow.Racks.DefaultRackCount > rackRow.Racks.Count)
                    {
                        rackRow.AddRack(context);
                    }
                    rackRow.UpdateBounds(context);
                    diffX = rackRow.Transform.Translation.X.Value - xPos;
                    diffY = rackRow.Transform.Translation.Y.Value - yPos;
                    diffZ = rackRow.Transform.Translation.Z.Value - zPos;
                    rackRow.Transform.Translation.X.Value -= diffX;
                    rackRow.Transform.Translation.Y.Value -= diffY;
                    rackRow.Transform.Translation.Z.Value -= diffZ;
                    rackRow.RefreshChildLocations(context);
                }

                // The rack sort list is synced like the crac list: rows not yet present are
                // appended, and rows already present replace the first entry with the same Name.
                RackSortContainer rckSortCont = RackSortContainer.GetInstance();
                foreach (RackRow rack in rackContainer)
                {
                    if (rckSortCont.NotContain(rack))
                    {

                        rckSortCont.AddRack(rack);
                    }
                    else
                    {
                        foreach (RackRow rackSortContItem in rckSortCont.ItemList)
                        {
                            if (rack.Name == rackSortContItem.Name)
                            {
                                int index = rckSortCont.ItemList.IndexOf(rackSortContItem);
                                rckSortCont.ItemList.RemoveAt(index);
                                rckSortCont.ItemList.Insert(index, rack);
                                break;
                            }
                        }
                    }
                }
            }

            else if (geom is SupplementalCooler)
            {
                List<SupplementalCoolingContainer> supplementalCoolingContainers = GetCommChildren<SupplementalCoolingContainer>(false);
                SupplementalCoolingContainer supCoolingContainer = null;
                if (supplementalCoolingContainers.Count == 1)
                {
                    supCoolingContainer = supplementalCoolingContainers[0];
                }
                else
                {
                    supCoolingContainer = new SupplementalCoolingContainer();
                    supCoolingContainer.Name = supCoolingContainer.Type;
                    Add(supCoolingContainer);
                }

                // The cooler is added before the autoFix step so it is already in the container
                // when a companion is created.
                SupplementalCooler supCooler = (SupplementalCooler)geom;
                supCoolingContainer.Add(geom);

                if (!isCopy & autoFix)
                {
                    double xPos = supCooler.Transform.Translation.X.Value;
                    double yPos = supCooler.Transform.Translation.Y.Value;
                    double zPos = supCooler.Transform.Translation.Z.Value;
                    // A cooler with no GeometryParent gets a companion from AddSupCooler, added to
                    // the same container under the companion's Name. The cooler's own translation
                    // is then restored to its values from before that call, using the same
                    // subtraction as for rack rows.
                    if (supCooler.GeometryParent == null)
                    {
                        SupplementalCooler wtrClr = supCooler.AddSupCooler(context, geom);
                        supCoolingContainer.Add(wtrClr.Name, wtrClr);
                    }
                    double diffX, diffY, diffZ;
                    diffX = supCooler.Transform.Translation.X.Value - xPos;
                    diffY = supCooler.Transform.Translation.Y.Value - yPos;
                    diffZ = supCooler.Transform.Translation.Z.Value - zPos;
                    supCooler.Transform.Translation.X.Value -= diffX;
                    supCooler.Transform.Translation.Y.Value -= diffY;
                    supCooler.Transform.Translation.Z.Value -= diffZ;
                }
            }
            else if (geom is Grill)
            {
                List<GrillContainer> grillContainers = GetCommChildren<GrillContainer>(false);

                GrillContainer grillContainer = null;
                if (grillContainers.Count == 1)
                {
                    grillContainer = grillContainers[0];
                }
                else
                {
                    grillContainer = new GrillContainer();
                    grillContainer.Name = grillContainer.Type;
                    Add(grillContainer);
                }

                // Grills are always moved to Second.Y of the room bounds, copies included, and get
                // no half-height offset.
                geom.Transform.Translation.Y.Value = GetRoom().GetRoomBounds(context).Second.Y;

                grillContainer.Add(geom);
            }
            else if (geom is Cutout)
            {
                List<CableContainer> grillContainers = GetCommChildren<CableContainer>(false);

                CableContainer grillContainer = null;
                if (grillContainers.Count == 1)
                {
                    grillContainer = grillContainers[0];
                }
                else
                {
                    grillContainer = new CableContainer();
                    grillContainer.Name = grillContainer.Type;
                    Add(grillContainer);
                }
                // Cable cutouts sit at First.Y with no half-height offset, and only when not a
                // copy; being a reference does not force placement here.
                if (!isCopy)
                {
                    geom.Transform.Translation.Y.Value = GetRoom().GetRoomBounds(context).First.Y;
                }

                grillContainer.Add(geom);

                // The cutout sort list is synced like the crac list, using CutOutList and
                // AddCoutOut.
                CableSortContainer cableSortCont = CableSortContainer.GetInstance();
                foreach (Cutout cutout in grillContainer)
                {
                    if (cableSortCont.NotContain(cutout))
                    {
                        cableSortCont.AddCoutOut(cutout);
                    }

                    else
                    {
                        foreach (Cutout cutoutSortItem in cableSortCont.CutOutList)
                        {
                            if (cutout.Name == cutoutSortItem.Name)
                            {
                                int index = cableSortCont.CutOutList.IndexOf(cutoutSortItem);
                                cableSortCont.CutOutList.RemoveAt(index);
                                cableSortCont.CutOutList.Insert(index, cutout);
                                break;
                            }
                        }
                    }
                }
            }

            else if (geom is TileRow)
            {
                List<TileRowContainer> tileRowContainers = GetCommChildren<TileRowContainer>(false);
                // Tile rows are never given a vertical position by this method; only the autoFix
                // step below touches their layout.
                TileRow tileRow = (TileRow)geom;

                TileRowContainer tileRowContainer = null;
                if (tileRowContainers.Count == 1)
                {
                    tileRowContainer = tileRowContainers[0];
                }
                else
                {
                    tileRowContainer = new TileRowContainer();
                    tileRowContainer.Name = tileRowContainer.Type;
                    Add(tileRowContainer);
                }
                tileRowContainer.Add(geom);

                if (!isCopy & autoFix)
                {
                    // A row reporting no geometry children has each entry of Tiles re-parented to
                    // the row, so that the location refresh and bound update below see the tiles
                    // as its children.
                    if (tileRow.GetAllGeometryChildren(context).Count == 0)
                    {
                        for (int i = 0; i < tileRow.Tiles.Count; i++)
                        {
                            ((IGeometryComm)tileRow.Tiles[i]).SetParentGeometryComm(tileRow);
                        }
                    }
                    tileRow.RefreshChildLocations(context);

                    // Tiles are added until DefaultTileCount is reached. Unlike rack rows, the
                    // row's translation is not restored after UpdateBounds.
                    while (tileRow.Tiles.DefaultTileCount > tileRow.Tiles.Count)
                    {
                        tileRow.AddTile(context);
                    }
                    tileRow.UpdateBounds(context);
                }
                // The tile sort list is synced like the crac list, using TileList.
                TileSortContainer tileSortCont = TileSortContainer.GetInstance();
                foreach (TileRow tile in tileRowContainer)
                {
                    if (tileSortCont.NotContain(tile))
                    {
                        tileSortCont.AddTile(tile);
                    }

                    else
                    {
                        foreach (TileRow tileSortItem in tileSortCont.TileList)
                        {
                            if (tile.Name == tileSortItem.Name)
                            {
                                int index = tileSortCont.TileList.IndexOf(tileSortItem);
                                tileSortCont.TileList.RemoveAt(index);
                                tileSortCont.TileList.Insert(index, tile);
                                break;
                            }
                        }
                    }
                }
            }
            else if (geom is Baffle)
            {
                List<BaffleContainer> baffleContainers = GetCommChildren<BaffleContainer>(false);

                BaffleContainer baffleContainer = null;
                if (baffleContainers.Count == 1)
                {
                    baffleContainer = baffleContainers[0];
                }
                else
                {
                    baffleContainer = new BaffleContainer();
                    baffleContainer.Name = baffleContainer.Type;
                    Add(baffleContainer);
                }

                baffleContainer.Add(geom);

                // The baffle sort list is synced like the crac list, using baffleList.
                BaffleSortContainer baffleSortCont = BaffleSortContainer.GetInstance();
                foreach (Baffle baffle in baffleContainer)
                {
                    if (baffleSortCont.NotContain(baffle))
                    {
                        baffleSortCont.AddBaffle(baffle);
                    }

                    else
                    {
                        foreach (Baffle baffleSortItem in baffleSortCont.baffleList)
                        {
                            if (baffle.Name == baffleSortItem.Name)
                            {
                                int index = baffleSortCont.baffleList.IndexOf(baffleSortItem);
                                baffleSortCont.baffleList.RemoveAt(index);
                                baffleSortCont.baffleList.Insert(index, baffle);
                                break;
                            }
                        }
                    }
                }
            }
            else if (geom is IBlock)
            {
                // Blocks reuse the first BlockContainer whenever at least one exists (Count > 0,
                // not == 1), so the constructor's "Block Container" is used rather than a new one
                // being created.
                List<BlockContainer> blockContainers = GetCommChildren<BlockContainer>(false);
                BlockContainer blockContainer = null;

                if (blockContainers.Count > 0)
                {
                    blockContainer = blockContainers[0];
                }
                else
                {
                    blockContainer = new BlockContainer();
                    blockContainer.Name = @"Block Container";
                    Add(blockContainer);

                }
                // Each block kind goes into the nested container with its fixed name, created on
                // demand. An IBlock that is none of the five tested kinds is added to no
                // container.
                if (geom is PDU)
                {
                    BlockContainer pduBlock = null;

                    if (!blockContainer.Contains("PDUs"))
                    {
                        pduBlock = new BlockContainer();
                        pduBlock.Name = "PDUs";
                        blockContainer.Add(pduBlock);
                    }
                    else
                    {
                        pduBlock = (BlockContainer)blockContainer["PDUs"];
                    }

                    // Only PDUs among the blocks are placed vertically, half their height above
                    // First.Y, and only when not a copy.
                    if (!isCopy)
                    {
                        geom.Transform.Translation.Y.Value = GetRoom().GetRoomBounds(context).First.Y + (geom.Size.Y.Value * 0.5);
                    }


                    pduBlock.Add(geom);

                    // The PDU sort list from HDUSortContainer.GetInstance() is synced like the
                    // crac list, using PDUList and AddPDU.
                    HDUSortContainer pduSortCont = HDUSortContainer.GetInstance();
                    foreach (PDU pdu in pduBlock)
                    {
                        if (pduSortCont.NotContain(pdu))
                        {
                            pduSortCont.AddPDU(pdu);
                        }

                        else
                        {
                            foreach (PDU pduSortContItem in pduSortCont.PDUList)
                            {
                                if (pdu.Name == pduSortContItem.Name)
                                {
                                    int index = pduSortCont.PDUList.IndexOf(pduSortContItem);
                                    pduSortCont.PDUList.RemoveAt(index);
                                    pduSortCont.PDUList.Insert(index, pdu);
                                    break;
                                }
                            }
                        }
                    }
                }
                else if (geom is RectangularBlock)
                {
                    BlockContainer regularBlock = null;

                    if (!blockContainer.Contains("Rectangular Blocks"))
                    {
                        regularBlock = new BlockContainer();
                        regularBlock.Name = "Rectangular Blocks";
                        blockContainer.Add(regularBlock);
                    }
                    else
                    {
                        regularBlock = (BlockContainer)blockContainer["Rectangular Blocks"];
                    }

                    regularBlock.Add(geom);
                }
                else if (geom is CylindricalBlock)
                {
                    BlockContainer cylinderBlock = null;

                    if (!blockContainer.Contains("Cylindrical Blocks"))
                    {
                        cylinderBlock = new BlockContainer();
                        cylinderBlock.Name = "Cylindrical Blocks";
                        blockContainer.Add(cylinderBlock);
                    }
                    else
                    {
                        cylinderBlock = (BlockContainer)blockContainer["Cylindrical Blocks"];
                    }

                    cylinderBlock.Add(geom);
                }
                else if (geom is IrregularPolygonBlock)
                {
                    BlockContainer irregPolygonBlock = null;

                    if (!blockContainer.Contains("Irregular Polygon Blocks"))
                    {
                        irregPolygonBlock = new BlockContainer();
                        irregPolygonBlock.Name = "Irregular Polygon Blocks";
                        blockContainer.Add(irregPolygonBlock);
                    }
                    else
                    {
                        irregPolygonBlock = (BlockContainer)blockContainer["Irregular Polygon Blocks"];
                    }

                    irregPolygonBlock.Add(geom);
                }
                else if (geom is RegularPolygonBlock)
                {
                    BlockContainer regPolygonBlock = null;

                    if (!blockContainer.Contains("Regular Polygon Blocks"))
                    {
                        regPolygonBlock = new BlockContainer();
                        regPolygonBlock.Name = "Regular Polygon Blocks";
                        blockContainer.Add(regPolygonBlock);
                    }
                    else
                    {
                        regPolygonBlock = (BlockContainer)blockContainer["Regular Polygon Blocks"];
                    }

                    regPolygonBlock.Add(geom);
                }
            }
            else if (geom is GeometryGroup)
            {
                // Supplemental coolers are handled in their own branch above; this guard makes the
                // group branch do nothing for them. Other groups get their Name set to null, are
                // added to the group container, and are then stabilized against themselves.
                if (!(geom is SupplementalCooler))
                {
                    geom.Name = null;
                    List<GeometryGroupContainer> geometryGroupContainers = GetCommChildren<GeometryGroupContainer>(false);
                    GeometryGroupContainer geometryGroupContainer = null;
                    if (geometryGroupContainers.Count == 1)
                    {
                        geometryGroupContainer = geometryGroupContainers[0];
                    }
                    else
                    {
                        geometryGroupContainer = new GeometryGroupContainer();
                        geometryGroupContainer.Name = geometryGroupContainer.Type;
                        this.Add(geometryGroupContainer);
                    }
                    geometryGroupContainer.Add(geom);

                    ((GeometryGroup)geom).StabilizeGroup((GeometryGroup)geom, context);
                }
            }
            else if (geom is NewDuct)
            {
                // After a duct is added, its bounds are updated and its subducts are given the
                // duct as parent.
                List<DuctContainer> ductContainers = GetCommChildren<DuctContainer>(false);
                DuctContainer duct = null;
                if (ductContainers.Count == 1)
                {
                    duct = ductContainers[0];
                }
                else
                {
                    duct = new DuctContainer();
                    duct.Name = duct.Type;
                    Add(duct);
                }

                duct.Add(geom);
                ((NewDuct)geom).updateBounds(context);
                ((NewDuct)geom).SetParentforDucts();
            }

            // Steps shared by every branch: reparent when addToRoom is true, repair and reset
            // units when autoFix is true, and refresh when the object is not a copy.
            if (addToRoom)
            {
                geom.ReparentObject(context);
            }

            if (autoFix)
            {
                geom.Repair(dataChanges, context);
                geom.ResetUnits(true, context);
            }
            if (!isCopy)
            {
                // For a duct, each geometry child is refreshed before the duct itself.
                if (geom is NewDuct)
                {
                    foreach (IGeometryComm geoms in geom.GetAllGeometryChildren(context))
                    {
                        geoms.RefreshObject(context);
                    }
                }
                geom.RefreshObject(context);
            }

            // Undo and redo snapshots are both recorded, each with its own empty dictionary; the
            // room is passed as the target only when addToRoom is true, and otherwise null is
            // passed.
            context.CurrentApplication.GetRecycleLibrary().TakeSnapShotAdd(this, geom, addToRoom ? GetRoom() : null, addToRoom, new Dictionary<string, object>(), context);
            context.CurrentApplication.GetRecycleLibrary().TakeSnapShotAddToRedu(this, geom, addToRoom ? GetRoom() : null, addToRoom, new Dictionary<string, object>(), context);
        }


        [LaunchableMethod("Graphics")]
        public override void RepairDocument(ICommContext context)
        {
            // GetRoom may create the room; the room is repaired with an empty change dictionary
            // and then refreshed.
            GeometryComm room = GetRoom();
            room.Repair(new Dictionary<string, object>(), context);
            room.RefreshObject(context);
        }

        /// <summary>
        /// Gets the polished data tree.
        /// </summary>
        /// <returns></returns>
        [LaunchableMethod("Graphics")]
        public override IStateApplierContainer GetPolishedDataTree(ICommContext context)
        {
            // The document's browsable tree gets the room's browsable tree appended to it as one
            // more child.
            IStateApplierContainer docStates = GetBrowsableTree(context);
            IStateApplierContainer roomStates = GetRoom().GetBrowsableTree(context);
            docStates.Add(roomStates);
            return docStates;
        }

        /// <summary>
        /// Gets the polished task tree.
        /// </summary>
        /// <returns></returns>
        [LaunchableMethod("Graphics")]
        public override IStateApplierContainer GetPolishedTaskTree(ICommContext context)
        {
            // Always null, as is GetPolishedSummary below, so callers must handle a missing tree.
            return null;
        }

        /// <summary>
        /// Gets the polished summary.
        /// </summary>
        /// <returns></returns>
        [LaunchableMethod("Graphics")]
        public override IStateApplierContainer GetPolishedSummary(ICommContext context)
        {
            return null;
        }

        /// <summary>
        /// Initializes the document.
        /// </summary>
        [LaunchableMethod("Graphics")]
        public override void InitializeDocument(ICommContext context)
        {
            // The base initializes first, then each geometry container child of the document is
            // initialized in turn.
            base.InitializeDocument(context);
            foreach (IGeometryContainer geometryContainer in GetCommChildren<IGeometryContainer>(false))
            {
                geometryContainer.InitializeContainer(context);
            }
        }

        /// <summary>
        /// Gets the new base node.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <param name="props">The props.</param>
        /// <returns></returns>
        [LaunchableMethod("Graphics")]
        public override IGuiSpec GetNewBaseNode(Dictionary<string, object> data, IStateApplierContainer props, ICommContext context)
        {
            // getNodeType(Data) gives the tree node view spec type name. If the factory result is
            // null or not an IGuiSpec, a NullProxyViewSpec is returned instead, so the result is
            // never null.
            ICommBase comm = CommFactory.GetComm(this.getNodeType(TreeInfoTypes.Data));

            return comm as IGuiSpec ?? new NullProxyViewSpec();
        }

        /// <summary>
        /// Does the intersection check.
        /// </summary>
        /// <param name="context">The context.</param>
        [LaunchableMethod("CoolSim")]
        public virtual List<IGeometryComm> DoIntersectionCheck(ICommContext context)
        {
            GetIntersectionObjectSets(context);
            return new List<IGeometryComm>();
        }

        /// <summary>
        /// Gets the intersection object sets.
        /// </summary>
        /// <param name="context">The context.</param>
        /// <returns></returns>
        [LaunchableMethod("CoolSim")]
        public virtual List<List<IGeometryComm>> GetIntersectionObjectSets(ICommContext context)
        {
            // Builds two sets, each excluding inactive and hidden objects: one of types
            // "TileRow,Tile,Cutouts" and one of types "Crac,RackRow,PDU,Baffle".
            List<List<IGeometryComm>> geomChecks = new List<List<IGeometryComm>>();
            List<IGeometryComm> sensors = this.GetGraphicsObjects("TileRow,Tile,Cutouts", false, false, context);
            List<IGeometryComm> crac = this.GetGraphicsObjects("Crac,RackRow,PDU,Baffle", false, false, context);
            geomChecks.Add(sensors);
            geomChecks.Add(crac);

            return geomChecks;
        }

        [LaunchableMethod("Graphics")]
        public virtual List<IGeometryComm> GetGraphicsObjects(string types, bool includeInactive, bool includeHidden, ICommContext context)
        {
            // Properties are matched against string forms, for example "IsGeometryActive" against
            // bool.TrueString. With includeInactive true and includeHidden false, the root holds
            // only the hidden-state group and the type group.
            List<IGeometryComm> geomCommList = new List<IGeometryComm>();
            IStateApplierTestRoot root = new StateApplierTestRoot<IDocumentComm>();
            // Each excluded state adds its own test group, which rejects inactive or hidden
            // objects. The type test then keeps only the listed comma-separated types.
            if (!includeInactive)
            {
                IStateApplierTestGroup activeTestGroup = new StateApplierTestGroup<IDocumentComm>();
                activeTestGroup.Test = new StateApplierTest<IDocumentComm>();
                activeTestGroup.Test.ManuallyAddPropertyTest("IsGeometryActive", bool.TrueString);
                root.Add(activeTestGroup);
            }
            if (!includeHidden)
            {
                IStateApplierTestGroup hiddenTestGroup = new StateApplierTestGroup<IDocumentComm>();
                hiddenTestGroup.Test = new StateApplierTest<IDocumentComm>();
                hiddenTestGroup.Test.ManuallyAddPropertyTest("IsGeometryHidden", bool.FalseString);
                root.Add(hiddenTestGroup);
            }

            IStateApplierTestGroup typeGroup = new StateApplierTestGroup<IDocumentComm>();
            typeGroup.Test = new StateApplierTest<IDocumentComm>();
            typeGroup.Test.ManuallyAddPropertyTestWithAnyGivenValues("Type", types, context);
            root.Add(typeGroup);

            return GetItems<IGeometryComm>(root, true, context);
        }

        /// <summary>
        /// Gets the type of the node.
        /// </summary>
        /// <param name="infoType">Type of the info.</param>
        /// <returns></returns>
        protected override string getNodeType(TreeInfoTypes infoType)
        {
            // HasFlag checks a single bit, so any flag combination that includes Data gets the
            // tree node view spec; all other values defer to the base.
            if (infoType.HasFlag(TreeInfoTypes.Data))
                return "Welvoro.Comm.Gui.ViewSpecs.TreeNodeViewSpec";
            return base.getNodeType(infoType);
        }

        /// <summary>
        /// Gets the type info.
        /// </summary>
        /// <param name="name">The name.</param>
        /// <returns></returns>
        protected override CBPair<string, Type> getTypeInfo(string name)
        {
            // Returns default(CBPair<string, Type>) whatever the name.
            return default(CBPair<string, Type>);
        }

        /// <summary>
        /// Gets the name of the common.
        /// </summary>
        /// <returns></returns>
        protected override string getCommonName()
        {
            // Fixed display name for every CoolSim document.
            return "CoolSim Model";
        }

        /// <summary>
        /// Rebuilds the data assessment.
        /// </summary>
        /// <param name="context"></param>
        public virtual void RebuildAssessmentData(ICommContext context)
        {
        }

        #region IUsesDataAssessment Members

        /// <summary>
        /// Gets or sets the root group of the data assessment.
        /// </summary>
        public IDataAssessmentGroup DataAssessmentRoot
        {
            // The getter casts the child under "DataAssessmentRoot"; the setter replaces that
            // child, which the constructor first sets to a DataAssessmentGroupComm.
            get { return (IDataAssessmentGroup)this["DataAssessmentRoot"]; }
            set { this["DataAssessmentRoot"] = value; }
        }

        #endregion
        #region IDocumentPropertyProxyHolder Members

        public virtual IDocumentPropertyProxy GetDocumentProxyObject(ICommContext context)
        {
            // Always null, in line with UseDocumentProxyHandler being false.
            return null;
        }

        #endregion

        public override void PostOpen(ICommContext context)
        {
            string version = this.Version.ToString();
            // After opening, parent and child GUID links are rebuilt from the container structure
            // before the version is reset.
            this.repairRootChildrenConnections(context);
            this.resetVersion(context);
        }
        /// <summary>
        /// Repairs the children.
        /// </summary>
        /// <param name="context">The context.</param>
        [LaunchableMethod("CoolSim")]
        public virtual void RepairChildrenConnections(ICommContext context)
        {
            // Public entry point; the rebuild starts from the room.
            this.repairRootChildrenConnections(context);
        }
        protected virtual void repairRootChildrenConnections(ICommContext context)
        {
            // GetRoom may create the room, so a document with no room gets an empty one before the
            // links are rebuilt.
            this.repairChildrenConnections(this.GetRoom(), context);
        }
        /// <summary>
        /// Repairs the children.
        /// </summary>
        /// <param name="cur">The current Comm.</param>
        /// <param name="context">The context.</param>
        /// <returns></returns>
        protected virtual void repairChildrenConnections(IGeometryComm cur, ICommContext context)
        {
            // For the room, children come from the document's own geometry containers plus one
            // level of nested containers (for example "Block Container" then "PDUs"). For any
            // other object, they come from each of its own geometry containers, one level down.
            // GetRoom runs at every level and is compared by reference.
            List<IGeometryComm> children = new List<IGeometryComm>();
            IGeometryComm room = GetRoom();
            if (cur == room)
            {
                foreach (IGeometryContainer roomContainer in this.GetCommChildren<IGeometryContainer>(false))
                {
                    foreach (IGeometryContainer roomGrandchilContainer in roomContainer.GetCommChildren<IGeometryContainer>(false))
                    {
                        children.AddRange(roomGrandchilContainer.GetCommChildren<IGeometryComm>(false));
                    }
                    children.AddRange(roomContainer.GetCommChildren<IGeometryComm>(false));
                }
            }
            else
            {
                foreach (IGeometryContainer roomContainer in cur.GetCommChildren<IGeometryContainer>(false))
                {
                    children.AddRange(roomContainer.GetCommChildren<IGeometryComm>(false));
                }
            }

            List<string> childGeoms = new List<string>();
            foreach (IGeometryComm roomChild in children)
            {
                // The document itself and inactive children are skipped. Each remaining child has
                // its GeometryParent set to cur's GUID, and cur.ChildGeometries becomes their
                // GUIDs joined by commas. For example, an active row R1 and an inactive row R2
                // under the room give a room list of only R1's GUID, and R2's parent is left
                // unchanged.
                if (roomChild == this)
                    continue;
                if (!roomChild.IsGeometryActive)
                    continue;
                childGeoms.Add(roomChild.GUID);
                roomChild.GeometryParent = cur.GUID;
            }
            cur.ChildGeometries = StringUtilities.JoinByComma(childGeoms);
            // Recursion covers every child, inactive ones included, so an inactive child still has
            // its own children relinked even though it is not linked to cur.
            foreach (IGeometryComm roomChild in children)
            {
                this.repairChildrenConnections(roomChild, context);
            }
        }
        /// <summary>
        /// Customs the merge from editor.
        /// </summary>
        /// <param name="copy">The copy.</param>
        /// <param name="context">The context.</param>
        protected override void customUpdateForEditor(IDocumentComm copy, ICommContext context)
        {
            string name = this.Name;
            // The editor copy takes this document's ReferenceId, and every document container in
            // the copy is emptied, so the editor works on properties without child documents.
            copy.ReferenceId = this.ReferenceId;
            foreach (IContainerOfDocuments container in copy.GetCommChildren<IContainerOfDocuments>(false))
            {
                container.ClearAll();
            }
        }
        /// <summary>
        /// Customs the merge from editor.
        /// </summary>
        /// <param name="copy">The copy.</param>
        /// <param name="context">The context.</param>
        protected override void customUpdateFromEditor(IDocumentComm copy, ICommContext context)
        {
            ((ContainerComm)copy).MergeWith
                (
                this,
                MergeTypes.Unknown,
                new List<string>(),
                StringUtilities.SplitByComma(this.EditorPropertiesHint),
                this,
                context
                );
        }

        /// <summary>
        /// Writes through the base indexer into the "ModelDescription" atom, which has the same
        /// effect as setting ModelDescription.Value.
        /// </summary>
        public virtual void SetModelDescription(string modelDesc)
        {
            ((StringComm)base["ModelDescription"]).Value = modelDesc;
        }

        public override void RemoveSurfacePlanes(string group, ICommContext context)
        {
            // The group argument is ignored; every plot held by SurfacePlot.getInstance is hidden.
            Comms.SurfacePlot.getInstance.hideAll(true, context);
        }

        public override void RemoveSelections(string group, ICommContext context)
        {
            // The graphics engine deselects everything first, then the base removes selections for
            // the group.
            this.GraphicsEngine.DeselectAll();
            base.RemoveSelections(group, context);
        }

        /// <summary>
        /// Each geometry child of the group is handled by kind. A rack row or tile row is
        /// duplicated under its own name and added as a copy with autoFix off, so its position is
        /// kept, and each rack or tile is then relinked. For a duct, only the subducts of a
        /// duplicate are relinked. Any other kind is duplicated, added with addToRoom and autoFix
        /// on, and relinked. The original is then cleared.
        /// </summary>
        private void GroupStability(global::Welvoro.CoolSim.Comms.GeometryGroup groupComm, ICommContext context)
        {
            System.Collections.Generic.List<IGeometryComm> children = groupComm.GetCommChildren<IGeometryComm>(false);

            foreach (IGeometryComm comm in children)
            {

                if (comm is Welvoro.CoolSim.Comms.RackRow)
                {
                    IGeometryComm commTemp = comm.Duplicate(comm.Name) as IGeometryComm;
                    this.AddGeometryObject(commTemp, addToRoom: true, autoFix: false, isCopy: true, context: context);
                    foreach (Welvoro.CoolSim.Comms.Rack rack in (DocumentComm)((commTemp as Welvoro.CoolSim.Comms.RackRow)).Racks)
                    {
                        getGroupRelation(rack, groupComm);
                    }
                }
                else if (comm is Welvoro.CoolSim.Comms.TileRow)
                {
                    IGeometryComm commTemp = comm.Duplicate(comm.Name) as IGeometryComm;
                    this.AddGeometryObject(commTemp, addToRoom: true, autoFix: false, isCopy: true, context: context);
                    foreach (Welvoro.CoolSim.Comms.Tile tile in (DocumentComm)((commTemp as Welvoro.CoolSim.Comms.TileRow)).Tiles)
                    {
                        getGroupRelation(tile, groupComm);
                    }
                }
                else if (comm is Welvoro.CoolSim.Comms.NewDuct)
                {
                    foreach (IGeometryComm child in (DocumentComm)((NewDuct)(comm.Duplicate(comm.Name) as IGeometryComm)).Subducts)
                    {
                        getGroupRelation(child, groupComm);
                    }
                }
                else
                {
                    IGeometryComm temp = comm.Duplicate(comm.Name) as IGeometryComm;
                    this.AddGeometryObject(temp, true, true, context);
                    getGroupRelation(temp, groupComm);
                }

                comm.ClearAll();
            }

            // Removal from the group, and from its child GUID list, runs only after every child
            // has been duplicated and cleared; it works through the separate children list taken
            // at the start.
            for (int i = 0; i < children.Count; i++)
            {
                groupComm.Remove(children[i]);
                groupComm.RemoveChildGeometry(children[i].GUID);
            }
        }


        private void getGroupRelation(IGeometryComm comm, global::Welvoro.CoolSim.Comms.GeometryGroup groupComm)
        {
            // The relation atoms named "GroupRelation" are read from the object's direct children.
            // At least one must exist, or indexing [0] throws ArgumentOutOfRangeException. The
            // first value is the key used to look up the paired group.
            System.Collections.Generic.List<Welvoro.Comm.Atoms.StringComm> prevGuidList = comm.GetCommChildrenByName<Welvoro.Comm.Atoms.StringComm>("GroupRelation", false);
            global::Welvoro.CoolSim.Comms.GeometryGroup pairedGrp = groupComm.GetItem(prevGuidList[0].Value);
            // When a paired group is found, its Name and DataPath take the object's GUID and the
            // relation atom is removed. When none is found, nothing changes and the atom stays.
            if (pairedGrp != null)
            {
                pairedGrp.Name = comm.GUID;
                pairedGrp.DataPath.Value = comm.GUID;
                comm.Remove(prevGuidList[0]);
            }
        }
    }
}

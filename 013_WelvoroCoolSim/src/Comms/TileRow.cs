/*
 * TileRow keeps a straight row of floor tiles in a room, all one size and spaced one tile apart
 * along RowDirection. Rows come from legacy data: RefreshFromLegacy reads the flags, count, start
 * corner, color and per-tile parameters into a list of lists, and createTiles rebuilds the Tiles
 * container from that list. Tiles can also be added or removed one at a time at the end of the
 * row. repair finds the owning Room, snaps the row to the room's tile grid, clips it to the room
 * bounds and re-centers every tile on the row's translation. Rotating or swapping the alignment
 * changes RowDirection and each tile's footprint in the XZ plane, and Y is kept at zero
 * throughout.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Base;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Graphics.Interfaces;
using Welvoro.CoolSim.Singletons;
using Welvoro.Comm.Singletons;



namespace Welvoro.CoolSim.Comms
{
    /// <summary>
    /// A geometry object whose child geometries are the Tile objects held in its "Tiles" container,
    /// tracked by GUID in m_childGeometries.
    /// </summary>
    public class TileRow : GeometryComm
    {
        /// <summary>
        /// Unit step between neighboring tile centers; only X and Z are used when laying tiles out,
        /// so (1,0,0) runs along X and (0,0,1) along Z.
        /// </summary>
        public NormalVectorComm RowDirection
        {
            get { return (NormalVectorComm)this["Row Direction"]; }
        }

        public TileContainer Tiles
        {
            get { return (TileContainer)this["Tiles"]; }
            set { this["Tiles"] = value; }
        }

        /// <summary>
        /// Gives "-" when tiles are specified one by one, otherwise the first tile's open area as
        /// text, and stores the result in the "Percent Open Area" string so the listed value stays
        /// current.
        /// </summary>
        public string PercentOpenArea
        {
            get
            {
                string val = null;

                if ( IndividualTileSpecification.Value ) val = "-";
                else val = ((Tile)Tiles[0]).PercentOpenArea.Value.ToString();

                ((StringComm)this["Percent Open Area"]).Value = val;
                return val;
            }
        }

        /// <summary>
        /// Row-wide open-area value; RefreshTileValue copies it to every tile, and
        /// RefreshFromLegacy sets it from the existing tiles.
        /// </summary>
        public DoubleComm PercentOpenAreaPerTile
        {
            get { return (DoubleComm)this["Percent Open Area per TILE"]; }
        }

        public BoolComm IndividualTileSpecification
        {
            get { return (BoolComm)this["Individual Tile Specification"]; }
        }

        public BoolComm AutoAlignment
        {
            get { return (BoolComm)this["Enable Auto Alignment"]; }
        }

        /// <summary>
        /// A new row points along +X, has no tiles, auto-aligns, and shows "-" for its open area
        /// until the getter above runs.
        /// </summary>
        public TileRow()
        {
            Add("Row Direction", new NormalVectorComm(1.0, 0.0, 0.0));
            Add("Tiles", new TileContainer());
            Add("Individual Tile Specification", new BoolComm());
            Add("Enable Auto Alignment", new BoolComm(true));

            Add("ModelName", new StringComm("UserDefined"));
            Add("MakerName", new StringComm("User"));
            Add("Percent Open Area", new StringComm("-"));
            // Selecting the row also selects its tiles.
            m_selectChildrenOnSelect = true;

            doSnap = true;

            DoubleComm c = new DoubleComm();
            Add("Percent Open Area per TILE", c);
        }

        /// <summary>
        /// Rebuilds the row from its legacy record: decides whether the row still exists, picks its
        /// name and direction, collects one data entry per tile, then recreates the tiles before
        /// the base refresh runs.
        /// </summary>
        [LaunchableMethodAttribute("Geometry")]
        public override void RefreshFromLegacy(ICommContext context)
        {
            if (!IsArchivalItem)
            {
                IsGeometryActive = ((BoolComm)Legacy["Tile Existence Flag"]).Value;
                IsGeometryVisible = ((BoolComm)Legacy["Tile Visibility Flag"]).Value;
                String name = ((StringComm)Legacy["Tile Name"]).Value;
                // A row that is switched off or has no name is detached from its container and
                // from its geometry parent, recycled when the application runs in debug mode, and
                // gets no tiles.
                if (!IsGeometryActive || string.IsNullOrEmpty(name))
                {
                    IsGeometryVisible = false;
                    RemoveFromParent();
                    if (!string.IsNullOrEmpty(GeometryParent))
                    {
                        this.GetGeometryParent(context).RemoveChildGeometry(this.GUID);
                        GeometryParent = "";
                    }

                    if (context.CurrentMainApplication.IsRunningInDebugMode(context))
                    {
                        context.CurrentMainApplication.GetRecycleLibrary().RecycleObject(this, context);
                    }

                    return;
                }
                else
                {
                    // A name already used in the parent gets the next available name built from
                    // it, so names stay unique within the parent.
                    Name = string.IsNullOrEmpty(name) ? this.Parent.GetNextAvailableName(this.getCommonName()) : this.Parent.Contains(name) ? this.Parent.GetNextAvailableName(name) : name;
                }
            }

            AutoAlignment.Value = true;
            int count = ((IntegerComm)Legacy["Number of Tiles in Row"]).Value;
            int alignment = ((IntegerComm)Legacy["Tile Row Alignment Direction"]).Value;
            // Only codes 0 (+X) and 1 (+Z) are known; any other code throws
            // NotImplementedException.
            switch (alignment)
            {
                case 0: // morph these settings for migrating REn3 models on the fly.
                    RowDirection.X.Value = 1;
                    RowDirection.Y.Value = 0;
                    RowDirection.Z.Value = 0;
                    break;
                case 1: // morph these settings for migrating REn3 models on the fly.
                    RowDirection.X.Value = 0;
                    RowDirection.Y.Value = 0;
                    RowDirection.Z.Value = 1;
                    break;
                default:
                    throw new NotImplementedException();
            }

            // The legacy start is a tile corner while tiles are placed by their center, so half a
            // tile is added; for example a start X of 1.0 with size 0.6096 gives a first center at
            // 1.3048.
            double sz = getTileSize(context);
            double x = ((DoubleComm)Legacy["Tile Start X Position"]).Value + 0.5 * sz;
            double z = ((DoubleComm)Legacy["Tile Start Z Position"]).Value + 0.5 * sz;
            ColorComm clr = new ColorComm();
            clr.R.Value = ((ColorComm)Legacy["Tile Color"]).R.Value;
            clr.G.Value = ((ColorComm)Legacy["Tile Color"]).G.Value;
            clr.B.Value = ((ColorComm)Legacy["Tile Color"]).B.Value;
            clr.A.Value = ((ColorComm)Legacy["Tile Color"]).A.Value;
            IndividualTileSpecification.Value = ((BoolComm)Legacy["Tile Individual Specification Flag"]).Value;

            // Existing tiles take the legacy open area, and the row-wide value ends up equal to
            // the last tile's value.
            foreach (Tile t in Tiles)
            {
                t.PercentOpenArea.Value = ((DoubleComm)Legacy["Tile Percent Open Area"]).Value;
                PercentOpenAreaPerTile.Value = t.PercentOpenArea.Value;
            }

            List<List<object>> data = new List<List<object>>();

            // Each entry is [name, open area, make, model], or only [name] when the parameter
            // block is missing, which createTiles accepts.
            for (int tcnt = 0; tcnt < count; tcnt++)
            {
                string prefix = "Data";
                // With individual specification, tile 0 reads "Data" and later tiles read "Data
                // 1", "Data 2" and so on; without it, every tile shares "Data".
                if (tcnt > 0 && IndividualTileSpecification.Value)
                {
                    prefix += " " + tcnt.ToString();
                }

                SimpleContainerComm tileData = (SimpleContainerComm)((SimpleContainerComm)Legacy["Parameters"])[prefix];
                List<Object> item = new List<object>();
                item.Add(prefix);
                if (tileData != null)
                {
                    if (tileData["Tile Percent Open Area"] != null)
                    {
                        if (IndividualTileSpecification.Value)
                        {
                            item.Add(((DoubleComm)tileData["Tile Percent Open Area"]).Value);
                        }
                        else
                        {
                            // When tiles are not individual, the open area always comes from the
                            // shared "Data" block.
                            var unindividualizedTileData = (SimpleContainerComm)((SimpleContainerComm)Legacy["Parameters"])["Data"];
                            item.Add(((DoubleComm)unindividualizedTileData["Tile Percent Open Area"]).Value);
                        }
                    }
                    else
                    {

                        // A block without an open-area entry falls back to 25 percent.
                        item.Add(25.0);
                    }

                    item.Add(((StringComm)tileData["Tile Make"]).Value);
                    item.Add(((StringComm)tileData["Tile Model"]).Value);
                }

                data.Add(item);
            }

            createTiles(x, z, clr, data, context);
            base.RefreshFromLegacy(context);
        }

        /// <summary>
        /// Uses the room from the nearest CoolSimDoc ancestor, or else the Room found through the
        /// geometry parent GUID, and falls back to 0.6096 when neither gives a room.
        /// </summary>
        protected virtual double getTileSize(ICommContext context)
        {
            IContainerComm parent = GetNextCommParentByType("CoolSimDoc");
            Room room = null;
            if (parent is CoolSimDoc)
            {
                room = ((CoolSimDoc)parent).GetRoom();
            }
            else if (!string.IsNullOrEmpty(GeometryParent))
            {
                IGeometryComm gc = SearchManager.Instance.GetGuidById<IGeometryComm>(GeometryParent, context);
                if (gc != null && gc is Room)
                {
                    room = (Room)gc;
                }
            }

            double sz = 0.6096;
            if (room != null)
            {
                sz = room.FloorTileSize.Value;
            }

            return sz;
        }

        /// <summary>
        /// Discards the current tiles and lays out one tile per tileData entry, starting at
        /// (startX, startZ) and stepping one tile size along RowDirection.
        /// </summary>
        protected virtual void createTiles(double startX, double startZ, ColorComm color, List<List<object>> tileData, ICommContext context)
        {
            // Engine objects are deleted while the old tiles are still in the container, because
            // their GUIDs are no longer reachable once Tiles is cleared.
            m_childGeometries.Clear();
            foreach (Tile t in Tiles)
            {
                GraphicsEngine.Delete(t.GUID);
            }

            Tiles.Clear<Tile>();

            double sz = getTileSize(context);
            int cnt = tileData.Count;
            for (int tcnt = 0; tcnt < cnt; tcnt++)
            {
                Tile tile = new Tile();
                tile.IsGeometryActive = IsGeometryActive;
                tile.IsGeometryVisible = IsGeometryVisible;
                tile.Size.X.Value = sz;
                tile.Size.Z.Value = sz;
                tile.Transform.Translation.X.Value = startX;
                tile.Transform.Translation.Z.Value = startZ;
                // The start position moves after each tile; with RowDirection (1,0,0) and size
                // 0.6096, centers go 1.3048, 1.9144, 2.5240.
                startX += RowDirection.X.Value * sz;
                startZ += RowDirection.Z.Value * sz;
                tile.Color.R.Value = color.R.Value;
                tile.Color.G.Value = color.G.Value;
                tile.Color.B.Value = color.B.Value;
                tile.Color.A.Value = color.A.Value;

                List<object> obj = tileData[tcnt];
                String name = (String)obj[0];
                tile.Name = name;
                // An entry longer than the name must hold the open area as a double at index 1 and
                // make and model as strings at 2 and 3, or the casts throw.
                if (obj.Count > 1)
                {
                  tile.PercentOpenArea.Value = (double)obj[1];
                  tile.Make.Value = (String)obj[2];
                  tile.Model.Value = (String)obj[3];
                }
                // Each tile joins both the container and the child-geometry list, and points back
                // at this row, so later removal, bounds and rotation all find it.
                Tiles.Add("Tile", tile);
                AddChildGeometry(tile.GUID);
                tile.GeometryParent = this.GUID;
            }
        }

        /// <summary>
        /// Looks up the tile at index Count - 1; addTile and RemoveTile treat a null result as an
        /// empty row.
        /// </summary>
        [LaunchableMethodAttribute("TileRow")]
        public virtual Tile GetLastTile(ICommContext context)
        {
            return Tiles.GetTileAt(Tiles.Count - 1, context);
        }
        /// <summary>
        /// Appends one tile after the current last tile, or creates the first tile when the row is
        /// empty, and grows the row's size and translation to match.
        /// </summary>
        protected virtual Tile addTile(ICommContext context)
        {
            double sz = getTileSize(context);
            Tile oldTile = GetLastTile(context);
            Tile newTile = new Tile();
            newTile.IsGeometryActive = IsGeometryActive;
            newTile.IsGeometryVisible = IsGeometryVisible;
            newTile.Size.X.Value = sz;
            newTile.Size.Y.Value = 0;
            newTile.Size.Z.Value = sz;
            if (oldTile == null)
            {
                // A row still at the origin is moved half a tile in X and Z, so the first tile's
                // corner sits at the origin.
                if (Transform.Translation.X.Value == 0 && Transform.Translation.Z.Value == 0)
                {
                    Transform.Translation.X.Value = sz * 0.5;
                    Transform.Translation.Y.Value = 0;
                    Transform.Translation.Z.Value = sz * 0.5;
                }

                this.Size.X.Value = sz;
                this.Size.Y.Value = 0;
                this.Size.Z.Value = sz;
                newTile.Transform.Translation.X.Value = Transform.Translation.X.Value;
                newTile.Transform.Translation.Y.Value = 0;
                newTile.Transform.Translation.Z.Value = Transform.Translation.Z.Value;
                // The first tile gets the shared "Tile" color and 25 percent open area; later
                // tiles copy these from the tile before them.
                newTile.Color.R.Value = CoolSimColors.Instance["Tile"].R.Value;
                newTile.Color.G.Value = CoolSimColors.Instance["Tile"].G.Value;
                newTile.Color.B.Value = CoolSimColors.Instance["Tile"].B.Value;
                newTile.Color.A.Value = CoolSimColors.Instance["Tile"].A.Value;
                newTile.PercentOpenArea.Value = 25;
            }
            else
            {
                newTile.PercentOpenArea.Value = oldTile.PercentOpenArea.Value;
                newTile.Make.Value = oldTile.Make.Value;
                newTile.Model.Value = oldTile.Model.Value;
                // The new center is one tile size past the old last tile along RowDirection.
                double x = oldTile.Transform.Translation.X.Value + RowDirection.X.Value * sz;
                double z = oldTile.Transform.Translation.Z.Value + RowDirection.Z.Value * sz;
                newTile.Transform.Translation.X.Value = x;
                newTile.Transform.Translation.Y.Value = 0;
                newTile.Transform.Translation.Z.Value = z;
                newTile.Color.R.Value = oldTile.Color.R.Value;
                newTile.Color.G.Value = oldTile.Color.G.Value;
                newTile.Color.B.Value = oldTile.Color.B.Value;
                newTile.Color.A.Value = oldTile.Color.A.Value;
                // Size.X and Size.Z both grow by one tile and the translation moves half a tile on
                // both X and Z, whichever way RowDirection points.
                Size.X.Value += sz;
                Size.Y.Value = 0;
                Size.Z.Value += sz;
                Transform.Translation.X.Value += 0.5 * sz;
                Transform.Translation.Y.Value = 0;
                Transform.Translation.Z.Value += 0.5 * sz;
            }

            Tiles.Add(newTile);
            AddChildGeometry(newTile.GUID);
            newTile.GeometryParent = this.GUID;
            return newTile;
        }

        [LaunchableMethodAttribute("TileRow")]
        public virtual Tile AddTile(ICommContext context)
        {
            return addTile(context);
        }

        /// <summary>
        /// Takes off the last tile, detaching it from the container and child list before CloseOut;
        /// the row's own size and translation are left unchanged.
        /// </summary>
        [LaunchableMethodAttribute("TileRow")]
        public virtual void RemoveTile(ICommContext context)
        {
            Tile tile = GetLastTile(context);
            if (tile != null)
            {
                Tiles.Remove(tile);
                RemoveChildGeometry(tile.GUID);
                tile.CloseOut(context);
            }
        }

        /// <summary>
        /// Computes the XZ footprint of all tiles from center plus or minus half size, with Y fixed
        /// at zero; two tiles of size 0.6096 centered at X 0.3048 and 0.9144 give minX 0 and maxX
        /// 1.2192. With no tiles, the extremes keep their starting values.
        /// </summary>
        protected override void getChildrenBoundingBox(out double minX, out double minY, out double minZ, out double maxX, out double maxY, out double maxZ)
        {
            minX = Double.MaxValue;
            minY = 0;
            minZ = Double.MaxValue;
            maxX = System.Double.MinValue;
            maxY = 0;
            maxZ = System.Double.MinValue;
            foreach (Tile tile in Tiles)
            {
                double val = tile.Transform.Translation.X.Value - 0.5 * tile.Size.X.Value;
                if (minX > val) minX = val;
                val = tile.Transform.Translation.Z.Value - 0.5 * tile.Size.Z.Value;
                if (minZ > val) minZ = val;
                val = tile.Transform.Translation.X.Value + 0.5 * tile.Size.X.Value;
                if (maxX < val) maxX = val;
                val = tile.Transform.Translation.Z.Value + 0.5 * tile.Size.Z.Value;
                if (maxZ < val) maxZ = val;
            }
        }

        /// <summary>
        /// Shifts every tile by the same amount so the center of the tiles' footprint lands on the
        /// row's translation; for example, with translation X 1.0 and a footprint center of 0.6096,
        /// each tile moves +0.3904 in X.
        /// </summary>
        [LaunchableMethodAttribute("Graphics")]
        public override void RefreshChildLocations(ICommContext context)
        {
            double minX, minY, minZ, maxX, maxY, maxZ;
            getChildrenBoundingBox(out minX, out minY, out minZ, out maxX, out maxY, out maxZ);
            CBTriple<double> bbCenter = new CBTriple<double>((maxX - minX) * 0.5 + minX, (maxY - minY) * 0.5 + minY, (maxZ - minZ) * 0.5 + minZ);
            CBTriple<double> delta = new CBTriple<double>(Transform.Translation.X.Value - bbCenter.First, Transform.Translation.Y.Value - bbCenter.Second, Transform.Translation.Z.Value - bbCenter.Third);
            foreach (Tile comm in Tiles)
            {
                GeometryComm gc = comm;
                gc.Transform.Translation.X.Value += delta.First;
                gc.Transform.Translation.Y.Value = 0;
                gc.Transform.Translation.Z.Value += delta.Third;
            }
        }

        /// <summary>
        /// Only active rows ask for their engine object to be created before the base update.
        /// </summary>
        protected override void updateEngine(IGraphicsEngine engine, ICommContext context)
        {
            if (IsGeometryActive)
            {
                CanCreateEngineObject(context);
            }
            base.updateEngine(engine, context);
        }

        /// <summary>
        /// Inactive rows are skipped entirely, base repair included.
        /// </summary>
        protected override void repair(Dictionary<string, object> data, ICommContext context)
        {
            if (!IsGeometryActive)
            {
                return;
            }

            // Records the current tile count as the container's default count.
            Tiles.DefaultTileCount = Tiles.Count;

            IContainerComm parent = GetNextCommParentByType("CoolSimDoc");
            Room room = null;
            if (parent is CoolSimDoc)
            {
                room = ((CoolSimDoc)parent).GetRoom();
            }
            else if (!string.IsNullOrEmpty(GeometryParent))
            {
                IGeometryComm gc = SearchManager.Instance.GetGuidById<IGeometryComm>(GeometryParent, context);
                if (gc != null && gc is Room)
                {
                    room = (Room)gc;
                }
            }

            // Without a room, no snapping or clipping happens.
            if (room != null)
            {
                this.UpdateBounds(context);
                CBTuple<DoubleTriple> tbb = this.GetBounds(context);
                CBTuple<DoubleTriple> rbb = room.GetRoomBounds(context);
                Transform.Translation.Y.Value = 0;
                if (AutoAlignment.Value)
                {
                    // The first corner of the row's bounds is snapped to the room's tile grid, and
                    // the whole row moves by the difference; for example, a corner at X 0.1
                    // snapped to 0.0 gives dx 0.1 and moves the translation by -0.1.
                    CBTriple<double> pos = new CBTriple<double>(tbb.First.X, tbb.First.Y, tbb.First.Z);
                    CBTriple<double> snapped = room.GetUpperLeftTilePos(pos, true, context);
                    if (pos.First != snapped.First || pos.Third != snapped.Third)
                    {
                        double dx = pos.First - snapped.First;
                        double dz = pos.Third - snapped.Third;
                        Transform.Translation.X.Value -= dx;
                        Transform.Translation.Z.Value -= dz;
                        RefreshChildLocations(context);
                    }
                }
                else
                {
                    PerformSnap(context);
                }

                // After alignment the row is clipped to the room bounds, and the tiles are
                // re-centered on the possibly changed translation.
                ClipObject(rbb, ClipType.ClipAnySide, context);

                RefreshChildLocations(context);
            }
            base.repair(data, context);
        }

        /// <summary>
        /// Left empty so the base selection reset does not run for rows.
        /// </summary>
        protected override void resetSelection(IGraphicsEngine engine, ICommContext context)
        {
        }

        /// <summary>
        /// Places the row in the XZ plane; any Y passed in is replaced by 0 before the local
        /// geometry is invalidated.
        /// </summary>
        [LaunchableMethodAttribute("Geometry")]
        public override void SetTranslation(double x, double y, double z)
        {
            Transform.Translation.X.Value = x;
            Transform.Translation.Y.Value = 0.0;
            Transform.Translation.Z.Value = z;
            InvalidateLocalGeometry(this.CurrentContext);
        }

        /// <summary>
        /// Turns the row a quarter turn about the vertical axis, then runs Repair so snapping and
        /// clipping are applied to the new layout.
        /// </summary>
        [LaunchableMethodAttribute("TileRow")]
        public virtual void RotateTileRow(ICommContext context)
        {
            CBTriple<double> norm = default(CBTriple<double>);
            norm.First = 0.0;
            norm.Second = 1.0;
            norm.Third = 0.0;
            rotateObject(norm, 90.0, context);
            this.Repair(new Dictionary<string, object>(), context);
        }

        /// <summary>
        /// Rotates RowDirection in XZ about the origin, keeps its Y, and rotates each tile's four
        /// corners about the row's translation. The axis-aligned box of the rotated corners then
        /// becomes the tile's new size and center.
        /// </summary>
        protected override void rotateObject(CBTriple<double> rotVec, double angle, ICommContext context)
        {
            if (angle != 90.0 && rotVec.First != 0 && rotVec.Second != 1 && rotVec.Third != 0) return;
            UpdateBounds(context);
            CBPair<double, double> center = new CBPair<double, double>(Transform.Translation.X.Value, Transform.Translation.Z.Value);
            double x = RowDirection.X.Value;
            double y = RowDirection.Y.Value;
            double z = RowDirection.Z.Value;
            CBPair<double, double> newRowDir = NumericUtilities.RotatePair(new CBPair<double, double>(0.0, 0.0), new CBPair<double, double>(x, z), angle);
            RowDirection.X.Value = newRowDir.First;
            RowDirection.Y.Value = y;
            RowDirection.Z.Value = newRowDir.Second;
            foreach (Tile t in Tiles)
            {
                List<CBPair<double, double>> pList = new List<CBPair<double, double>>
                {
                    NumericUtilities.RotatePair(center, new CBPair<double, double>(t.Transform.Translation.X.Value - t.Size.X.Value*0.5, t.Transform.Translation.Z.Value - t.Size.Z.Value*0.5), angle),
                    NumericUtilities.RotatePair(center, new CBPair<double, double>(t.Transform.Translation.X.Value + t.Size.X.Value*0.5, t.Transform.Translation.Z.Value - t.Size.Z.Value*0.5), angle),
                    NumericUtilities.RotatePair(center, new CBPair<double, double>(t.Transform.Translation.X.Value + t.Size.X.Value*0.5, t.Transform.Translation.Z.Value + t.Size.Z.Value*0.5), angle),
                    NumericUtilities.RotatePair(center, new CBPair<double, double>(t.Transform.Translation.X.Value - t.Size.X.Value*0.5, t.Transform.Translation.Z.Value + t.Size.Z.Value*0.5), angle)
                };

                // Starts from the first corner and widens to the smallest and largest X and Z over
                // all four corners.
                CBPair<double, double> min = pList[0];
                CBPair<double, double> max = pList[0];
                foreach (CBPair<double, double> pair in pList)
                {
                    if (min.First > pair.First) min.First = pair.First;
                    if (min.Second > pair.Second) min.Second = pair.Second;
                    if (max.First < pair.First) max.First = pair.First;
                    if (max.Second < pair.Second) max.Second = pair.Second;
                }

                t.Size.X.Value = max.First - min.First;
                t.Size.Z.Value = max.Second - min.Second;
                t.Transform.Translation.X.Value = min.First + t.Size.X.Value * 0.5;
                t.Transform.Translation.Z.Value = min.Second + t.Size.Z.Value * 0.5;
            }

            UpdateBounds(context);
        }

        /// <summary>
        /// Rebuilds the child-geometry list from the tiles currently in the container and re-links
        /// each tile to this row, so both sides agree after GUIDs change.
        /// </summary>
        public override void ResetGeometryGUIDs(ICommContext context)
        {
            List<String> list = new List<string>();
            foreach (Tile t in Tiles)
            {
                list.Add(t.GUID);
                t.GeometryParent = this.GUID;
            }

            m_childGeometries = list;
        }

        /// <summary>
        /// Left empty so posting changes does nothing for a row.
        /// </summary>
        public override void PostChanges(ICommContext context) { }

        /// <summary>
        /// Swaps the X and Z parts of RowDirection, turning (1,0,0) into (0,0,1) and back, and
        /// swaps each tile's X and Z size; tile positions are not moved here.
        /// </summary>
        [LaunchableMethodAttribute("TileRow")]
        public virtual void SwapAlignment(ICommContext context)
        {
            // A direction with near-zero X and Z is left alone.
            if (NumericUtilities.CompareIsClose(RowDirection.X.Value, 0) && NumericUtilities.CompareIsClose(RowDirection.Z.Value, 0)) return;
            double x = RowDirection.Z.Value;
            RowDirection.Z.Value = RowDirection.X.Value;
            RowDirection.X.Value = x;
            foreach (Tile t in Tiles)
            {
                double p = t.Size.Z.Value;
                t.Size.Z.Value = t.Size.X.Value;
                t.Size.X.Value = p;
            }
        }

        protected override void updateGeometryFollowingState(List<string> guids, string parent, ICommContext context)
        {
            base.updateGeometryFollowingState(guids, parent, context);
        }

        /// <summary>
        /// Rows are filtered and grouped by type and maker name.
        /// </summary>
        protected override List<string> getFilterFields()
        {
            return new List<String>(new String[] { "Type", "MakerName" });
        }

        /// <summary>
        /// Reading PercentOpenArea first refreshes the stored "Percent Open Area" string before it
        /// is listed.
        /// </summary>
        protected override List<string> getListableFields()
        {
            List<string> ret = base.getListableFields();
            string n = PercentOpenArea; // to make sure it is in the comm Table
            ret.Add("GUID");
            ret.Add("MakerName");
            ret.Add("ModelName");
            ret.Add("Row Direction");
            ret.Add("Size.X");
            ret.Add("Size.Z");
            ret.Add("Percent Open Area");
            ret.Add("Percent Open Area per TILE");

            return ret;
        }

        protected override List<string> getWhereByFields()
        {
            return new List<string>(new string[] { "Type", "MakerName" });
        }

        protected override List<string> getWhereByColumnFields()
        {
            List<string> ret = base.getWhereByColumnFields();
            string n = PercentOpenArea;

            ret.Add("MakerName");
            ret.Add("ModelName");
            ret.Add("Row Direction");
            ret.Add("Size.X");
            ret.Add("Size.Z");
            ret.Add("Percent Open Area");
            ret.Add("Percent Open Area per TILE");

            return ret;
        }

        /// <summary>
        /// Two rows compare equal on maker and model names.
        /// </summary>
        protected override List<string> getComparableProperties()
        {
            return new List<string>(new string[] { "MakerName", "ModelName" });
        }

        /// <summary>
        /// Adds a tile as given, without moving or resizing it; a tile whose name is already in the
        /// container is ignored.
        /// </summary>
        public void AddTile(Tile inTile, ICommContext inContext)
        {
            if (!Tiles.Contains(inTile.Name))
            {
                Tiles.Add(inTile);
                inTile.GeometryParent = this.GUID;
                AddChildGeometry(inTile.GUID);
            }
        }

        /// <summary>
        /// Uses the shared tile offsets: the XZ offset for both X and Z, and the tile offset for Y.
        /// </summary>
        public override CBTriple<double> GetVisualTranslationOffset(ICommContext context)
        {
            return new CBTriple<double>(CoolSimConstants.Instance.TileXZOffset.Value, CoolSimConstants.Instance.TileOffset.Value, CoolSimConstants.Instance.TileXZOffset.Value);
        }

        /// <summary>
        /// Pushes the row-wide open area onto every tile, overwriting any per-tile values.
        /// </summary>
        public void RefreshTileValue(ICommContext context)
        {
            foreach (Tile tile in Tiles)
            {
                tile.PercentOpenArea.Value = PercentOpenAreaPerTile.Value;
            }
        }
    }
}

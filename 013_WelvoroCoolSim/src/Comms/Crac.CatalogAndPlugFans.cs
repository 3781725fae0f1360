/*
 * Part of the CRAC unit class that repairs the unit's placement and its supply and return openings
 * inside its room, adds a size column to the library catalog, and builds plug fan geometry. repair
 * finds the room through a CoolSimDoc ancestor or through the GeometryParent lookup. It sets the
 * lowest allowed Y from the flow type and the raised floor, then snaps and clips the unit to the
 * room. It checks the openings, may swap FlowDirection with FrontFlowDirection, and then rebuilds
 * or redistributes supplies and returns. Plug fans pair with supplies by index: UpdatePlugFans
 * creates them, ValidatePlugFans clamps them, and computeModelExportDataForPlugFan derives a box
 * and four surfaces for each fan.
 */
using Welvoro.Comm;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Utils;
using Welvoro.Graphics.Interfaces;
using Welvoro.Comm.Extensions;

using System;
using System.Collections.Generic;
using System.Globalization;


namespace Welvoro.CoolSim.Comms
{
    /// <summary>
    /// Class Crac, containing CRAC unit
    /// </summary>
    public partial class Crac : GeometryBrickComm
    {
        public enum CracPlane
        {
            XY,
            YZ,
            XZ,
            Custom
        }

        public enum RotateDirection
        {
            Clockwise,
            Counterclockwise,
            Flip
        }

        /// <summary>
        /// Flow decides, in repair, the lowest Y the unit may reach and whether the ceiling
        /// extension is switched on.
        /// </summary>
        public enum FlowType
        {
            Downflow,
            Frontflow,
            Upflow,
        }

        /// <summary>
        /// repair the data (override)
        /// </summary>
        protected override void repair(Dictionary<string, object> data, ICommContext context)
        {
            // An inactive geometry skips all of the work below, base.repair included.
            if (!IsGeometryActive)
            {
                return;
            }

            // Determine if the CRAC is inside a CoolSim document
            // Otherwise, base it on parental information (GeometryParent)

            // Try to find the Room
            IContainerComm roomComm = GetNextCommParentByType("CoolSimDoc");
            // The room is taken from the nearest CoolSimDoc ancestor first, and only otherwise
            // from the GeometryParent id. If neither gives a Room, only base.repair runs.
            Room room = null;

            if (roomComm is CoolSimDoc)
            {
                room = ((CoolSimDoc)roomComm).GetRoom();
            }
            else if (!string.IsNullOrEmpty(this.GeometryParent))
            {
                var parent = SearchManager.Instance.GetGuidById<IGeometryComm>(this.GeometryParent, context);
                if (parent != null && parent is Room)
                {
                    room = (Room)parent;
                }
            }

            // Upflow and downflow units with a positive return plenum get a ceiling extension.
            // This code never sets the flag back to false, so a frontflow unit keeps whatever
            // value it already had.
            if (room != null && room.ReturnPlenumHeight.Value > 0.0 && Flow == FlowType.Upflow)
            {
                CeilingExtension.Value = true;
            }
            else if (room != null && room.ReturnPlenumHeight.Value > 0.0 && Flow == FlowType.Downflow)
            {
                CeilingExtension.Value = true;
            }

            // If it is in the room hierarchy

            if (room != null)
            {
                // Set raised floor path
                CBTuple<DoubleTriple> roomBounds = room.GetAllBounds(context);

                // Without a raised floor, a downflow unit with no plug fan or turning vane gets a
                // floor of 0.1524, and every other case gets 0. With a raised floor, each of the
                // three flow types reaches one of the next branches, so the floor becomes minus
                // the supply plenum height. For example, a 0.6 plenum lets the unit extend down to
                // Y = -0.6.
                if (!room.RaisedFloor && Flow == FlowType.Downflow && !UsePlugFan && !UseTurningVane)
                {
                    roomBounds.First.Y = 0.1524;
                }
                else if (room.RaisedFloor && Flow == FlowType.Frontflow)
                {
                    roomBounds.First.Y = -room.SupplyPlenumHeight.Value;
                }
                else if (room.RaisedFloor && Flow == FlowType.Upflow)
                {
                    roomBounds.First.Y = -room.SupplyPlenumHeight.Value;
                }
                else if (room.RaisedFloor && Flow == FlowType.Downflow)
                {
                    roomBounds.First.Y = -room.SupplyPlenumHeight.Value;
                }
                else
                {
                    roomBounds.First.Y = 0;
                }

                // Work out snapping
                this.PerformSnap(context);

                // Clip against room
                clipObject(roomBounds, ClipType.ClipAnySide, context);

                // Create connection distributions automatically if by some mistake this is emptied. This should not happen
                // unless it is in the internal library of parts and objects

                if (Returns.Count == 0)
                {
                    // An empty distribution is refilled here with a count of -1. The forced
                    // rebuild further down always passes at least 1.
                    AutoDistributeReturns(-1, context);
                }

                if (Supplies.Count == 0)
                {
                    AutoDistributeSupplies(-1, context);
                }

                // Check displacement, which will result in a failure of the calculation engine if wrong

                bool returnOk = IsReturnOk(context);
                bool supplyOk = IsSupplyOk(context);

                // A swap of the two directions is tried only when both checks fail. A single
                // failure goes straight to resetting that one direction below.
                if (!returnOk || !supplyOk)
                {
                    // Haven't reloaded - flows don't depend on direction of flow necessarily
                    if (!returnOk && !supplyOk)
                    {
                        // Store before flip
                        List<List<double>> supplyPositions = new List<List<double>>();
                        // Each saved entry holds the four values that SetSupplyPosition and
                        // SetReturnPosition take after the index. They are captured before the
                        // swap so that an upflow unit can restore them afterwards.
                        List<List<double>> returnPositions = new List<List<double>>();

                        foreach (ReturnSupply r in Returns)
                        {
                            returnPositions.Add(GetReturnPosition(r.GetIndexInParent(), context));
                        }

                        foreach (ReturnSupply s in Supplies)
                        {
                            supplyPositions.Add(GetSupplyPosition(s.GetIndexInParent(), context));
                        }

                        // Flip flow directions - check if that satisfies the supply/return
                        double fdX = this.FlowDirection.X.Value;
                        // The three components of FlowDirection are saved, then the two direction
                        // vectors are exchanged component by component.
                        double fdY = this.FlowDirection.Y.Value;
                        double fdZ = this.FlowDirection.Z.Value;

                        this.FlowDirection.X.Value = this.FrontFlowDirection.X.Value;
                        this.FlowDirection.Y.Value = this.FrontFlowDirection.Y.Value;
                        this.FlowDirection.Z.Value = this.FrontFlowDirection.Z.Value;

                        this.FrontFlowDirection.X.Value = fdX;
                        this.FrontFlowDirection.Y.Value = fdY;
                        this.FrontFlowDirection.Z.Value = fdZ;

                        // See if it's better
                        bool returnTriedOk = IsReturnOk(context);
                        // Both checks are run again against the swapped directions.
                        bool supplyTriedOk = IsSupplyOk(context);

                        // If both the return and the supply pass after the flip

                        if (returnTriedOk && supplyTriedOk)
                        {
                            // Set values
                            returnOk = supplyOk = true;

                            // An upflow unit clears both lists and puts each opening back at its
                            // saved position by index. Other flow types set flags in data instead,
                            // and the same call reads those flags further down to force a
                            // redistribution.
                            if (Flow == FlowType.Upflow)
                            {
                                // We only have to do this if it's upflow
                                // Clear old
                                Supplies.ClearAll();
                                Returns.ClearAll();

                                for (int i = 0; i < supplyPositions.Count; i++)
                                {
                                    List<double> positions = supplyPositions[i];
                                    SetSupplyPosition(i, positions[0], positions[1], positions[2], positions[3], context);
                                }
                                for (int i = 0; i < returnPositions.Count; i++)
                                {
                                    List<double> positions = returnPositions[i];
                                    SetReturnPosition(i, positions[0], positions[1], positions[2], positions[3], context);
                                }
                            }
                            else
                            {
                                data["ForceRebuildSupplies"] = true;
                                data["ForceRebuildReturns"] = true;
                            }
                        }
                        // The flip failed
                        else
                        {
                            // Flip back - won't do it
                            this.FrontFlowDirection.X.Value = this.FlowDirection.X.Value;
                            // Undoes the swap: FrontFlowDirection gets back its original values,
                            // which FlowDirection now holds, and FlowDirection gets the saved
                            // values.
                            this.FrontFlowDirection.Y.Value = this.FlowDirection.Y.Value;
                            this.FrontFlowDirection.Z.Value = this.FlowDirection.Z.Value;

                            this.FlowDirection.X.Value = fdX;
                            this.FlowDirection.Y.Value = fdY;
                            this.FlowDirection.Z.Value = fdZ;
                        }
                    }

                    // Could change FlowDirection and revert to desired
                    if (!returnOk)
                    {
                        // This point is also reached when the swap failed, because both flags then
                        // stay false and both directions are reset from the type.
                        ResetReturnDirectionFromType(context);
                    }

                    if (!supplyOk)
                    {
                        ResetSupplyDirectionFromType(context);
                    }
                }

                // Data say force it? (Supplies/Returns)
                if (data.ContainsKey("ForceRebuildSupplies") && (bool)data["ForceRebuildSupplies"])
                {
                    // Math.Max keeps the count at one or more. For example, 0 supplies are
                    // redistributed as 1, and 3 stay 3.
                    AutoDistributeSupplies(Math.Max(Supplies.Count, 1), context);
                }
                else
                {
                    // Without the force flag, the existing supplies are rebuilt in place rather
                    // than redistributed.
                    RebuildSupplies(context);
                }

                if (data.ContainsKey("ForceRebuildReturns") && (bool)data["ForceRebuildReturns"])
                {
                    AutoDistributeReturns(Math.Max(Returns.Count, 1), context);
                }
                else
                {
                    RebuildReturns(context);
                }
            }

            // The base repair runs whenever the geometry is active, even when no room was found.
            base.repair(data, context);
        }

        /// <summary>
        /// Post-construct - create everything
        /// </summary>
        public override void PostContruct(ICommContext context)
        {
            // After construction the fan is off, the coil is on and Return is on; the supplies and
            // returns are then built once.
            base.PostContruct(context);

            FanOn.Value = false;
            CoilOn.Value = true;
            Return.Value = true;

            RebuildSupplies(context);
            RebuildReturns(context);
        }

        protected override string getCommonName()
        {
            // Common names are shown in upper case.
            return base.getCommonName().ToUpper();
        }

        protected override List<string> getComparableProperties()
        {
            // Catalog entries are compared on maker and model name only.
            return new List<string>() { "MakerName", "ModelName" };
        }

        /// <summary>
        /// Get the NonDatabaseFields
        /// </summary>
        protected override List<string> getNonDatabaseFields()
        {
            var fields = base.getNonDatabaseFields();
            // FlowDirectionsLocked is added to the base list of fields kept out of the database.
            fields.Add("FlowDirectionsLocked");
            return fields;
        }

        #region Catalog

        public override void PostAddToLibraryCatalog(ILibraryTableComm catalog, ICommContext context)
        {
            // Add a Size column so it can be displayed in library searches
            if (!catalog.Contains("SIZE"))
            {
                // The column is added only once per catalog, and later calls find SIZE and do
                // nothing. It is declared to depend on Size.X and Size.Z.
                string expr = SizeExpression;
                catalog.AddScriptableColumn("SIZE", "Size", FieldTypes.Text, expr, "",
                    CellExpressionParseType.ExpressionReturnValue, "", "", CellExpressionParseType.ExpressionReturnValue, new List<string>(new[] { "Size.X", "Size.Z" }), "", context);
            }
        }

        public static object EvaluateSize(IDictionary<string, object> variables)
        {
            // Needs the keys app, context, SizeX and SizeZ in the dictionary. The result is the
            // two lengths in preferred display units, joined by a comma and a space.
            IMainApplicationComm app = (IMainApplicationComm)variables["app"];
            ICommContext context = (ICommContext)variables["context"];
            return app.GetPreferredDisplayString(sizeLength(variables["SizeX"]), "Length", context) + ", " +
                app.GetPreferredDisplayString(sizeLength(variables["SizeZ"]), "Length", context);
        }

        private static double sizeLength(object value)
        {
            // The TypeCode range SByte through Decimal covers exactly the built-in numeric types.
            // A null, a bool, a char or a numeric string such as "2.5" therefore falls through to
            // the exception.
            if (value is IConvertible c)
            {
                TypeCode tc = c.GetTypeCode();
                if (tc >= TypeCode.SByte && tc <= TypeCode.Decimal)
                {
                    return c.ToDouble(CultureInfo.InvariantCulture);
                }
            }
            throw new ArgumentException(String.Format("Size is not a number: {0}", value));
        }
        [LaunchableMethod("Base")]
        public override string ToString()
        {
            // Shows the name, the flow type and the short forms of both direction vectors, which
            // helps when tracing the swap done in repair.
            return String.Format("{0} ({1} FD={2} FFD={3})", Name, Flow, FlowDirection.ShortString, FrontFlowDirection.ShortString);
        }
        #endregion

        /// <summary>
        /// i must be a valid index into Supplies, and the element must be a ReturnSupply or the
        /// cast throws.
        /// </summary>
        public void UpdateSupplyTranslation(int i, ICommContext context)
        {
            ((ReturnSupply)Supplies[i]).UpdateTranslationFromBoundaryOffsets(context);
        }

        public void UpdateReturnTranslation(int i, ICommContext context)
        {
            ((ReturnSupply)Returns[i]).UpdateTranslationFromBoundaryOffsets(context);
        }

        /// <summary>
        /// Updates the plug fans
        /// </summary>
        public void UpdatePlugFans(DoubleComm fanDiameter, DoubleComm fanHeight, ICommContext context)
        {
            // Zero the Plug Fans
            PlugFans.ClearAll();

            // With no supplies, no fans are created. Instead, supply 0 is placed with the values
            // 0, 0, 0.25, 0.25 and translated, so PlugFans stays empty and ValidatePlugFans does
            // nothing.
            if (Supplies.Count == 0)
            {
                SetSupplyPosition(0, 0, 0, 0.25, 0.25, context);
                UpdateSupplyTranslation(0, context);
            }
            else
            {
                for (int i = 0; i < Supplies.Count; i++)
                {
                    PlugFan pf = new PlugFan();
                    PlugFans.Add(pf);

                    // The catalog value is a diameter, so it is halved to give the radius; the
                    // cylinder axis points down, along negative Y.
                    pf.CylinderRadius.Value = fanDiameter.Value / 2;
                    pf.CylinderHeight.Value = fanHeight.Value;
                    pf.CylinderAxis = AxisDirection.NegativeY;
                }
            }

            // Make sure the plug fans are the right size for what's out there
            ValidatePlugFans(context);
        }

        public void ValidatePlugFans(ICommContext context)
        {
            // Make sure there is enough height for the plug fan
            if (PlugFans.Count > 0)
            {
                // Uses the same room lookup order as repair; without a room, the fans are left
                // unchanged.
                IContainerComm roomComm = GetNextCommParentByType("CoolSimDoc");
                Room room = null;

                if (roomComm is CoolSimDoc)
                {
                    room = ((CoolSimDoc)roomComm).GetRoom();
                }
                else if (!string.IsNullOrEmpty(this.GeometryParent))
                {
                    var parent = SearchManager.Instance.GetGuidById<IGeometryComm>(this.GeometryParent, context);
                    if (parent != null && parent is Room)
                    {
                        room = (Room)parent;
                    }
                }

                if (room == null)
                    return;

                // The space under the unit is its bottom face (centre Y minus half its height)
                // plus the supply plenum height. For example, a centre Y of 1.0, a size Y of 2.0
                // and a 0.6 plenum give 0.6, so a fan 0.8 tall is cut to 0.6.
                double availableHeight = this.Transform.Translation.Y.Value - (0.5 * this.Size.Y.Value) + room.SupplyPlenumHeight.Value;
                int fanIndex = 0;

                foreach (PlugFan pf in PlugFans)
                {
                    // Heights
                    if (pf.CylinderHeight.Value > availableHeight)
                    {
                        pf.CylinderHeight.Value = availableHeight;
                    }

                    // Diameters
                    List<double> positions = GetSupplyPosition(fanIndex, context);

                    // The diameter is clamped to between 20% and 60% of the smaller of the
                    // supply's last two position values. For example, 0.5 and 0.4 give a width of
                    // 0.4, a range of 0.08 to 0.24, and a 0.3 diameter becomes 0.24. Fan n reads
                    // supply n, so there must be at least as many supplies as fans.
                    double supplyWidth = Math.Min(positions[2], positions[3]);
                    double maxDiameter = supplyWidth * 60 / 100;
                    double minDiameter = supplyWidth * 20 / 100;
                    double currentDiameter = pf.CylinderRadius.Value * 2;

                    if (currentDiameter >= maxDiameter)
                    {
                        currentDiameter = maxDiameter;
                    }
                    else if (currentDiameter <= minDiameter)
                    {
                        currentDiameter = minDiameter;
                    }

                    pf.CylinderRadius.Value = currentDiameter / 2;

                    fanIndex++;
                }
            }
        }

        public void computeModelExportDataForPlugFan()
        {
            // Public entry point that rebuilds the export geometry of every plug fan.
            computePlugFanExportData();            
        }

        public void SetCeilingHeight(double extensionHeight, ICommContext context)
        {
            // Unlike repair, this takes the room from the current root document, cast directly to
            // CoolSimDoc. The extension is capped at the gap between the unit's top and the room
            // height, less a further 0.0508 without a ceiling return. For example, a 3.0 room with
            // the unit's top at 2.0 allows 1.0 (or 0.9492), so a request of 1.5 is capped. With
            // the extension off, the height is 0.
            if (CeilingExtension.Value)
            {
                Room rm = ((CoolSimDoc)context.CurrentRootDocument).GetRoom();
                double maxAllowableHeight = 0;

                if (!rm.CeilingReturn)
                {
                    maxAllowableHeight = rm.Size.Y.Value - (this.Transform.Translation.Y.Value + 0.5 * this.Size.Y.Value) - 0.0508;
                }
                else
                {
                    maxAllowableHeight = rm.Size.Y.Value - (this.Transform.Translation.Y.Value + 0.5 * this.Size.Y.Value);
                }

                if (extensionHeight > maxAllowableHeight)
                {
                    this.CeilingExtensionHeight.Value = maxAllowableHeight;
                }
                else
                {
                    this.CeilingExtensionHeight.Value = extensionHeight;
                }
            }
            else
            {
                this.CeilingExtensionHeight.Value = 0;
            }
        }

        private void computePlugFanExportData()
        {
            int fanIndex = 0;
            int suppliesCount = Supplies.Count;
            // The unit's flow is split evenly over the supplies and then over the four side
            // surfaces of each fan. For example, a flow of 2.0 with 2 supplies gives 0.25 for each
            // surface.
            double individualFanFlowRate = FlowRate.Value / suppliesCount / 4;
            foreach (PlugFan fan in PlugFans)
            {
                fan.SurfaceList.Clear();

                // Fan n is paired with supply n, so Supplies needs at least as many entries as
                // PlugFans.
                ReturnSupply supplyComm = (ReturnSupply)Supplies[fanIndex];

                // The box must be assigned before the next call, because getPlugFanBoundingBox
                // writes its MinMaxPoints into fan.PlugFanBox.
                fan.PlugFanBox = getPlugFanBoxObject(fan, supplyComm);

                getPlugFanBoundingBox(fan, supplyComm);

                for (int i = 0; i < 4; i++)
                {
                    PlugFan.PlugFanBoundingSurface surface;
                    // The last surface runs from corner 3 back to corner 0, which closes the loop
                    // of sides 0-1, 1-2, 2-3 and 3-0.
                    if (i >= 3)
                    {
                        surface = getPlugFanSurfaceObject(fan.PlugFanBox.CornerPoints[i], fan.PlugFanBox.CornerPoints[0], fan.CylinderHeight.Value, i);
                    }
                    else
                    {
                        surface = getPlugFanSurfaceObject(fan.PlugFanBox.CornerPoints[i], fan.PlugFanBox.CornerPoints[i + 1], fan.CylinderHeight.Value, i);
                    }
                    surface.FlowRate.Value = individualFanFlowRate;
                    surface.FlowRate.Quantity = this.FlowRate.Quantity;
                    surface.FlowRate.PreferredUnits = this.FlowRate.PreferredUnits;

                    fan.SurfaceList.Add(surface);
                }

                fanIndex++;
            }
        }

        private PlugFan.PlugFanBoundingCube getPlugFanBoxObject(PlugFan pf, ReturnSupply supplyComm)
        {
            // Absolute Positions
            DoubleTriple point = new DoubleTriple();
            // The supply's translation is added to the unit's translation to give an absolute
            // centre. Y is lowered by the cylinder height to reach the bottom of the fan.
            point.First = supplyComm.Transform.Translation.X.Value + Transform.Translation.X.Value;
            point.Second = supplyComm.Transform.Translation.Y.Value - pf.CylinderHeight.Value + Transform.Translation.Y.Value;
            point.Third = supplyComm.Transform.Translation.Z.Value + Transform.Translation.Z.Value;

            // Calculate corner points
            List<DoubleTriple> cornerPoints = new List<DoubleTriple>();
            DoubleTriple point1 = new DoubleTriple();
            // The corners run (-r,-r), (-r,+r), (+r,+r), (+r,-r) in X and Z around the centre, at
            // the base height. For example, a centre of (1, 0, 2) with r = 0.2 starts at (0.8, 0,
            // 1.8).
            point1.First = point.First - pf.CylinderRadius.Value;
            point1.Second = point.Second;
            point1.Third = point.Third - pf.CylinderRadius.Value;
            cornerPoints.Add(point1);

            DoubleTriple point2 = new DoubleTriple();
            point2.First = point.First - pf.CylinderRadius.Value;
            point2.Second = point.Second;
            point2.Third = point.Third + pf.CylinderRadius.Value;
            cornerPoints.Add(point2);

            DoubleTriple point3 = new DoubleTriple();
            point3.First = point.First + pf.CylinderRadius.Value;
            point3.Second = point.Second;
            point3.Third = point.Third + pf.CylinderRadius.Value;
            cornerPoints.Add(point3);

            DoubleTriple point4 = new DoubleTriple();
            point4.First = point.First + pf.CylinderRadius.Value;
            point4.Second = point.Second;
            point4.Third = point.Third - pf.CylinderRadius.Value;
            cornerPoints.Add(point4);

            PlugFan.PlugFanBoundingCube cube = new PlugFan.PlugFanBoundingCube();
            cube.CornerPoints = cornerPoints;

            cube.Height.Value = pf.CylinderHeight.Value;
            cube.Plane = 1;

            return cube;
        }

        private void getPlugFanBoundingBox(PlugFan pf, ReturnSupply supplyComm)
        {
            // Absolute Positions
            DoubleTriple point = new DoubleTriple();
            point.First = supplyComm.Transform.Translation.X.Value + Transform.Translation.X.Value;
            point.Second = supplyComm.Transform.Translation.Y.Value - pf.CylinderHeight.Value + Transform.Translation.Y.Value;
            point.Third = supplyComm.Transform.Translation.Z.Value + Transform.Translation.Z.Value;

            // Calculate corner points
            List<DoubleTriple> minMaxPoints = new List<DoubleTriple>();
            // Stores only the minimum corner and the maximum corner, which is raised by the
            // cylinder height. For example, a base centre of (1, 0, 2) with r = 0.2 and a height
            // of 0.5 gives (0.8, 0, 1.8) and (1.2, 0.5, 2.2).
            DoubleTriple point1 = new DoubleTriple();
            point1.First = point.First - pf.CylinderRadius.Value;
            point1.Second = point.Second;
            point1.Third = point.Third - pf.CylinderRadius.Value;
            minMaxPoints.Add(point1);

            // Get Max point
            DoubleTriple point3 = new DoubleTriple();
            point3.First = point.First + pf.CylinderRadius.Value;
            point3.Second = point.Second + pf.CylinderHeight.Value;
            point3.Third = point.Third + pf.CylinderRadius.Value;
            minMaxPoints.Add(point3);

            pf.PlugFanBox.MinMaxPoints = minMaxPoints;

        }

        private PlugFan.PlugFanBoundingSurface getPlugFanSurfaceObject(DoubleTriple point1, DoubleTriple point2, double height, int surfaceIndex)
        {
            int rotateSign;
            int rotateAxis;
            double rotationAngle;

            // All four sides use axis 1 and an angle of 0, and only the sign alternates: -1, 1,
            // -1, 1 for front, right, back and left. Any other index returns null.
            switch (surfaceIndex)
            {
                case 0:             // front.
                    rotateSign = -1;
                    rotateAxis = 1;
                    rotationAngle = 0;
                    break;
                case 1:             // right
                    rotateSign = 1;
                    rotateAxis = 1;
                    rotationAngle = 0;
                    break;
                case 2:             // back
                    rotateSign = -1;
                    rotateAxis = 1;
                    rotationAngle = 0;
                    break;
                case 3:             // left
                    rotateSign = 1;
                    rotateAxis = 1;
                    rotationAngle = 0;
                    break;
                default:
                    return null;
            }

            // The surface spans from the first corner at base height to the second corner raised
            // by the cylinder height, which gives a vertical rectangle along one side of the box.
            DoubleTriple endPoint = point2;
            endPoint.Second += height;

            var oppositeCornerPoints = new CBTuple<DoubleTriple>();
            oppositeCornerPoints.First = point1;
            oppositeCornerPoints.Second = endPoint;

            return new PlugFan.PlugFanBoundingSurface() { OppositeCornerPoints = oppositeCornerPoints, RotateSign = rotateSign, RotationAngle = rotationAngle, RotationAxis = rotateAxis };
        }
    }
}

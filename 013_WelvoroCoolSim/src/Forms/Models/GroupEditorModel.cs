/*
 * Backs the group editor dialog for a selected GeometryGroup: it builds a component report, shows
 * the group's start corner in a chosen length unit, and moves or quarter-turns every member of the
 * group. Load must run first, because it sets the group, fills the report through loadModelData
 * and then shows the dialog through populateData. The view sends commands back through
 * HandleCommandEvent, which routes them to the apply, unit, rotation and edit handlers. Results go
 * back to the view as command events fired with FireModelPropertyChanged. The report is built from
 * two collections that every reload clears and refills: m_propertyComm holds the counts, and
 * m_propertiesList holds the rows sent to the view.
 */
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Forms.Controllers;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Welvoro.CoolSim.Forms.Models
{
    public class GroupEditorModel : ModelBase
    {
        /// <summary>
        /// The two report collections are created once here and are readonly, so later reloads
        /// clear and refill them rather than replacing them.
        /// </summary>
        public GroupEditorModel(ICommContext context) : base(context)
        {
            m_strConstant = new GroupEditorReportConstant();
            m_propertyComm = new Dictionary<string, Welvoro.Comm.Base.ICommBase>();
            m_propertiesList = new List<GroupEditorReportProperty>();
        }

        public override void Load()
        {
            // Load needs the context data item "Component" to hold a GeometryGroup. Anything else,
            // or a missing item, leaves m_group null and ends in the exception below.
            object component = Context.GetDataItem("Component");
            if (component is GeometryGroup)
            {
                m_group = component as GeometryGroup;
            }
            if (m_group == null)
            {
                throw new Exception("Invalid Input Data");
            }
            // The report is built and sent before the dialog data, so the "PopulateReport" event
            // reaches the view ahead of "UpdateAndShowDialog".
            this.loadModelData();
            populateData();
        }

        /// <summary>
        /// Returns one presence flag per component kind found among the group's members, keyed
        /// "isBaffle", "isCrac" and so on. All seven keys are always present, false when no member
        /// of that kind exists. Members whose data path does not resolve to an IGeometryComm are
        /// skipped.
        /// </summary>
        private Dictionary<string, bool> GetObjectsInGrop()
        {
            List<IGeometryGroup> selectedObjs = m_group.GetAllItems();
            Boolean isRack = false;
            Boolean isCrac = false;
            Boolean isVelocityIO = false;

            Boolean isBaffle = false;
            Boolean isTile = false;
            Boolean isPDU = false;
            Boolean isGrill = false;
            foreach (IGeometryGroup geoComp in selectedObjs)
            {
                // Group items hold only a data path, so each member is looked up in the current
                // root document before its ObjectType can be read.
                ICommBase obj = this.Context.CurrentRootDocument.FindObject<ICommBase>(geoComp.DataPath.Value, Context);
                if (obj is IGeometryComm)
                {
                    if (obj.ObjectType == "Crac")
                    {
                        isCrac = true;
                    }
                    if (obj.ObjectType == "Rack")
                    {
                        isRack = true;
                    }
                    if (obj.ObjectType == "VelocityIO")
                    {
                        isVelocityIO = true;
                    }

                    if (obj.ObjectType == "Baffle")
                    {
                        isBaffle = true;
                    }
                    if (obj.ObjectType == "Tile")
                    {
                        isTile = true;
                    }
                    if (obj.ObjectType == "PDU")
                    {
                        isPDU = true;
                    }
                    if (obj.ObjectType == "Grill")
                    {
                        isGrill = true;
                    }
                }
            }

            // loadModelData passes this dictionary to the view under "AllObject". For example, a
            // group holding two racks and one PDU gives isRack and isPDU true and the other five
            // false.
            return new Dictionary<string, bool>()
            {
                { "isBaffle", isBaffle },
                { "isCrac", isCrac },
                { "isVelocityIO", isVelocityIO },
                { "isTile", isTile },
                { "isPDU", isPDU },
                { "isRack", isRack },
                { "isGrill", isGrill },
            };
        }

        /// <summary>
        /// Unknown command names are ignored. Any exception goes to the message library instead of
        /// reaching the view.
        /// </summary>
        public override void HandleCommandEvent(IView sender, CommandEventArgs args)
        {
            try
            {
                // Each handler reads its own keys from args.Data. A missing key, or a value of the
                // wrong type, makes that handler do nothing, apart from the casts in applyData,
                // which throw into the catch below.
                if (args.CommandName == "ApplyData")
                {
                    this.applyData(args.Data);
                }
                else if (args.CommandName == "UpdateUnit")
                {
                    this.updateUnit(args.Data);
                }
                else if (args.CommandName == "UpdateRotation")
                {
                    this.updateRotation(args.Data);
                }
                else if (args.CommandName == "EditComponent")
                {
                    this.editComponent(args.Data);
                }
            }
            catch (Exception ex)
            {
                ((MessageLibrary)((ContainerComm)this.CoolSimApplication)["Messages"]).AddException(ex, this.Context);
            }
        }

        /// <summary>
        /// The value of "Rotate" is never read. Any Boolean, true or false, triggers one 90 degree
        /// turn about the Y axis, which is the vertical axis of the X-Z floor plane used below.
        /// </summary>
        private void updateRotation(Dictionary<string, object> data)
        {
            if (data.ContainsKey("Rotate") && data["Rotate"] is Boolean)
            {
                CBTriple<double> rotVec = new CBTriple<double>();
                rotVec.First = 0;
                rotVec.Second = 1;
                rotVec.Third = 0;
                double angle = 90;
                rotateObject(rotVec, angle, this.Context);
            }
        }

        /// <summary>
        /// Turns every member of the group about the group's centre in the X-Z plane, in three
        /// passes. The first pass moves and resizes each member. The second fixes up the contents
        /// of each rack and the flow of its row. The third runs after the group has been refreshed
        /// and repaired, and updates the rack rows again.
        /// </summary>
        protected void rotateObject(CBTriple<double> rotVec, double angle, ICommContext context)
        {
            // The pivot is captured before any member moves, so every member turns about the same
            // point even though the group's own translation may change after
            // UpdateGeometryProperties.
            var prevCenter = new CBPair<double, double>(m_group.Transform.Translation.X.Value, m_group.Transform.Translation.Z.Value);

            List<IGeometryGroup> selectedObjs = m_group.GetAllItems();
            IRootDocumentComm rootContainer = this.Context.CurrentRootDocument;
            // Holds the last RackRow whose flow_dir was run. Consecutive racks in the same row
            // then trigger it once. The tracker carries over into the third pass.
            IGeometryComm geoParentSet = null;

            foreach (IGeometryGroup geoComp in selectedObjs)
            {
                ICommBase obj = rootContainer.FindObject<ICommBase>(geoComp.DataPath.Value, this.Context);
                if (obj is IGeometryComm)
                {
                    IGeometryComm geo = (IGeometryComm)obj;

                    // The four corners of the member's footprint, taken as centre plus or minus
                    // half the size in X and Z, each rotated about the group centre.
                    List<CBPair<double, double>> pts = new List<CBPair<double, double>>() {
                        NumericUtilities.RotatePair(prevCenter,new CBPair<double, double>(geo.Transform.Translation.X.Value-(geo.Size.X.Value*0.5),geo.Transform.Translation.Z.Value-(geo.Size.Z.Value*0.5)),angle),
                        NumericUtilities.RotatePair(prevCenter,new CBPair<double, double>(geo.Transform.Translation.X.Value+(geo.Size.X.Value*0.5),geo.Transform.Translation.Z.Value-(geo.Size.Z.Value*0.5)),angle),
                        NumericUtilities.RotatePair(prevCenter,new CBPair<double, double>(geo.Transform.Translation.X.Value+(geo.Size.X.Value*0.5),geo.Transform.Translation.Z.Value+(geo.Size.Z.Value*0.5)),angle),
                        NumericUtilities.RotatePair(prevCenter,new CBPair<double, double>(geo.Transform.Translation.X.Value-(geo.Size.X.Value*0.5),geo.Transform.Translation.Z.Value+(geo.Size.Z.Value*0.5)),angle)
                    };
                    // The axis-aligned bounding box of the rotated corners starts at the first
                    // corner and widens over all four. Each axis is compared on its own, so minPt
                    // and maxPt need not be actual corners.
                    var minPt = pts[0];
                    var maxPt = pts[0];
                    foreach (CBPair<double, double> pt in pts)
                    {
                        if (minPt.First > pt.First)
                        {
                            minPt.First = pt.First;
                        }
                        if (minPt.Second > pt.Second)
                        {
                            minPt.Second = pt.Second;
                        }

                        if (maxPt.First < pt.First)
                        {
                            maxPt.First = pt.First;
                        }
                        if (maxPt.Second < pt.Second)
                        {
                            maxPt.Second = pt.Second;
                        }
                    }
                    // The new size is the box extent. For a quarter turn this swaps the extents: a
                    // 2 by 1 footprint in X by Z becomes 1 by 2.
                    geo.Size.X.Value = (maxPt.First - minPt.First);
                    geo.Size.Z.Value = (maxPt.Second - minPt.Second);
                    // The swapped sizes are saved here so that the kinds handled below can restore
                    // the pre-turn orientation of their size values.
                    var sizeX = geo.Size.X.Value;
                    var sizeZ = geo.Size.Z.Value;

                    // The new centre is the middle of the box. For example, with the pivot at
                    // (0,0) and a member centred at (2,0) of size 2 by 1, the corners span X 1 to
                    // 3, so after a quarter turn the box is 1 wide and 2 deep and centred 2 units
                    // from the pivot along Z.
                    geo.Transform.Translation.X.Value = minPt.First + (geo.Size.X.Value * 0.5);
                    geo.Transform.Translation.Z.Value = minPt.Second + (geo.Size.Z.Value * 0.5);
                    // A Crac takes back its pre-turn X and Z sizes, so a 2 by 1 unit stays 2 by 1.
                    // Its own RotateCrac call then handles the clockwise turn.
                    if (obj.ObjectType == "Crac")
                    {
                        geo.Size.X.Value = sizeZ;
                        geo.Size.Z.Value = sizeX;

                        (obj as Crac).RotateCrac(Crac.RotateDirection.Clockwise, context);
                    }
                   
                    // A PDU is handled like a Crac. Its sizes are swapped back and RotatePDU turns
                    // it clockwise.
                    if (obj.ObjectType == "PDU")
                    {
                        geo.Size.X.Value = sizeZ;
                        geo.Size.Z.Value = sizeX;
                        (obj as PDU).RotatePDU(PDU.RotateDirection.Clockwise, context);
                    }
                    // A cylinder lying along X only has its axis flipped to Z and keeps the
                    // swapped box size. One lying along Z gets its sizes swapped back and its axis
                    // set to X. Any other axis is left as the box made it.
                    if (obj.ObjectType == "CylindricalBlock")
                    {
                        CylindricalBlock cylinder = (CylindricalBlock)obj;

                        if (cylinder.CylinderAxis == AxisDirection.X)
                        {
                            cylinder.CylinderAxis = AxisDirection.Z;
                        }
                        else if (cylinder.CylinderAxis == AxisDirection.Z)
                        {
                            geo.Size.X.Value = sizeZ;
                            geo.Size.Z.Value = sizeX;
                            cylinder.CylinderAxis = AxisDirection.X;
                        }
                    }
                    // The VelocityIO plane steps from XZ to YZ, and from YZ to XY. A plane of XY,
                    // or any other value, is not changed.
                    if (obj.ObjectType == "VelocityIO")
                    {
                        VelocityIO io = (VelocityIO)obj;

                        if (io.Plane == VelocityIOPlane.XZ)
                        {
                            io.Plane = VelocityIOPlane.YZ;
                        }
                        else if (io.Plane == VelocityIOPlane.YZ)
                        {
                            io.Plane = VelocityIOPlane.XY;
                        }
                    }
                    // Baffle planes follow the same one-way stepping as VelocityIO: XZ goes to YZ,
                    // and YZ goes to XY.
                    if (obj.ObjectType == "Baffle")
                    {
                        Baffle baffle = (Baffle)obj;
                        if (baffle.Plane == BafflePlane.XZ)
                        {
                            baffle.Plane = BafflePlane.YZ;
                        }
                        else if (baffle.Plane == BafflePlane.YZ)
                        {
                            baffle.Plane = BafflePlane.XY;
                        }
                    }
                }
            }
            // The second pass runs only after every member has been moved. Racks are matched by
            // geo.Type here, whereas the first pass matches by ObjectType.
            foreach (IGeometryGroup geoComp in selectedObjs)
            {
                ICommBase obj = rootContainer.FindObject<ICommBase>(geoComp.DataPath.Value, this.Context);
                if (obj is IGeometryComm)
                {
                    IGeometryComm geo = (IGeometryComm)obj;
                    if (geo.Type == "Rack")
                    {
                        Rack rack = (Rack)obj;
                        // Each cutout swaps its X and Z size and has its translation rotated by
                        // the same angle about (0,0), not about the group centre.
                        foreach (Cutout cutout in rack.Cutouts)
                        {
                            IGeometryComm geometry = cutout;

                            var sizeX = cutout.Size.X.Value;
                            cutout.Size.X.Value = cutout.Size.Z.Value;
                            cutout.Size.Z.Value = sizeX;
                            var prevPt = new CBPair<double, double>(geometry.Transform.Translation.X.Value, geometry.Transform.Translation.Z.Value);

                            var newCenter = NumericUtilities.RotatePair(new CBPair<double, double>(0, 0), prevPt, angle);
                            cutout.Transform.Translation.X.Value = newCenter.First;
                            cutout.Transform.Translation.Z.Value = newCenter.Second;
                        }
                        // Ducts get the same treatment as cutouts: sizes swapped and position
                        // rotated about (0,0).
                        foreach (IGeometryComm duct in rack.Ducts)
                        {
                            var sizeX = duct.Size.X.Value;
                            duct.Size.X.Value = duct.Size.Z.Value;
                            duct.Size.Z.Value = sizeX;
                            var prevPt = new CBPair<double, double>(duct.Transform.Translation.X.Value, duct.Transform.Translation.Z.Value);
                            var newCenter = NumericUtilities.RotatePair(new CBPair<double, double>(0, 0), prevPt, angle);
                            duct.Transform.Translation.X.Value = newCenter.First;
                            duct.Transform.Translation.Z.Value = newCenter.Second;
                        }

                        // Servers and server gaps copy the rack's new X and Z size and its axis,
                        // so they match the rack's turned footprint. Their flow or front direction
                        // is copied from the rack's FlowDirection.
                        foreach (ServerBase objServer in rack.Servers)
                        {
                            objServer.Size.X.Value = rack.Size.X.Value;
                            objServer.Size.Z.Value = rack.Size.Z.Value;

                            objServer.Transform.Axis.X.Value = rack.Transform.Axis.X.Value;
                            objServer.Transform.Axis.Y.Value = rack.Transform.Axis.Y.Value;
                            objServer.Transform.Axis.Z.Value = rack.Transform.Axis.Z.Value;

                            if (objServer.Type == "Server")
                            {
                                ((Server)objServer).FlowDirection.X.Value = rack.FlowDirection.X.Value;
                                ((Server)objServer).FlowDirection.Y.Value = rack.FlowDirection.Y.Value;
                                ((Server)objServer).FlowDirection.Z.Value = rack.FlowDirection.Z.Value;
                            }
                            else if (objServer.Type == "ServerGap")
                            {
                                ((ServerGap)objServer).FrontDirection.X.Value = rack.FlowDirection.X.Value;
                                ((ServerGap)objServer).FrontDirection.Y.Value = rack.FlowDirection.Y.Value;
                                ((ServerGap)objServer).FrontDirection.Z.Value = rack.FlowDirection.Z.Value;
                            }
                        }

                        // flow_dir runs once per run of racks that share a parent row. Only a
                        // parent whose Type is "RackRow" is handled and recorded in the tracker.
                        IGeometryComm geoParent = geo.GetGeometryParent(context);
                        if (geoParentSet == null || geoParentSet != geoParent)
                        {
                            if (geoParent.Type == "RackRow")
                            {
                                (geoParent as RackRow).flow_dir(context);
                                geoParentSet = geoParent;
                            }
                        }
                    }
                }
            }

            // The group's own geometry is recomputed from its moved members and then repaired
            // before the rows are updated again.
            m_group.UpdateGeometryProperties(Context);
            m_group.Repair(Context);
            // This pass repeats the row update after Repair. Because geoParentSet still holds the
            // last row from the second pass, that row is skipped until a rack with a different
            // parent is seen.
            foreach (IGeometryGroup geoComp in selectedObjs)
            {
                ICommBase obj = rootContainer.FindObject<ICommBase>(geoComp.DataPath.Value, this.Context);
                if (obj is IGeometryComm)
                {
                    IGeometryComm geo = (IGeometryComm)obj;
                    if (geo.Type == "Rack")
                    {
                        Rack rack = (Rack)obj;
                        IGeometryComm geoParent = geo.GetGeometryParent(context);
                        if (geoParentSet == null || geoParentSet != geoParent)
                        {
                            if (geoParent.Type == "RackRow")
                            {
                                (geoParent as RackRow).flow_dir(context);
                                geoParentSet = geoParent;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Moves the whole group so that its minimum corner lands on the entered start position.
        /// Only "StartPosition" is type-checked. "GroupName" is cast directly, so a missing or
        /// non-string name throws, and HandleCommandEvent reports the error.
        /// </summary>
        private void applyData(Dictionary<string, object> data)
        {
            if (data.ContainsKey("StartPosition") && data["StartPosition"] is TripletComm)
            {
                var startPosition = data["StartPosition"] as TripletComm;
                var groupName = (string)data["GroupName"];
                m_group.Name = paraAllignedName(groupName);
                // The entered values are in the dialog's current unit, m_lengthUnit, and are
                // converted to metres, the unit the geometry is compared against below.
                var startXPos = GetDisplayStringForUnits(startPosition.X.Value, "Length", getLengthUnitString(m_lengthUnit), getLengthUnitString(LengthUnit.M));
                var startYPos = GetDisplayStringForUnits(startPosition.Y.Value, "Length", getLengthUnitString(m_lengthUnit), getLengthUnitString(LengthUnit.M));
                var startZPos = GetDisplayStringForUnits(startPosition.Z.Value, "Length", getLengthUnitString(m_lengthUnit), getLengthUnitString(LengthUnit.M));
                // Start plus half the group size gives the target centre on each axis.
                var endXPos = startXPos + m_group.Size.X.Value * 0.5;
                var endYPos = startYPos + m_group.Size.Y.Value * 0.5;
                var endZPos = startZPos + m_group.Size.Z.Value * 0.5;

                // Each move is the difference between the target centre and the current centre.
                // For example, with the group centred at X 5 and 4 wide, a start of 1 m gives a
                // target centre of 3 and a move of -2. Every member then shifts by -2.
                var moveX = endXPos - m_group.Transform.Translation.X.Value;
                var moveY = endYPos - m_group.Transform.Translation.Y.Value;
                var moveZ = endZPos - m_group.Transform.Translation.Z.Value;

                List<IGeometryGroup> selectedObjs = m_group.GetAllItems();
                IRootDocumentComm rootContainer = this.Context.CurrentRootDocument;
                foreach (IGeometryGroup geoComp in selectedObjs)
                {
                    ICommBase obj = rootContainer.FindObject<ICommBase>(geoComp.DataPath.Value, this.Context);
                    if (obj is IGeometryComm)
                    {
                        IGeometryComm geo = (IGeometryComm)obj;
                        geo.Transform.Translation.X.Value += moveX;
                        geo.Transform.Translation.Y.Value += moveY;
                        geo.Transform.Translation.Z.Value += moveZ;
                    }
                }
                // After the members move, the group's bounds are rebuilt and repaired, and the
                // document is flagged as changed.
                m_group.UpdateGeometryProperties(Context);
                m_group.Repair(Context);
                rootContainer.DocumentHasChanged(Context);
            }
        }

        /// <summary>
        /// Turns a unit label into the enum. An unrecognised label, including null, falls back to
        /// metres.
        /// </summary>
        private LengthUnit getLengthUnitEnum(string unitString)
        {
            switch (unitString)
            {
                case "m":
                    return LengthUnit.M;
                case "cm":
                    return LengthUnit.CM;
                case "mm":
                    return LengthUnit.MM;
                case "ft":
                    return LengthUnit.FT;
                case "in":
                    return LengthUnit.IN;
                case "U":
                    return LengthUnit.U;
                default:
                    return LengthUnit.M;
            }
        }

        /// <summary>
        /// The inverse of getLengthUnitEnum. For every named unit the label survives a round trip.
        /// Any other value gives an empty string.
        /// </summary>
        private string getLengthUnitString(LengthUnit unit)
        {
            switch (unit)
            {
                case LengthUnit.M:
                    return "m";
                case LengthUnit.CM:
                    return "cm";
                case LengthUnit.MM:
                    return "mm";
                case LengthUnit.FT:
                    return "ft";
                case LengthUnit.IN:
                    return "in";
                case LengthUnit.U:
                    return "U";
                default:
                    return "";
            }
        }

        /// <summary>
        /// The previous unit must be saved before m_lengthUnit is overwritten, because the
        /// conversion below goes from the old unit to the new one.
        /// </summary>
        private void updateUnit(Dictionary<string, object> data)
        {
            if (data.ContainsKey("Unit") && data["Unit"] is string)
            {
                var unitStr = data["Unit"] as string;
                m_lastLengthUnit = m_lengthUnit;
                m_lengthUnit = getLengthUnitEnum(unitStr);
                updateValuesWithRespectToUnit();
            }
        }

        /// <summary>
        /// Needs m_startPosition, which populateData creates during Load. Each coordinate is
        /// rounded to four decimals before conversion, and the converted triplet is sent back to
        /// the view as "ReloadData".
        /// </summary>
        private void updateValuesWithRespectToUnit()
        {
            m_startPosition.X.Value = GetDisplayStringForUnits(Math.Round(Convert.ToDouble(m_startPosition.X.Value), 4), "Length", getLengthUnitString(m_lastLengthUnit), getLengthUnitString(m_lengthUnit));
            m_startPosition.Y.Value = GetDisplayStringForUnits(Math.Round(Convert.ToDouble(m_startPosition.Y.Value), 4), "Length", getLengthUnitString(m_lastLengthUnit), getLengthUnitString(m_lengthUnit));
            m_startPosition.Z.Value = GetDisplayStringForUnits(Math.Round(Convert.ToDouble(m_startPosition.Z.Value), 4), "Length", getLengthUnitString(m_lastLengthUnit), getLengthUnitString(m_lengthUnit));

            var args = this.CreateCommandEventArgs("ReloadData", new Dictionary<string, object>() { { "StartPosition", m_startPosition } });

            this.FireModelPropertyChanged(this, args);
        }

        /// <summary>
        /// Computes the group's minimum corner as centre minus half size on each axis, in metres.
        /// For example, a centre of 5 with a size of 4 gives a start of 3 m, which is then
        /// converted to the application's preferred length unit.
        /// </summary>
        private void populateData()
        {
            var startXPos = m_group.Transform.Translation.X.Value - (m_group.Size.X.Value * 0.5);
            var startYPos = m_group.Transform.Translation.Y.Value - (m_group.Size.Y.Value * 0.5);
            var startZPos = m_group.Transform.Translation.Z.Value - (m_group.Size.Z.Value * 0.5);

            var displayUnitStr = this.CoolSimApplication.GetPreferredUnitsForQuantity("Length", this.Context);
            // The dialog's unit starts as the preferred unit. A preferred label that
            // getLengthUnitEnum does not know becomes metres here, but the raw label is still used
            // for the conversions below.
            m_lengthUnit = getLengthUnitEnum(displayUnitStr);
            var xPos = GetDisplayStringForUnits(startXPos, "Length", getLengthUnitString(LengthUnit.M), displayUnitStr);
            var yPos = GetDisplayStringForUnits(startYPos, "Length", getLengthUnitString(LengthUnit.M), displayUnitStr);
            var zPos = GetDisplayStringForUnits(startZPos, "Length", getLengthUnitString(LengthUnit.M), displayUnitStr);

            m_startPosition = new TripletComm(xPos, yPos, zPos);
            // The name, start position and unit label shown by the dialog all come from the group
            // as it stands now.
            var values = new Dictionary<string, object>() { { "StartPosition", m_startPosition }, { "GroupName", m_group.Name }, { "Unit", getLengthUnitString(m_lengthUnit) } };
            var args = this.CreateCommandEventArgs("UpdateAndShowDialog", values);

            this.FireModelPropertyChanged(this, args);
        }

        /// <summary>
        /// Opens the details viewer only when "EditComponent" carries a string. That string is the
        /// label of a report row that the view sent back.
        /// </summary>
        private void editComponent(Dictionary<string, object> data)
        {
            if (data.ContainsKey("EditComponent") && data["EditComponent"] is string)
            {
                var compName = data["EditComponent"] as string;

                openComponentEditor(compName);
            }
        }

        /// <summary>
        /// Maps a report row label to the component type key the details viewer expects. A label
        /// that matches none of the constants passes through unchanged, so the exception below
        /// fires only when the label itself is null.
        /// </summary>
        private void openComponentEditor(string type)
        {
            if (type == m_strConstant.View_Edit_CRAC_Details)
            {
                type = "CRAC";
            }
            else if (type == m_strConstant.View_Edit_VelocityIO_Details)
            {
                type = "VelocityIO";
            }
            else if (type == m_strConstant.View_Edit_RACK_Details)
            {
                type = "RACK";
            }
            else if (type == m_strConstant.View_Edit_PDU_Details)
            {
                type = "PDU";
            }
            else if (type == m_strConstant.View_Edit_BAFFLE_Details)
            {
                type = "BAFFLE";
            }
            else if (type == m_strConstant.View_Edit_GRILL_Details)
            {
                type = "GRILL";
            }
            else if (type == m_strConstant.View_Edit_CABLE_Details)
            {
                type = "CABLE";
            }
            else if (type == m_strConstant.View_Edit_DIFFUSER_Details)
            {
                type = "DIFFUSER";
            }
            else if (type == m_strConstant.View_Edit_SupCooler_Details)
            {
                type = "SUPPLEMENTAL COOLER";
            }
            else if (type == m_strConstant.View_Edit_Tile_Details)
            {
                type = "TILE";
            }
            if (type == null)
            {
                throw new Exception("Component Type not Defined");
            }
            // The viewer reads both items from the shared context. Only "DetailsGroup" is removed
            // in the finally block; "ComponentType" stays in the context after the viewer closes.
            this.Context.AddDataItem("ComponentType", type);
            this.Context.AddDataItem("DetailsGroup", m_group);
            try
            {
                DataViewer _viewer = new DataViewer(this.Context);
                _viewer.Load();
                // The report is rebuilt only when the viewer closes with Ok, so cancelling keeps
                // the current counts.
                if (_viewer.getEndType() == EndType.Ok)
                {
                    this.loadModelData();
                }
            }
            finally
            {
                this.Context.RemoveDataItem("DetailsGroup");
            }
        }

        /// <summary>
        /// The order matters. The collections are cleared first, because Dictionary.Add would throw
        /// on keys left over from an earlier load. The count methods then fill m_propertyComm.
        /// getThermalFlowAssesmentInfo must come last, because it reads those counts to build the
        /// rows.
        /// </summary>
        private void loadModelData()
        {
            Dictionary<string, bool> selItemInfo = GetObjectsInGrop();
            reassignedData();
            getCracInfo();
            getVelocityIoInfo();
            getRackRowInfo();
            getPDUInfo();
            getBaffleInfo();
            getTileRowInfo();
            getGrillInfo();
            getThermalFlowAssesmentInfo();
            var values = new Dictionary<string, object>() { { "Data", m_propertiesList }, { "AllObject", selItemInfo } };

            var args = this.CreateCommandEventArgs("PopulateReport", values);

            this.FireModelPropertyChanged(this, args);
        }

        /// <summary>
        /// Empties both collections so the same instances can be filled again on every reload.
        /// </summary>
        private void reassignedData()
        {
            m_propertyComm.Clear();
            m_propertiesList.Clear();
        }

        /// <summary>
        /// Counts every PDU the document returns for the "PDU" type, not only the group's members.
        /// The count is stored only when it is above zero, so its row appears only when PDUs exist.
        /// </summary>
        private void getPDUInfo()
        {
            List<PDU> lstPdu = new List<PDU>();
            var container = (this.CoolSimDocument.GetCommChildrenByType("PDU", true) ?? throw new Exception("No PDU Container Found!!"));
            IEnumerable<ICommBase> enumPduContainer = container.Where(lPdu => lPdu.Type == "PDU");
            foreach (ICommBase item in enumPduContainer)
            {
                lstPdu.Add(item as PDU);
            }

            int numPDUs = 0;

            foreach (PDU pdu in lstPdu)
            {
                numPDUs++;
            }
            if (numPDUs > 0)
            {
                var count = new IntegerComm(numPDUs);
                count.Name = m_strConstant.Number_of_PDUs;
                m_propertyComm.Add(m_strConstant.Number_of_PDUs, count);
            }
        }

        private void getBaffleInfo()
        {
            // Counting uses the first container returned. If that entry is not a BaffleContainer,
            // the cast gives null and the loop below throws.
            var bafflesContainer = this.CoolSimDocument.GetCommChildrenByType("BaffleContainer", true) ?? throw new Exception("No Baffle Container Found!");

            BaffleContainer baffles = bafflesContainer[0] as BaffleContainer;


            int numBaffles = 0;
            foreach (Baffle b in baffles)
            {
                numBaffles++;
            }
            if (numBaffles > 0)
            {
                var count = new IntegerComm(numBaffles);
                count.Name = m_strConstant.Number_of_Baffles;
                m_propertyComm.Add(m_strConstant.Number_of_Baffles, count);
            }
        }

        /// <summary>
        /// Rows and tiles are counted across the document. Both counts are stored only when at
        /// least one tile exists. For example, rows holding 3 and 0 tiles store 2 rows and 3 tiles,
        /// while rows with no tiles store nothing.
        /// </summary>
        private void getTileRowInfo()
        {
            var tileRowsContainer = this.CoolSimDocument.GetCommChildrenByType("TileRowContainer", true) ?? throw new Exception("No TileRow Container found !!");

            TileRowContainer tileRows = tileRowsContainer[0] as TileRowContainer;
            int numTileRows = 0;
            int numTiles = 0;
            foreach (TileRow tileRow in tileRows)
            {
                numTileRows++;
                numTiles += tileRow.Tiles.Count;
            }
            if (numTiles > 0)
            {
                var rowCount = new IntegerComm(numTileRows);
                rowCount.Name = m_strConstant.Number_of_TILE_rows;
                var tileCount = new IntegerComm(numTiles);
                tileCount.Name = m_strConstant.Total_number_of_TILE;

                m_propertyComm.Add(m_strConstant.Number_of_TILE_rows, rowCount);
                m_propertyComm.Add(m_strConstant.Total_number_of_TILE, tileCount);
            }
        }

        /// <summary>
        /// Follows the same pattern as the tile rows: row and rack totals are stored together, and
        /// only when the total rack count is above zero.
        /// </summary>
        private void getRackRowInfo()
        {
            var rackRowsContainer = this.CoolSimDocument.GetCommChildrenByType("RackRowContainer", true) ?? throw new Exception("No RackRow Container Found!!");

            RackRowContainer rackRows = rackRowsContainer[0] as RackRowContainer;
            int numRackRows = 0;
            int numRacks = 0;
            foreach (RackRow rackRow in rackRows)
            {
                numRackRows++;
                numRacks += rackRow.Racks.Count;
            }
            if (numRacks > 0)
            {
                var rowCount = new IntegerComm(numRackRows);
                rowCount.Name = m_strConstant.Number_of_RACK_rows;
                var rackCount = new IntegerComm(numRacks);
                rackCount.Name = m_strConstant.Total_number_of_RACK;

                m_propertyComm.Add(m_strConstant.Number_of_RACK_rows, rowCount);
                m_propertyComm.Add(m_strConstant.Total_number_of_RACK, rackCount);
            }
        }

        /// <summary>
        /// Counts every VelocityIO in the first VelocityIOContainer the document returns, storing
        /// the count only when it is above zero.
        /// </summary>
        private void getVelocityIoInfo()
        {
            var velocityIOContainerContainer = this.CoolSimDocument.GetCommChildrenByType("VelocityIOContainer", true) ?? throw new Exception("No VelocityIO Container Found!!");

            VelocityIOContainer velocityIO = velocityIOContainerContainer[0] as VelocityIOContainer;
            int numVelocityIO = 0;
            foreach (VelocityIO _velocityIO in velocityIO)
            {
                numVelocityIO++;
            }
            if (numVelocityIO > 0)
            {
                var count = new IntegerComm(numVelocityIO);
                count.Name = m_strConstant.Number_of_VelocityIOs;
                m_propertyComm.Add(m_strConstant.Number_of_VelocityIOs, count);
            }
        }

        /// <summary>
        /// Each CRAC falls into one of three buckets by flow type, with Frontflow counted in the
        /// "up" bucket and every other non-Downflow type in the general one. Only the combined
        /// count is stored.
        /// </summary>
        private void getCracInfo()
        {
            var cracHolder = this.CoolSimDocument.GetCommChildrenByType("CracContainer", true) ?? throw new Exception("No CRAC Container Found");

            CracContainer cracs = cracHolder[0] as CracContainer;

            int numUpflowCracs = 0;
            int numFlowCracs = 0;
            int numDownflowCracs = 0;
            double totalUpFlowRate = 0;
            double totalFlowRate = 0;
            double totalDownFlowRate = 0;
            double totalCoolingCapacityUpFlow = 0;
            double totalCoolingCapacityFlow = 0;
            double totalCoolingCapacityDownFlow = 0;
            foreach (Crac crac in cracs)
            {

                switch (crac.Flow)
                {
                    case Crac.FlowType.Downflow:
                        numDownflowCracs++;
                        totalDownFlowRate += crac.FlowRate.Value;
                        totalCoolingCapacityDownFlow += crac.CoolingCapacity.Value;
                        break;
                    case Crac.FlowType.Frontflow:
                        numUpflowCracs++;
                        totalUpFlowRate += crac.FlowRate.Value;
                        totalCoolingCapacityUpFlow += crac.CoolingCapacity.Value;
                        break;
                    default:
                        numFlowCracs++;
                        totalFlowRate += crac.FlowRate.Value;
                        totalCoolingCapacityFlow += crac.CoolingCapacity.Value;
                        break;

                }
            }
            // Unlike the other counts, this total is added even when it is zero.
            // getThermalFlowAssesmentInfo then skips the CRAC row through its greater-than-zero
            // check.
            this.m_propertyComm.Add(m_strConstant.Total_number_of_CRAC_units, new Welvoro.Comm.Atoms.IntegerComm(numDownflowCracs + numUpflowCracs + numFlowCracs));

        }

        /// <summary>
        /// Counts every object of type "Grill" the document returns, using the same filtering and
        /// zero check as getPDUInfo.
        /// </summary>
        private void getGrillInfo()
        {
            var container = this.CoolSimDocument.GetCommChildrenByType("Grill", true);
            if (container == null)
            {
                throw new Exception("No Grill Container Found!!");
            }
            List<Grill> lstPdu = new List<Grill>();
            IEnumerable<ICommBase> enumPduContainer = container.Where(lPdu => lPdu.Type == "Grill");
            foreach (ICommBase item in enumPduContainer)
            {
                lstPdu.Add(item as Grill);
            }

            int numPDUs = 0;

            foreach (Grill pdu in lstPdu)
            {
                numPDUs++;
            }
            if (numPDUs > 0)
            {
                var count = new IntegerComm(numPDUs);
                count.Name = m_strConstant.Number_of_Grills;
                m_propertyComm.Add(m_strConstant.Number_of_Grills, count);
            }
        }
        /// <summary>
        /// Adds one "view/edit details" row for each component kind whose stored count is above
        /// zero. The row's name is the label that openComponentEditor later maps back to a type. A
        /// count key that was never stored adds no row.
        /// </summary>
        private void getThermalFlowAssesmentInfo()
        {
            IntegerComm comm;
            if (m_propertyComm.ContainsKey(m_strConstant.Total_number_of_CRAC_units))
            {
                comm = m_propertyComm[m_strConstant.Total_number_of_CRAC_units] as IntegerComm;
                if (comm != null && comm.Value > 0)
                {
                    // The row carries an empty string value. The view uses its Name as the label,
                    // and the VIEW_IN_DETAIL type marks it as a row that opens the details viewer.
                    StringComm detailsRow = new StringComm("");
                    detailsRow.Name = m_strConstant.View_Edit_CRAC_Details;

                    createAndStoreProperty(detailsRow, GroupEditorReportProperty.ValueType.VIEW_IN_DETAIL);
                }
            }

            if (m_propertyComm.ContainsKey(m_strConstant.Number_of_VelocityIOs))
            {
                comm = m_propertyComm[m_strConstant.Number_of_VelocityIOs] as IntegerComm;
                if (comm != null && comm.Value > 0)
                {
                    StringComm detailsRow = new StringComm("");
                    detailsRow.Name = m_strConstant.View_Edit_VelocityIO_Details;

                    createAndStoreProperty(detailsRow, GroupEditorReportProperty.ValueType.VIEW_IN_DETAIL);
                }
            }

            if (m_propertyComm.ContainsKey(m_strConstant.Number_of_Baffles))
            {
                comm = m_propertyComm[m_strConstant.Number_of_Baffles] as IntegerComm;
                if (comm != null && comm.Value > 0)
                {
                    StringComm detailsRow = new StringComm("");
                    detailsRow.Name = m_strConstant.View_Edit_BAFFLE_Details;

                    createAndStoreProperty(detailsRow, GroupEditorReportProperty.ValueType.VIEW_IN_DETAIL);
                }
            }
            if (m_propertyComm.ContainsKey(m_strConstant.Number_of_Grills))
            {
                comm = m_propertyComm[m_strConstant.Number_of_Grills] as IntegerComm;
                if (comm != null && comm.Value > 0)
                {
                    StringComm detailsRow = new StringComm("");
                    detailsRow.Name = m_strConstant.View_Edit_GRILL_Details;

                    createAndStoreProperty(detailsRow, GroupEditorReportProperty.ValueType.VIEW_IN_DETAIL);
                }
            }
            if (m_propertyComm.ContainsKey(m_strConstant.Number_of_Cables))
            {
                comm = m_propertyComm[m_strConstant.Number_of_Cables] as IntegerComm;
                if (comm != null && comm.Value > 0)
                {
                    StringComm detailsRow = new StringComm("");
                    detailsRow.Name = m_strConstant.View_Edit_CABLE_Details;

                    createAndStoreProperty(detailsRow, GroupEditorReportProperty.ValueType.VIEW_IN_DETAIL);
                }
            }

            // Tile details depend on the row count. That count is stored only when tiles exist, so
            // the row appears only for rows with at least one tile.
            if (m_propertyComm.ContainsKey(m_strConstant.Number_of_TILE_rows))
            {
                comm = m_propertyComm[m_strConstant.Number_of_TILE_rows] as IntegerComm;
                if (comm != null && comm.Value > 0)
                {
                    StringComm detailsRow = new StringComm("");
                    detailsRow.Name = m_strConstant.View_Edit_Tile_Details;

                    createAndStoreProperty(detailsRow, GroupEditorReportProperty.ValueType.VIEW_IN_DETAIL);
                }
            }
            if (m_propertyComm.ContainsKey(m_strConstant.Number_of_Diffusers))
            {
                comm = m_propertyComm[m_strConstant.Number_of_Diffusers] as IntegerComm;
                if (comm != null && comm.Value > 0)
                {
                    StringComm detailsRow = new StringComm("");
                    detailsRow.Name = m_strConstant.View_Edit_DIFFUSER_Details;

                    createAndStoreProperty(detailsRow, GroupEditorReportProperty.ValueType.VIEW_IN_DETAIL);
                }
            }
            if (m_propertyComm.ContainsKey(m_strConstant.Number_of_SupCooler))
            {
                comm = m_propertyComm[m_strConstant.Number_of_SupCooler] as IntegerComm;
                if (comm != null && comm.Value > 0)
                {
                    StringComm detailsRow = new StringComm("");
                    detailsRow.Name = m_strConstant.View_Edit_SupCooler_Details;

                    createAndStoreProperty(detailsRow, GroupEditorReportProperty.ValueType.VIEW_IN_DETAIL);
                }
            }

            // Rack details depend on the row count, which exists only when at least one rack is
            // present.
            if (m_propertyComm.ContainsKey(m_strConstant.Number_of_RACK_rows))
            {
                comm = m_propertyComm[m_strConstant.Number_of_RACK_rows] as IntegerComm;
                if (comm != null && comm.Value > 0)
                {
                    StringComm detailsRow = new StringComm("");
                    detailsRow.Name = m_strConstant.View_Edit_RACK_Details;

                    createAndStoreProperty(detailsRow, GroupEditorReportProperty.ValueType.VIEW_IN_DETAIL);
                }
            }
            if (m_propertyComm.ContainsKey(m_strConstant.Number_of_PDUs))
            {
                comm = m_propertyComm[m_strConstant.Number_of_PDUs] as IntegerComm;
                if (comm != null && comm.Value > 0)
                {
                    StringComm detailsRow = new StringComm("");
                    detailsRow.Name = m_strConstant.View_Edit_PDU_Details;

                    createAndStoreProperty(detailsRow, GroupEditorReportProperty.ValueType.VIEW_IN_DETAIL);
                }
            }
        }

        /// <summary>
        /// Wraps a named value as a report row, using its Name as the key. Rows keep the order in
        /// which they were added.
        /// </summary>
        private void createAndStoreProperty(ICommBase comm, GroupEditorReportProperty.ValueType value)
        {
            GroupEditorReportProperty __prop = new GroupEditorReportProperty()
            {
                Key = comm.Name,
                Type = value,
                Value = comm
            };
            this.m_propertiesList.Add(__prop);
        }
        /// <summary>
        /// The unit choices the dialog can switch between. getLengthUnitEnum and
        /// getLengthUnitString convert them to and from their labels.
        /// </summary>
        enum LengthUnit
        {
            /// <summary>
            /// meters.
            /// </summary>
            M = 0,

            /// <summary>
            /// centimeters.
            /// </summary>
            CM,

            /// <summary>
            /// millimeters.
            /// </summary>
            MM,

            /// <summary>
            /// feet.
            /// </summary>
            FT,

            /// <summary>
            /// inches.
            /// </summary>
            IN,

            /// <summary>
            /// Rack units.
            /// </summary>
            U
        }

        /// <summary>
        /// The unit that m_startPosition is currently shown in. populateData sets it from the
        /// application's preference, and updateUnit changes it.
        /// </summary>
        private LengthUnit m_lengthUnit;
        /// <summary>
        /// The unit in force before the last updateUnit, used as the source unit for the conversion
        /// in updateValuesWithRespectToUnit.
        /// </summary>
        private LengthUnit m_lastLengthUnit;
        /// <summary>
        /// The group being edited. Load sets it, and it is never null after Load returns.
        /// </summary>
        GeometryGroup m_group;
        /// <summary>
        /// The start corner in the dialog's current unit. The same instance is sent to the view and
        /// changed in place when the unit changes.
        /// </summary>
        TripletComm m_startPosition;
        /// <summary>
        /// Report counts keyed by their constant label, cleared and refilled on each loadModelData.
        /// </summary>
        readonly Dictionary<string, Welvoro.Comm.Base.ICommBase> m_propertyComm;
        /// <summary>
        /// The report rows sent to the view under "Data", rebuilt on each loadModelData.
        /// </summary>
        readonly List<GroupEditorReportProperty> m_propertiesList;
        private readonly GroupEditorReportConstant m_strConstant;
    }
}

/*
 * Models a row of racks as a geometry comm whose settings live as named child atoms: the
 * constructor registers them, and typed accessors read them back by the same string keys. The
 * sizing and placement methods treat the row as running along X when |RowDirection.X| is close to
 * 1 and along Z otherwise. They move racks in the Racks container so that neighbours stay edge to
 * edge. RefreshFromLegacy rebuilds the racks, cutouts, ducts and servers from an imported legacy
 * container, or turns a legacy block into a PDU. updateEngine snaps the row to nearby rows, and
 * repair clips it vertically into the room and re-centres its racks on the row's translation.
 * RefreshRackValue derives each rack's airflow from the row's heat settings.
 */
#region "Using directives"

using System;
using System.Collections.Generic;
using System.Linq;
using System.ComponentModel;
using System.Drawing;
using Welvoro.Comm;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Singletons;
using Welvoro.Graphics.Base;
using Welvoro.Graphics.Interfaces;
using Welvoro.RSFLib;
using Microsoft.VisualBasic;

#endregion

namespace Welvoro.CoolSim.Comms
{
    /// <summary>
    /// RefreshChildLocations moves the racks so their combined box is centred on the row's
    /// Transform.Translation. The width-setting methods shift that translation by half of each
    /// width change to keep the two in step.
    /// </summary>
    public class RackRow : GeometryComm
    {
        /// <summary>
        /// Root document captured once in the constructor; check_snapping searches it for the
        /// RackRowContainer whose rows are compared with this one.
        /// </summary>
        private CoolSimDoc doc;


        /// <summary>
        /// Static, so a single flag is shared by every RackRow rather than held per row.
        /// </summary>
        public static bool isRackRowHeightUpdated;
        /// <summary>
        /// Used by RotateRackRow: Clockwise turns by 90 degrees and Counterclockwise by 270 about
        /// the vertical axis; Flip, and any other value, falls to the 180-degree case.
        /// </summary>
        public enum RotateDirection
        {
            Clockwise,
            Counterclockwise,
            Flip
        }

        /// <summary>
        /// For % heat rejection
        /// </summary>
        [Category("RackRow")]
        [Description("For % heat rejection")]
    [Welvoro.Comm.Base.StatePropertyAttribute(Welvoro.Comm.Base.FieldTypes.Double)]
         public DoubleComm HeatRejectedByLiquid
        {
            get
            {
                // The key reads "Head rejected by liquid" and must match the string in the
                // constructor's Add call exactly. The atom holds a percentage limited to 0–100,
                // which RefreshRackValue subtracts from each rack's heat load.
                return (DoubleComm)this["Head rejected by liquid"];
            }
        }

        /// <summary>
        /// Flow type is held in a plain field rather than a child atom. The constructor sets it to
        /// FrontRear, and legacy import overwrites it with the flow type of the last rack read.
        /// </summary>
        protected RackFlowType m_flowType;

        /// <summary>
        /// Maker and model are plain fields too. The constructor sets the maker to "USERDEFINED"
        /// and leaves the model null. Both are the comparable properties and appear in the table
        /// field lists.
        /// </summary>
        protected string m_makerName;
        protected string m_modelName;

        /// <summary>
        /// The maker of this model.
        /// </summary>
        [Category("RackRow")]
        [Description("The maker of this model.")]
    [Welvoro.Comm.Base.StatePropertyAttribute(Welvoro.Comm.Base.FieldTypes.Text)]
         public virtual string MakerName
        {
            get
            {
                return m_makerName;
            }
            set
            {
                m_makerName = value;
            }
        }

        /// <summary>
        /// The model of this CRAC.
        /// </summary>
        [Category("RackRow")]
        [Description("The model of this CRAC.")]
    [Welvoro.Comm.Base.StatePropertyAttribute(Welvoro.Comm.Base.FieldTypes.Text)]
         public virtual string ModelName
        {
            get
            {
                return m_modelName;
            }
            set
            {
                m_modelName = value;
            }
        }

        /// <summary>
        /// The flow type.
        /// </summary>
        [Category("RackRow")]
        [Description("The flow type.")]
    [Welvoro.Comm.Base.StatePropertyAttribute(Welvoro.Comm.Base.FieldTypes.Text)]
         public virtual RackFlowType FlowType
        {
            get
            {
                return m_flowType;
            }
            set
            {
                m_flowType = value;
            }
        }

        #region Container Accessors
        /// <summary>
        /// Unit vector along which racks are laid out. The sizing methods test |X| against 1 with
        /// NumericUtilities.CompareIsClose; anything else, including a diagonal vector, is handled
        /// as a row along Z. The sign decides which way AddRack and ResetRackPositions extend the
        /// row.
        /// </summary>
        public NormalVectorComm RowDirection
        {
            get
            {
                return (NormalVectorComm)this["Row Direction"];
            }
        }

        /// <summary>
        /// Flow vector; the constructor sets +Z, perpendicular to the default row. flow_dir and
        /// rotateObject copy it into every rack, whereas SwapAlignment and ReverseFlowDirection
        /// change only this row-level value.
        /// </summary>
        public NormalVectorComm FlowDirection
        {
            get
            {
                return (NormalVectorComm)this["Flow Direction"];
            }
        }

        /// <summary>
        /// Raw integer form of the thermal specification. Legacy import reads rack heat load and
        /// expected rise when it is 0 and a set temperature rise when it is 1; other values skip
        /// both.
        /// </summary>
        public IntegerComm ThermalCondition
        {
            get
            {
                return (IntegerComm)this["Thermal Condition"];
            }
        }

        /// <summary>
        /// The RackThermalSpecification type.
        /// </summary>
        [Category("RackRow")]
        [Description("The RackThermalSpecification type.")]
    [Welvoro.Comm.Base.StatePropertyAttribute(Welvoro.Comm.Base.FieldTypes.Text)]
         public RackThermalSpecification ThermalSpecification
        {
            get
            {
                // Same atom as ThermalCondition, seen through an enum cast in both directions, so
                // writing either property changes the other. An integer with no matching enum
                // member still casts without error.
                return (RackThermalSpecification)((IntegerComm)this["Thermal Condition"]).Value;
            }
            set
            {
                ((IntegerComm)this["Thermal Condition"]).Value = (int)value;
            }
        }

        /// <summary>
        /// Container holding the Rack children in row order. Index 0 is the start of the row, and
        /// AddRack and RemoveRack work on either end.
        /// </summary>
        public RackContainer Racks
        {
            get
            {
                return (RackContainer)this["Racks"];
            }
        }

        /// <summary>
        /// Set to true by addDucts whenever a duct is added. When it is true, AddRack gives each
        /// new rack a duct and repair trims duct heights to the room.
        /// </summary>
        public BoolComm VerticalExhaustDuct
        {
            get
            {
                return (BoolComm)this["Vertical Exhaust Duct"];
            }
        }
        public BoolComm ForceRenamingOrder
        {
            get
            {
                return (BoolComm)this["Force Renaming Order"];
            }
        }

        /// <summary>
        /// Duct length used by AddRack; when it is 0, AddRack replaces it with the Y of the new
        /// rack's top face before adding the duct.
        /// </summary>
        public DoubleComm VerticalExhaustDuctHeight
        {
            get
            {
                return (DoubleComm)this["Vertical Exhaust Duct Height"];
            }
        }

        /// <summary>
        /// When true, RefreshRackValue leaves each rack's own heat load, rise and flow rate alone
        /// instead of copying the row values over them.
        /// </summary>
        public BoolComm IndividualRackSpecification
        {
            get
            {
                return (BoolComm)this["Individual Rack Specification"];
            }
        }

        public BoolComm CableCutoutsIndividualRackSpecification
        {
            get
            {
                return (BoolComm)this["Cable Cutouts Individual Rack Specification"];
            }
        }

        /// <summary>
        /// Written by RefreshRackValue with the flow rate computed for the last rack (0 for an
        /// empty row), and by legacy import with the first rack's flow rate.
        /// </summary>
        public DoubleComm FlowRatePerRack
        {
            get
            {
                return (DoubleComm)this["Flow Rate Per Rack"];
            }
        }

        /// <summary>
        /// Row-wide heat load, default 4000 with a lower bound of 1; RefreshRackValue copies it
        /// into each rack unless individual specification is on.
        /// </summary>
        public DoubleComm HeatLoad
        {
            get
            {
                return (DoubleComm)this["Heat Load"];
            }
        }

        public DoubleComm TempRise
        {
            get
            {
                return (DoubleComm)this["Temperature Rise"];
            }
        }

        public DoubleComm TempRiseExpected
        {
            get
            {
                return (DoubleComm)this["Temperature Rise Expected"];
            }
        }

        public virtual ColorComm DefaultDuctColor
        {
            get
            {
                return (ColorComm)this["Default Duct Color"];
            }
        }

        public virtual DoubleComm DefaultRackWidth
        {
            get
            {
                return (DoubleComm)this["Default Rack Width"];
            }
        }

        /// <summary>
        /// The setter replaces the atom stored under the key with the given IntegerComm object
        /// instead of changing the existing atom's value. ToString prints this atom.
        /// </summary>
        public virtual IntegerComm DefaultRackCount
        {
            get
            {
                return (IntegerComm)this["Default Rack Count"];
            }
            set
            {
                this["Default Rack Count"] = value;
            }
        }

        /// <summary>
        /// For Space creation
        /// </summary>
        [Category("RackRow")]
        [Description("For Space creation")]
    [Welvoro.Comm.Base.StatePropertyAttribute(Welvoro.Comm.Base.FieldTypes.Double)]
         public DoubleComm RackSpace
        {
            // Spacing value in the "LengthRackSpacing" quantity, bounded below at 0 and defaulting
            // to 0.
            get
            {
                return (DoubleComm)this["Space For Rack"];
            }
        }

        #endregion

        #region Constructors

        /// <summary>
        /// Registers every child atom before any accessor reads it. The accessors cast whatever is
        /// stored under their key, so the Add calls must come before the direction and flow values
        /// are set below.
        /// </summary>
        public RackRow()
        {
            // Cached for check_snapping. The cast requires the current root document at
            // construction time to be a CoolSimDoc, otherwise it throws InvalidCastException.
            doc = (CoolSimDoc)this.CurrentContext.CurrentRootDocument;
            // create atoms
            this.Add("Row Direction", new NormalVectorComm());
            this.Add("Flow Direction", new NormalVectorComm());
            this.Add("Thermal Condition", new IntegerComm());
            this.Add("Racks", new RackContainer());
            this.MakerName = "USERDEFINED";
            this.Add("Vertical Exhaust Duct Height", new DoubleComm() { Quantity = "Length" });
            this.Add("Vertical Exhaust Duct", new BoolComm() { Value = false });
            this.Add("Force Renaming Order", new BoolComm() { Value = true});
            this.Add("Individual Rack Specification", new BoolComm() { Value = false });
            this.Add("Cable Cutouts Individual Rack Specification", new BoolComm() { Value = false });
            this.Add("Flow Rate Per Rack", new DoubleComm { Quantity = "VolumeFlowRate" });
            // 4000 in the "Power" quantity with a minimum of 1, so a zero heat load falls below
            // the allowed range.
            this.Add("Heat Load", new DoubleComm(4000) { RangeMin = 1, Quantity = "Power"});
            this.Add("Space For Rack", new DoubleComm { RangeMin = 0 ,Default = 0, Quantity = "LengthRackSpacing" });
            // Percentage of heat rejected by liquid, 0 to 100, with no quantity set.
            this.Add("Head rejected by liquid", new DoubleComm(0) {RangeMin = 0, RangeMax = 100 });
            // Both temperature rises start at 11.11 in the "RelativeTemperature" quantity, have a
            // fixed lower bound of 0 and have ResetIfOutOfRange enabled.
            this.Add("Temperature Rise", new DoubleComm(11.11) { Quantity = "RelativeTemperature", Default = 11.11, RangeMin = 0, RangeMinIsFixed = true, IsDefaultSet = true, ResetIfOutOfRange = true});
            this.Add("Temperature Rise Expected", new DoubleComm(11.11) { Quantity = "RelativeTemperature", Default = 11.11, RangeMin = 0, RangeMinIsFixed = true, IsDefaultSet = true, ResetIfOutOfRange = true });
            // Duct colour taken from the shared colour table; addDucts copies its four components
            // into each duct it builds.
            ColorComm ductColor = new ColorComm(CoolSimColors.Instance["Duct"]);
            this.Add("Default Duct Color", ductColor);

            // Placement
            // Make sure that the row is facing the right direction
            RowDirection.X.Value = 1;
            RowDirection.Y.Value = 0;
            RowDirection.Z.Value = 0;

            // Default orientation: racks run along +X and flow goes along +Z, perpendicular to the
            // row.
            FlowType = RackFlowType.FrontRear;
            FlowDirection.X.Value = 0;
            FlowDirection.Y.Value = 0;
            FlowDirection.Z.Value = 1;

            // Row colour is all zero, alpha included.
            Color.R.Value = 0;
            Color.G.Value = 0;
            Color.B.Value = 0;
            Color.A.Value = 0;

            // Selecting the row also selects its child geometry.
            this.m_selectChildrenOnSelect = true;

            this.m_isGeometryCachingEnabled = true;

            // The default rack width is 0.015 in the "Length" quantity and the default count is 5.
            // repair later sets the container's own Racks.DefaultRackCount from the actual number
            // of racks.
            this.Add("Default Rack Width", new DoubleComm(0.015, "Length"));             
            this.Add("Default Rack Count", new IntegerComm(5));
            // Top-arrow display settings are stored only as keyed atoms; this class has no typed
            // accessors for them.
            this.Add("Top Arrow Radius", new DoubleComm(0.015, "Length"));
            this.Add("Top Arrow Tip Radius", new DoubleComm(0.06, "Length"));
            this.Add("Top Arrow Length", new DoubleComm(0.7, "Length"));
            this.Add("Top Arrow Tip Tail Ratio", new DoubleComm(0.55));
            // Arrow colours are copied component by component into new ColorComm objects, so the
            // row's arrow colours are separate objects from the entries in CoolSimColors.
            ColorComm arrowColor = CoolSimColors.Instance["Rack Arrow"];
            this.Add("Top Arrow Color", new ColorComm(arrowColor.R.Value, arrowColor.G.Value, arrowColor.B.Value, arrowColor.A.Value));
            arrowColor = CoolSimColors.Instance["Rack Arrow First"];
            this.Add("Top Arrow Color First", new ColorComm(arrowColor.R.Value, arrowColor.G.Value, arrowColor.B.Value, arrowColor.A.Value));
            this.Add("Top Arrow Restrain Length", new BoolComm(true));

            this.doSnap = true;
        }
        #endregion

        #region Public Functions

        /// <summary>
        /// Sets each rack's width along the row axis from widths[i] and moves the racks so they
        /// stay edge to edge. widths is indexed by rack position and needs at least Racks.Count
        /// entries, or the List indexer throws. An empty row returns at once.
        /// </summary>
        [LaunchableMethod("RackRowSize")]
        public virtual void SetRackWidths(List<double> widths, List<string> preferredUnits, ICommContext context)
        {
            if (this.Racks.Count <= 0)
            {
                return;
            }

            // True when the row runs along ±X within CompareIsClose tolerance; every other
            // direction takes the Z branches, where the width is written to Size.Z.
            bool RowHorizontalXDirection = NumericUtilities.CompareIsClose(Math.Abs(RowDirection.X.Value), 1);

            double totalHorizontalChange = 0;
            double totalDepthChange = 0;
            // Each rack moves by half its own change plus the total change of the racks before it.
            // Example: two 1 m racks centred at 0.5 and 1.5 are set to 2 m each. Rack 0 moves +0.5
            // to 1.0 (spanning 0–2) and the total becomes 1. Rack 1 moves 0.5 + 1 to 3.0 (spanning
            // 2–4).
            for (int i = 0; i < Racks.Count; i++)
            {
                Rack rack = Racks[i] as Rack;
                double currentWidth = rack.Size.X.Value;
                double currentHeight = rack.Size.Y.Value;
                double currentDepth = rack.Size.Z.Value;

                // Update Rack Width Size
                if (RowHorizontalXDirection)
                {
                    rack.Size.X.Value = widths[i];
                }
                else
                {
                    rack.Size.Z.Value = widths[i];
                }

                // Changes are measured after the assignment, so a rack whose width is unchanged
                // contributes 0 and moves only by the offsets from earlier racks.
                double widthChange = rack.Size.X.Value - currentWidth;
                double heightChange = rack.Size.Y.Value - currentHeight;
                double depthChange = rack.Size.Z.Value - currentDepth;

                // Update Rack Position
                if (RowHorizontalXDirection)
                {
                    (Racks[i] as Rack).Transform.Translation.X.Value += ((widthChange * 0.5) + totalHorizontalChange);
                    totalHorizontalChange += widthChange;
                    // The row centre moves by half of every change, so it ends half the total
                    // growth further along. In the example above it moves +1, from 1 to 2, the
                    // middle of 0–4.
                    this.Transform.Translation.X.Value += (widthChange * 0.5);
                }
                else
                {
                    (Racks[i] as Rack).Transform.Translation.Z.Value += ((depthChange * 0.5) + totalDepthChange);
                    totalDepthChange += depthChange;
                    this.Transform.Translation.Z.Value += (depthChange * 0.5);
                }
            }
        }

        /// <summary>
        /// Changes one rack's width along the row axis and pushes every later rack by the full
        /// change, leaving earlier racks and the row's own Transform and Size untouched. An index
        /// outside 0..Count-1 does nothing.
        /// </summary>
        [LaunchableMethod("RackRowSize")]
        public virtual void SetIndividualRackWidth(int index, double width, string preferredUnits, ICommContext context)
        {
            if (index < 0 || index >= this.Racks.Count)
            {
                return;
            }

            CBPair<CBTriple<double>, CBTriple<string>> startEdge = GetRackRowStartEdge(context);
            Rack rack = (Rack)this.Racks[index];
            bool RowHorizontalXDirection = NumericUtilities.CompareIsClose(Math.Abs(RowDirection.X.Value), 1);
            double oldSizeX = rack.Size.X.Value;
            double oldSizeZ = rack.Size.Z.Value;

            if (RowHorizontalXDirection)
            {
                rack.Size.X.Value = width;
            }
            else
            {
                rack.Size.Z.Value = width;
            }

            double sizeX = rack.Size.X.Value;
            double sizeY = rack.Size.Y.Value;
            double sizeZ = rack.Size.Z.Value;

            double widthChange = 0;
            double depthChange = 0;

            bool rowHorizontalXDirection = NumericUtilities.CompareIsClose(Math.Abs(RowDirection.X.Value), 1);

            if (rowHorizontalXDirection)
            {
                // The loop below moves this rack and those after it by the full change. This rack
                // is first pulled back by half, so its start edge stays fixed.
                widthChange = sizeX - oldSizeX;
                rack.Transform.Translation.X.Value -= widthChange * 0.5;
            }
            else
            {
                depthChange = sizeZ - oldSizeZ;
                rack.Transform.Translation.Z.Value -= depthChange * 0.5;
            }

            // Starts at index, so this rack also gets the full change after the half pull-back
            // above, a net half shift. Example: a 1 m rack centred at 2.5 widened to 1.5 ends at
            // 2.5 - 0.25 + 0.5 = 2.75, spanning 2–3.5. The next rack moves from 3.5 to 4.0.
            for (int i = index; i < this.Racks.Count; i++)
            {
                if (rowHorizontalXDirection)
                {
                    (Racks[i] as Rack).Transform.Translation.X.Value += widthChange;
                }
                else
                {
                    (Racks[i] as Rack).Transform.Translation.Z.Value += depthChange;
                }
            }
        }

        /// <summary>
        /// Returns the corner of rack 0 with the smallest X, Y and Z, except that along the row
        /// axis the coordinate is the edge facing against RowDirection. It also returns the unit
        /// strings of rack 0's translation. An empty row yields (0, 0, 0) with empty unit strings.
        /// </summary>
        [LaunchableMethod("RackRowSize")]
        public virtual CBPair<CBTriple<double>, CBTriple<string>> GetRackRowStartEdge(ICommContext context)
        {
            if (Racks.Count > 0)
            {
                Rack rack = (Rack)Racks[0];
                CBTriple<double> startEdge = new CBTriple<double>(rack.Transform.Translation.X.Value - (rack.Size.X.Value * 0.5),
                                                                  rack.Transform.Translation.Y.Value - (rack.Size.Y.Value * 0.5),
                                                                  rack.Transform.Translation.Z.Value - (rack.Size.Z.Value * 0.5));
                CBTriple<string> preferredUnits = new CBTriple<string>(rack.Transform.Translation.X.PreferredUnits,
                                                                       rack.Transform.Translation.Y.PreferredUnits,
                                                                       rack.Transform.Translation.Z.PreferredUnits);

                bool rowHorizontalXDirection = NumericUtilities.CompareIsClose(Math.Abs(RowDirection.X.Value), 1);

                // With RowDirection.X = -1 the start is the high side: a rack centred at 5 with
                // width 2 gives 5 + 1 = 6. With +1 it gives 4, the same as the minimum computed
                // above.
                if (rowHorizontalXDirection)
                {
                    startEdge.First = RowDirection.X.Value * -0.5 * rack.Size.X.Value + (rack.Transform.Translation.X.Value);
                }
                else
                {
                    startEdge.Third = RowDirection.Z.Value * -0.5 * rack.Size.Z.Value + (rack.Transform.Translation.Z.Value);
                }

                return new CBPair<CBTriple<double>, CBTriple<string>>(startEdge, preferredUnits);
            }

            return new CBPair<CBTriple<double>, CBTriple<string>>(new CBTriple<double>(0, 0, 0), new CBTriple<string>("", "", ""));
        }

        /// <summary>
        /// Returns each rack's translation and its unit strings in container order; an empty row
        /// gives an empty list. The doubles are copied into new triples, so changing them does not
        /// move the racks.
        /// </summary>
        [LaunchableMethod("GetRackRowStartEdge")]
        public virtual List<CBPair<CBTriple<double>, CBTriple<string>>> GetRackCenters(ICommContext context)
        {
            List<CBPair<CBTriple<double>, CBTriple<string>>> rackCenters = new List<CBPair<CBTriple<double>, CBTriple<string>>>();

            foreach (Rack rack in this.Racks)
            {
                CBTriple<double> rackCenter = new CBTriple<double>(rack.Transform.Translation.X.Value, rack.Transform.Translation.Y.Value, rack.Transform.Translation.Z.Value);
                CBTriple<string> preferredUnits = new CBTriple<string>(rack.Transform.Translation.X.PreferredUnits, rack.Transform.Translation.Y.PreferredUnits, rack.Transform.Translation.Z.PreferredUnits);

                rackCenters.Add(new CBPair<CBTriple<double>, CBTriple<string>>(rackCenter, preferredUnits));
            }

            return rackCenters;
        }

        /// <summary>
        /// Sets all three dimensions and their units for one rack, then keeps the row contiguous:
        /// the rack moves by half its width (or depth) change and every later rack by the full
        /// change. Its Y translation is left as it was, so a height change spreads equally above
        /// and below the old centre.
        /// </summary>
        [LaunchableMethod("RackRowSize")]
        public virtual void SetIndividualRackSize(int index, CBTriple<double> size, CBTriple<string> preferredUnits, ICommContext context)
        {
            if (index < 0 || index >= this.Racks.Count)
            {
                return;
            }

            Rack rack = (Rack)this.Racks[index];

            double oldSizeX = rack.Size.X.Value;
            double oldSizeY = rack.Size.Y.Value;
            double oldSizeZ = rack.Size.Z.Value;

            rack.Size.X.Value = size.First;
            rack.Size.Y.Value = size.Second;
            rack.Size.Z.Value = size.Third;
            rack.Size.X.PreferredUnits = preferredUnits.First;
            rack.Size.Y.PreferredUnits = preferredUnits.Second;
            rack.Size.Z.PreferredUnits = preferredUnits.Third;

            double sizeX = rack.Size.X.Value;
            double sizeY = rack.Size.Y.Value;
            double sizeZ = rack.Size.Z.Value;

            double widthChange = sizeX - oldSizeX;
            double heightChange = sizeY - oldSizeY;
            double depthChange = sizeZ - oldSizeZ;

            bool RowHorizontalXDirection = NumericUtilities.CompareIsClose(Math.Abs(RowDirection.X.Value), 1);

            if (RowHorizontalXDirection)
            {
                rack.Transform.Translation.X.Value += widthChange * 0.5;
            }
            else
            {
                rack.Transform.Translation.Z.Value += depthChange * 0.5;
            }

            // Example along +X: a 1 m rack at 0.5 resized to 2 m moves to 1.0 (spanning 0–2), and
            // the next rack moves from 1.5 to 2.5.
            for (int i = index + 1; i < this.Racks.Count; i++)
            {
                if (RowHorizontalXDirection)
                {
                    (Racks[i] as Rack).Transform.Translation.X.Value += widthChange;
                }
                else
                {
                    (Racks[i] as Rack).Transform.Translation.Z.Value += depthChange;
                }
            }
        }

        /// <summary>
        /// Applies one size to every rack, resizes each rack's servers to the new X and Z, and
        /// repositions the racks with the same running offset as SetRackWidths. Racks also move up
        /// by half any height change, so their bases stay at the same Y.
        /// </summary>
        [LaunchableMethod("RackRowSize")]
        public virtual void SetAllRackSizes(CBTriple<double> size, CBTriple<string> preferredUnits, ICommContext context)
        {
            if (this.Racks.Count <= 0)
            {
                return;
            }

            bool RowHorizontalXDirection = NumericUtilities.CompareIsClose(Math.Abs(RowDirection.X.Value), 1);

            double totalHorizontalChange = 0;
            double totalDepthChange = 0;
            for (int i = 0; i < Racks.Count; i++)
            {
                Rack rack = Racks[i] as Rack;
                
                double currentWidth = rack.Size.X.Value;
                double currentHeight = rack.Size.Y.Value;
                double currentDepth = rack.Size.Z.Value;

                // Update Rack Width Size
                rack.Size.X.Value = size.First;
                rack.Size.Y.Value = size.Second;
                rack.Size.Z.Value = size.Third;
                rack.Size.X.PreferredUnits = preferredUnits.First;
                rack.Size.Y.PreferredUnits = preferredUnits.Second;
                rack.Size.Z.PreferredUnits = preferredUnits.Third;

                //update servers of rack
                if (rack.Servers.Count > 0)
                {
                    // Servers take the rack's X and Z extents only; their heights and vertical
                    // positions are kept.
                    foreach (ICommBase item in rack.Servers)
                    {
                        // Each entry is cast to ServerBase and then GeometryComm, so anything else
                        // in Servers raises InvalidCastException.
                        GeometryComm serverItem = (GeometryComm)(ServerBase)item;
                        serverItem.Size.X.Value = rack.Size.X.Value;
                        serverItem.Size.Z.Value = rack.Size.Z.Value;
                    }
                }
                                
                // Along an X row only the width change moves racks, and along a Z row only the
                // depth change. The height change is applied after the position update, and only
                // when it is non-zero.
                double widthChange = rack.Size.X.Value - currentWidth;
                double heightChange = rack.Size.Y.Value - currentHeight;
                double depthChange = rack.Size.Z.Value - currentDepth;

                // Update Rack Position
                if (RowHorizontalXDirection)
                {
                    (Racks[i] as Rack).Transform.Translation.X.Value += ((widthChange * 0.5) + totalHorizontalChange);
                    totalHorizontalChange += widthChange;
                    this.Transform.Translation.X.Value += (widthChange * 0.5);
                }
                else
                {
                    (Racks[i] as Rack).Transform.Translation.Z.Value += ((depthChange * 0.5) + totalDepthChange);
                    totalDepthChange += depthChange;
                    this.Transform.Translation.Z.Value += (depthChange * 0.5);
                }

                // Update Rack Height
                if (heightChange != 0)
                    (Racks[i] as Rack).Transform.Translation.Y.Value += (heightChange * 0.5);
            }
        }

        /// <summary>
        /// Single-width form of SetRackWidths: every rack gets the same width along the row axis
        /// and is shifted by half its change plus the earlier racks' total. The row centre moves by
        /// half the total. An empty row does nothing.
        /// </summary>
        [LaunchableMethod("RackRowSize")]
        public virtual void SetAllRackWidths(double width, string preferredUnits, ICommContext context)
        {
            if (this.Racks.Count <= 0)
            {
                return;
            }

            bool RowHorizontalXDirection = NumericUtilities.CompareIsClose(Math.Abs(RowDirection.X.Value), 1);

            double totalHorizontalChange = 0;
            double totalDepthChange = 0;
            for (int i = 0; i < Racks.Count; i++)
            {
                Rack rack = Racks[i] as Rack;
                double currentWidth = rack.Size.X.Value;
                double currentDepth = rack.Size.Z.Value;

                // Update Rack Width Size
                if (RowHorizontalXDirection)
                {
                    rack.Size.X.Value = width;
                }
                else
                {
                    rack.Size.Z.Value = width;
                }

                double widthChange = rack.Size.X.Value - currentWidth;
                double depthChange = rack.Size.Z.Value - currentDepth;

                // Update Rack Position
                if (RowHorizontalXDirection)
                {
                    (Racks[i] as Rack).Transform.Translation.X.Value += ((widthChange * 0.5) + totalHorizontalChange);
                    totalHorizontalChange += widthChange;
                    this.Transform.Translation.X.Value += (widthChange * 0.5);
                }
                else
                {
                    (Racks[i] as Rack).Transform.Translation.Z.Value += ((depthChange * 0.5) + totalDepthChange);
                    totalDepthChange += depthChange;
                    this.Transform.Translation.Z.Value += (depthChange * 0.5);
                }
            }
        }

        /// <summary>
        /// Places the racks edge to edge from startEdge in container order, stepping in the sign of
        /// RowDirection, and stamps the given units on every translation component. Racks are not
        /// resized.
        /// </summary>
        [LaunchableMethod("RackRowSize")]
        public virtual void ResetRackPositions(CBTriple<double> startEdge, CBTriple<string> preferredUnits, ICommContext context)
        {
            if (this.Racks.Count <= 0)
            {
                return;
            }

            // A new triple is advanced through the loop, so the caller's startEdge is not changed.
            CBTriple<double> runningCenter = new CBTriple<double>(startEdge.First, startEdge.Second, startEdge.Third);
            foreach (Rack rack in this.Racks)
            {
                double xOffset = this.RowDirection.X.Value * rack.Size.X.Value * 0.5;
                double zOffset = this.RowDirection.Z.Value * rack.Size.Z.Value * 0.5;

                // Off-axis coordinates put the rack's low face on startEdge, so the base sits at
                // startEdge.Second and the side face at startEdge.First or Third.
                double rackX = startEdge.First + (rack.Size.X.Value * 0.5);
                double rackY = startEdge.Second + (rack.Size.Y.Value * 0.5);
                double rackZ = startEdge.Third + (rack.Size.Z.Value * 0.5);

                // Update Rack Position
                if (NumericUtilities.CompareIsClose(Math.Abs(this.RowDirection.X.Value), 1))
                {
                    // Signed offsets walk the row in RowDirection. Example with start 0 and widths
                    // 1 and 2: RowDirection +1 gives centres 0.5 and 2.0, with the running edge
                    // going 0, 1, 3. RowDirection -1 gives -0.5 and -2.0.
                    rackX = runningCenter.First + xOffset;
                    runningCenter.First += xOffset * 2;
                }
                else
                {
                    rackZ = runningCenter.Third + zOffset;
                    runningCenter.Third += zOffset * 2;
                }

                rack.Transform.Translation.X.Value = rackX;
                rack.Transform.Translation.Y.Value = rackY;
                rack.Transform.Translation.Z.Value = rackZ;
                rack.Transform.Translation.X.PreferredUnits = preferredUnits.First;
                rack.Transform.Translation.Y.PreferredUnits = preferredUnits.Second;
                rack.Transform.Translation.Z.PreferredUnits = preferredUnits.Third;
            }
        }

        /// <summary>
        /// Returns each rack's extent along the row axis, scaled by the absolute direction
        /// component, with that size's units. For an X row the factor is within tolerance of 1. For
        /// any other direction it is |RowDirection.Z|, so a direction off both axes scales the
        /// reported values down.
        /// </summary>
        [LaunchableMethod("RackRowSize")]
        public virtual List<CBPair<double, string>> GetRackWidths(ICommContext context)
        {
            List<CBPair<double, string>> widths = new List<CBPair<double, string>>();
            List<CBTriple<double>> edges = new List<CBTriple<double>>();
            foreach (Rack rack in Racks)
            {
                if (NumericUtilities.CompareIsClose(Math.Abs(RowDirection.X.Value), 1))
                {
                    widths.Add(new CBPair<double, string>(Math.Abs(RowDirection.X.Value) * rack.Size.X.Value, rack.Size.X.PreferredUnits));
                }
                else
                {
                    widths.Add(new CBPair<double, string>(Math.Abs(RowDirection.Z.Value) * rack.Size.Z.Value, rack.Size.Z.PreferredUnits));
                }
            }

            return widths;
        }
        #endregion

        #region Backwards Compatibility

        /// <summary>
        /// Rebuilds this object from Legacy. If the legacy data has a "Rack Existence Flag" it is
        /// read as a rack row. Otherwise it is read as a block and becomes a PDU in the document's
        /// PDU container, while this row is made inactive and hidden.
        /// </summary>
        [LaunchableMethod("Geometry")]
        public override void RefreshFromLegacy(ICommContext context)
        {
            // Clear the existing racks
            Racks.ClearAll();
            // Racks and the child-geometry list are emptied before anything is read, so every
            // rack, cutout, duct and server comes only from legacy data.
            m_childGeometries.Clear();

            if (this.Legacy["Rack Existence Flag"] != null)
            {
                // get the data from the legacy objects
                if (!IsArchivalItem)
                {
                    // Archival items skip this block. Otherwise an inactive or unnamed legacy row
                    // removes itself from its parent and detaches from its geometry parent. It is
                    // recycled only when the application runs in debug mode, and returns before
                    // any rack is built.
                    IsGeometryActive = ((BoolComm)this.Legacy["Rack Existence Flag"]).Value;
                    IsGeometryVisible = ((BoolComm)this.Legacy["Rack Visibility Flag"]).Value;
                    string name = ((StringComm)this.Legacy["Rack Name"]).Value;
                    if (!IsGeometryActive || string.IsNullOrEmpty(name))
                    {
                        RemoveFromParent();
                        if (!string.IsNullOrEmpty(this.GeometryParent))
                        {
                            this.GetGeometryParent(context).RemoveChildGeometry(GUID);
                            this.GeometryParent = "";
                        }
                        if (context.CurrentApplication.IsRunningInDebugMode(context))
                        {
                            context.CurrentApplication.GetRecycleLibrary().RecycleObject(this, context);
                        }

                        return;
                    }
                    else {
                        // The name is non-empty here. If the parent already holds that name, the
                        // next available one is used; otherwise it is kept.
                        this.Name = string.IsNullOrEmpty(name) ? Parent.GetNextAvailableName(this.getCommonName()) : Parent.Contains(name) ? Parent.GetNextAvailableName(name) : name;
                    }
                }

                // Parse the legacy data into our data
                bool individualHeatLoad = ((BoolComm)this.Legacy["Rack Individual  Heat Load Flag"]).Value; ;
                // The individual flag chooses the data entry per rack: when false every rack reads
                // "Data", and when true rack i reads "Data i" (rack 0 still reads "Data").
                IndividualRackSpecification.Value = individualHeatLoad;
                int direction = ((IntegerComm)this.Legacy["Rack Flow Direction"]).Value;
                Vec3<double> flowDir = new Vec3<double>();
                // Alignment 0 puts the row along +X with flow along ±Z, and alignment 1 along +Z
                // with flow along ±X. Flow direction 0 gives the positive sign and any other value
                // the negative. Any other alignment throws NotImplementedException after Racks has
                // already been cleared.
                switch (((IntegerComm)this.Legacy["Rack Row Alignment Direction"]).Value)
                {
                    case 0:  // Horizontal
                        RowDirection.X.Value = 1;
                        RowDirection.Y.Value = 0;
                        RowDirection.Z.Value = 0;
                        if (direction == 0)  // Front To Rear
                        {
                            flowDir.Set(0, 0, 1);
                        }
                        else
                        {
                            flowDir.Set(0, 0, -1);
                        }

                        break;
                    case 1:  // Vertical
                        RowDirection.X.Value = 0;
                        RowDirection.Y.Value = 0;
                        RowDirection.Z.Value = 1;
                        if (direction == 0)  // Front To Rear
                        {

                            flowDir.Set(1, 0, 0);
                        }
                        else
                        {
                            flowDir.Set(-1, 0, 0);
                        }

                        break;
                    default:
                        throw new NotImplementedException();                        
                }

                FlowDirection.X.Value = flowDir.X;
                FlowDirection.Y.Value = flowDir.Y;
                FlowDirection.Z.Value = flowDir.Z;


                // Read before the rack loop because it decides which data fields each rack
                // imports.
                ThermalCondition.Value = ((IntegerComm)this.Legacy["Rack Thermal Condition"]).Value;

                // Get the module
                IContainerComm module = (IContainerComm)this.Legacy["RackBuilderRack Object Module"];
                // module may be null; then no servers are imported, and each rack's values come
                // only from the row data below.
                int rowcount = ((IntegerComm)this.Legacy["Number of Racks in Row"]).Value;

                // used is true only during the first pass, so the row-level flow rate, heat load
                // and temperature atoms take the first rack's values.
                bool used = true;
                for (int i = 0; i < rowcount; i++)
                {
                    // Every rack uses the same legacy length, height and width and the same start;
                    // addRack offsets rack i by i sizes along the row.
                    Rack rack = addRack(i,
                                        ((DoubleComm)this.Legacy["Rack Length"]).Value,
                                        ((DoubleComm)this.Legacy["Rack Height"]).Value,
                                        ((DoubleComm)this.Legacy["Rack Width"]).Value,
                                        ((DoubleComm)this.Legacy["Rack Start X"]).Value,
                                        ((DoubleComm)this.Legacy["Rack Start Z"]).Value,
                                        flowDir.X,
                                        flowDir.Y,
                                        flowDir.Z,
                                        context);
                    ColorComm color = (ColorComm)this.Legacy["Rack Color"];
                    rack.Color.R.Value = color.R.Value;
                    rack.Color.G.Value = color.G.Value;
                    rack.Color.B.Value = color.B.Value;
                    rack.Color.A.Value = color.A.Value;

                    rack.FlowTypeInteger.Value = ((IntegerComm)this.Legacy["Rack Flow Type"]).Value;
                    // Runs for every rack, so the row ends with the flow type of the last rack.
                    FlowType = rack.FlowType;

                    // Cutout entries are named "DTSI" for rack 0 and "DTSI i" for later racks.
                    string cutoutName = "DTSI";
                    if (i > 0)
                    {
                        cutoutName += " " + i;
                    }

                    SimpleContainerComm cutoutData = (SimpleContainerComm)((SimpleContainerComm)this.Legacy["Rack Cable Cutouts Module"])[cutoutName];
                    if (((BoolComm)cutoutData["Rack Cable Cutout Flag"]).Value)
                    {
                        // The legacy length becomes the cutout's X size, the fixed 0.0254 its Y
                        // size and the legacy width its Z size. The flow rate value is passed as
                        // the cutout's percent open area.
                        addCableCutout(i,
                            ((DoubleComm)cutoutData["Rack Cable Cutout Flowrate"]).Value,
                            ((DoubleComm)cutoutData["Rack Cable Cutout Length"]).Value,
                            .0254,          // Taken from CoolSim QT, this value was hard coded
                            ((DoubleComm)cutoutData["Rack  Cable Cutout Width"]).Value,
                            context);
                    }

                    // With the VED flag set, each rack gets a duct of the legacy length; addDucts
                    // also sets VerticalExhaustDuct on the row.
                    if (((BoolComm)this.Legacy["Rack VED Flag"]).Value)
                    {
                        addDucts(i, ((DoubleComm)this.Legacy["Rack VED Length"]).Value, context);
                    }

                    string dataName = "Data";
                    if (individualHeatLoad && i > 0)
                    {
                        dataName += " " + i;
                    }
                    SimpleContainerComm data = (SimpleContainerComm)((SimpleContainerComm)this.Legacy["Rack Data"])[dataName];
                    rack.FlowRate.Value = ((DoubleComm)data["Rack Flow Rate"]).Value;
                    rack.FlowRate.Quantity = ((DoubleComm)data["Rack Flow Rate"]).Quantity;
                    rack.FlowRate.PreferredUnits = ((DoubleComm)data["Rack Flow Rate"]).PreferredUnits;
                    // Row-level atoms copy the first rack's values together with their units.
                    if (used)
                    {
                        FlowRatePerRack.Value = rack.FlowRate.Value;
                        FlowRatePerRack.PreferredUnits = rack.FlowRate.PreferredUnits;
                    }

                    // Condition 0 imports heat load and expected rise, and condition 1 imports
                    // only the set rise. Other values import neither.
                    if (ThermalCondition.Value == 0)
                    {
                        rack.HeatLoad.Value = ((DoubleComm)data["Rack Heat Load"]).Value;
                        rack.HeatLoad.Quantity = ((DoubleComm)data["Rack Heat Load"]).Quantity;
                        rack.HeatLoad.PreferredUnits = ((DoubleComm)data["Rack Heat Load"]).PreferredUnits;
                        rack.TempRiseExpected.Value = ((DoubleComm)data["Rack Temp Rise Expected"]).Value;
                        rack.TempRiseExpected.Quantity = ((DoubleComm)data["Rack Temp Rise Expected"]).Quantity;
                        rack.TempRiseExpected.PreferredUnits = ((DoubleComm)data["Rack Temp Rise Expected"]).PreferredUnits;
                        if (used)
                        {
                            HeatLoad.Value = rack.HeatLoad.Value;
                            HeatLoad.PreferredUnits = rack.HeatLoad.PreferredUnits;

                            TempRiseExpected.Value = rack.TempRiseExpected.Value;
                            TempRiseExpected.PreferredUnits = rack.TempRiseExpected.PreferredUnits;
                        }
                    }
                    else if (ThermalCondition.Value == 1)
                    {
                        rack.TempRiseSet.Value = ((DoubleComm)data["Rack Temp Rise Set"]).Value;
                        rack.TempRiseSet.Quantity = ((DoubleComm)data["Rack Temp Rise Set"]).Quantity;
                        rack.TempRiseSet.PreferredUnits = ((DoubleComm)data["Rack Temp Rise Set"]).PreferredUnits;
                        if (used)
                        {
                            TempRise.Value = rack.TempRiseSet.Value;
                            TempRise.PreferredUnits = rack.TempRiseSet.PreferredUnits;
                        }
                    }

                    // Cleared after the first rack, so later racks do not overwrite the row
                    // values.
                    used = false;

                    // Rack builder objects are named "RackBuilder Object Module" for rack 0, with
                    // " i" appended after that. Servers inside follow the same pattern with
                    // "Server Object Module".
                    if (module != null)
                    {
                        string nextRackName = "RackBuilder Object Module";
                        if (i > 0)
                            nextRackName += " " + i;

                        // If the "Legacy" entry is missing, the import throws with the rack
                        // builder name, and the racks added so far stay in the row.
                        ILegacyContainer RackLegacyData = (ILegacyContainer)((IContainerComm)module[nextRackName])["Legacy"];

                        // Add the servers that used to be in the racks.
                        if (RackLegacyData != null)
                        {
                            // Servers are read in index order 0..count-1. A missing server entry
                            // throws, and a size of 0 or less is skipped.
                            int serverCount = ((IntegerComm)RackLegacyData["Server Count Total"]).Value;
                            double currentFilled = 0;
                            for (int j = 0; j < serverCount; j++)
                            {
                                string servername = "Server Object Module";
                                if (j > 0)
                                    servername += " " + j;

                                ILegacyContainer ServerLegacyData = (ILegacyContainer)((IContainerComm)RackLegacyData[servername])["Legacy"];
                                if (ServerLegacyData != null)
                                {
                                    int startLoc = ((IntegerComm)ServerLegacyData["Server Start Location (U-Value)"]).Value;
                                    int endLoc = ((IntegerComm)ServerLegacyData["Server End Location (U-Value)"]).Value;
                                    int size = ((IntegerComm)ServerLegacyData["Server Size"]).Value;

                                    if (size > 0)
                                    {
                                        string serverType = ((StringComm)ServerLegacyData["Server Type"]).Value;
                                        // Only the types "Gap", "Blank" and "Server" create
                                        // objects; any other type string is skipped without error.
                                        switch (serverType)
                                        {
                                            case "Gap":
                                                ServerGap serverGap = new ServerGap();
                                                serverGap.Name = ((StringComm)ServerLegacyData["Server Name"]).Value;

                                                serverGap.FrontDirection.X.Value = rack.FlowDirection.X.Value;
                                                serverGap.FrontDirection.Y.Value = rack.FlowDirection.Y.Value;
                                                serverGap.FrontDirection.Z.Value = rack.FlowDirection.Z.Value;

                                                serverGap.Size.X.Value = rack.Size.X.Value;
                                                serverGap.Size.Z.Value = rack.Size.Z.Value;
                                                // Height is the size in U multiplied by the constant
                                                // U height.
                                                serverGap.Size.Y.Value = System.Convert.ToDouble(size) * CoolSimConstants.Instance.UHeight.Value;
                                                // When both legacy locations are 0, the start
                                                // location is replaced by the rack's total size in
                                                // U.
                                                if (startLoc == 0 && endLoc == 0)//added for old rack data (.cls) where start and end is zero
                                                    startLoc = ((IntegerComm)RackLegacyData["Total Size of Rack in Us"]).Value;

                                                // Offset from the rack centre, chosen so the lower
                                                // edge sits startLoc U above the rack base. Example
                                                // with U height u, a 42U rack and a 2U item at 40:
                                                // 40u + (2u - 42u) / 2 = 20u. It spans 19u to 21u
                                                // from the centre, that is U 40 to 42 from the base.
                                                serverGap.Transform.Translation.Y.Value = System.Convert.ToDouble(startLoc) * CoolSimConstants.Instance.UHeight.Value + (serverGap.Size.Y.Value - rack.Size.Y.Value) * 0.5;
                                                ColorComm gapColor = CoolSimColors.Instance["Rack Gap"];
                                                serverGap.Color.R.Value = gapColor.R.Value;
                                                serverGap.Color.G.Value = gapColor.G.Value;
                                                serverGap.Color.B.Value = gapColor.B.Value;
                                                serverGap.Color.A.Value = gapColor.A.Value;

                                                // Each item is linked three ways: it is listed in
                                                // Servers, registered as child geometry of the rack,
                                                // and given the rack's GUID as its GeometryParent.
                                                rack.Servers.Add(serverGap);
                                                rack.AddChildGeometry(serverGap.GUID);
                                                serverGap.GeometryParent = rack.GUID;
                                                break;
                                            case "Blank":
                                                ServerBlank serverBlank = new ServerBlank();
                                                serverBlank.Name = ((StringComm)ServerLegacyData["Server Name"]).Value;

                                                serverBlank.FrontDirection.X.Value = rack.FlowDirection.X.Value;
                                                serverBlank.FrontDirection.Y.Value = rack.FlowDirection.Y.Value;
                                                serverBlank.FrontDirection.Z.Value = rack.FlowDirection.Z.Value;

                                                serverBlank.Size.X.Value = rack.Size.X.Value;
                                                serverBlank.Size.Z.Value = rack.Size.Z.Value;
                                                serverBlank.Size.Y.Value = System.Convert.ToDouble(size) * CoolSimConstants.Instance.UHeight.Value;
                                                if (startLoc == 0 && endLoc == 0)//added for old rack data (.cls) where start and end is zero
                                                    startLoc = ((IntegerComm)RackLegacyData["Total Size of Rack in Us"]).Value;

                                                serverBlank.Transform.Translation.Y.Value = System.Convert.ToDouble(startLoc) * CoolSimConstants.Instance.UHeight.Value + (serverBlank.Size.Y.Value - rack.Size.Y.Value) * 0.5;
                                                ColorComm blankColor = CoolSimColors.Instance["Rack Blank"];
                                                serverBlank.Color.R.Value = blankColor.R.Value;
                                                serverBlank.Color.G.Value = blankColor.G.Value;
                                                serverBlank.Color.B.Value = blankColor.B.Value;
                                                serverBlank.Color.A.Value = blankColor.A.Value;

                                                rack.Servers.Add(serverBlank);
                                                rack.AddChildGeometry(serverBlank.GUID);
                                                serverBlank.GeometryParent = rack.GUID;
                                                break;
                                            case "Server":
                                                Server serverItem = new Server();
                                                serverItem.Name = ((StringComm)ServerLegacyData["Server Name"]).Value;

                                                serverItem.Make.Value = ((StringComm)ServerLegacyData["Server Make"]).Value;
                                                serverItem.Model.Value = ((StringComm)ServerLegacyData["Server Model"]).Value;

                                                // Servers copy the rack's flow direction into
                                                // FlowDirection, while gaps and blanks copy it into
                                                // FrontDirection.
                                                serverItem.FlowDirection.X.Value = rack.FlowDirection.X.Value;
                                                serverItem.FlowDirection.Y.Value = rack.FlowDirection.Y.Value;
                                                serverItem.FlowDirection.Z.Value = rack.FlowDirection.Z.Value;

                                                serverItem.HeatLoad.Value = ((DoubleComm)ServerLegacyData["Server Heat Load"]).Value;
                                                currentFilled += serverItem.HeatLoad.Value;
                                                serverItem.TemperatureRise.Value = ((DoubleComm)ServerLegacyData["Server Temperature Rise"]).Value;
                                                serverItem.TemperatureRise.Quantity = ((DoubleComm)ServerLegacyData["Server Temperature Rise"]).Quantity;
                                                serverItem.TemperatureRise.PreferredUnits = ((DoubleComm)ServerLegacyData["Server Temperature Rise"]).PreferredUnits;
                                                serverItem.ThermalCondition.Value = ((IntegerComm)ServerLegacyData["Server Thermal Specification Method"]).Value;
                                                serverItem.FlowRate.Value = ((DoubleComm)ServerLegacyData["Server Flow Rate"]).Value;
                                                serverItem.FlowRate.Quantity = ((DoubleComm)ServerLegacyData["Server Flow Rate"]).Quantity;
                                                serverItem.FlowRate.PreferredUnits = ((DoubleComm)ServerLegacyData["Server Flow Rate"]).PreferredUnits;

                                                serverItem.Size.X.Value = rack.Size.X.Value;
                                                serverItem.Size.Z.Value = rack.Size.Z.Value;
                                                serverItem.Size.Y.Value = System.Convert.ToDouble(size) * CoolSimConstants.Instance.UHeight.Value;

                                                if (startLoc == 0 && endLoc == 0)//added for old rack data (.cls) where start and end is zero
                                                    startLoc = ((IntegerComm)RackLegacyData["Total Size of Rack in Us"]).Value;

                                                serverItem.Transform.Translation.Y.Value = System.Convert.ToDouble(startLoc) * CoolSimConstants.Instance.UHeight.Value + (serverItem.Size.Y.Value - rack.Size.Y.Value) * 0.5;
                                                ColorComm serverColor = CoolSimColors.Instance["Rack Server"];
                                                serverItem.Color.R.Value = serverColor.R.Value;
                                                serverItem.Color.G.Value = serverColor.G.Value;
                                                serverItem.Color.B.Value = serverColor.B.Value;
                                                serverItem.Color.A.Value = serverColor.A.Value;

                                                rack.Servers.Add(serverItem);
                                                rack.AddChildGeometry(serverItem.GUID);
                                                serverItem.GeometryParent = rack.GUID;
                                                break;
                                        }
                                    }
                                }
                                else
                                {
                                    // A missing server entry aborts the whole import with that
                                    // server's key name.
                                    throw new Exception("Failed to find server legacy data for " + servername);
                                }
                            }

                            // Rack builder values are read after the row data, so they replace the
                            // flow rate and, for condition 0, the heat load set from "Rack Data"
                            // above.
                            rack.UseTotalHeatLoad.Value = ((BoolComm)RackLegacyData["Rack Individual Specification Flag"]).Value;
                            rack.FlowRate.Value = ((DoubleComm)RackLegacyData["Rack Flow Rate"]).Value;
                            rack.FlowRate.Quantity = ((DoubleComm)RackLegacyData["Rack Flow Rate"]).Quantity;
                            rack.FlowRate.PreferredUnits = ((DoubleComm)RackLegacyData["Rack Flow Rate"]).PreferredUnits;
                            if (ThermalCondition.Value == 0)
                            {
                                rack.HeatLoad.Value = ((DoubleComm)RackLegacyData["Rack Heat Load"]).Value;
                                rack.HeatLoad.Quantity = ((DoubleComm)RackLegacyData["Rack Heat Load"]).Quantity;
                                rack.HeatLoad.PreferredUnits = ((DoubleComm)RackLegacyData["Rack Heat Load"]).PreferredUnits;
                            }
                        }
                        else
                        {
                            throw new Exception("Failed to find rackbuilder legacy data for " + nextRackName);
                        }
                    }
                }

                // Update the Bounds
                UpdateBounds(context);

                // Bounds are updated from the new racks before the base refresh runs; the block
                // branch below calls neither.
                base.RefreshFromLegacy(context);
            }
            else
            {
                // Set the defaults for the row
                ThermalSpecification = RackThermalSpecification.HeatLoad;
                // Along with the heat-load specification set above, flow type becomes
                // bottom-to-top. The row itself is then made inactive and invisible, because only
                // the PDU built below receives the block's values.
                FlowType = RackFlowType.BottomTop;

                // Get the first pdu off of the existing block
                IsGeometryActive = false;
                IsGeometryVisible = false;
                PDU pdu = new PDU();

                // The PDU takes the block's flags and name only for non-archival items. An empty
                // or clashing name is replaced by the next available one, and the empty case is
                // based on this row's common name.
                if (!IsArchivalItem)
                {
                    pdu.IsGeometryActive = ((BoolComm)this.Legacy["Block Existence Flag"]).Value;
                    pdu.IsGeometryVisible = ((BoolComm)this.Legacy["Block Visibility Flag"]).Value;
                    string name = ((StringComm)this.Legacy["Block Name"]).Value;
                    pdu.Name = string.IsNullOrEmpty(name) ? Parent.GetNextAvailableName(this.getCommonName())
                                                          : Parent.Contains(name) ? Parent.GetNextAvailableName(name) : name;
                }

                pdu.HeatLoad.Value = ((DoubleComm)this.Legacy["Block (PDU) Heat Load"]).Value;
                pdu.FlowRate.Value = ((DoubleComm)this.Legacy["Block (PDU) Flowrate"]).Value;
                ColorComm lColor = (ColorComm)this.Legacy["Block Color"];
                pdu.Color.R.Value = lColor.R.Value;
                pdu.Color.G.Value = lColor.G.Value;
                pdu.Color.B.Value = lColor.B.Value;
                pdu.Color.A.Value = lColor.A.Value;

                IContainerComm pduLegacy = (IContainerComm)this.Legacy["Rectangular Block Module"];
                pdu.Size.X.Value = ((DoubleComm)pduLegacy["Rect Block Length"]).Value;
                pdu.Size.Y.Value = ((DoubleComm)pduLegacy["Rect Block Height"]).Value;
                pdu.Size.Z.Value = ((DoubleComm)pduLegacy["Rect Block Width"]).Value;

                // Legacy blocks store their minimum corner, so X and Z add half the size; Y puts
                // the base at 0. Example: start X 2 and length 1 give a centre at 2.5.
                pdu.Transform.Translation.X.Value = ((DoubleComm)pduLegacy["Rect Block Start X"]).Value + (0.5 * pdu.Size.X.Value);
                pdu.Transform.Translation.Y.Value = 0.5 * pdu.Size.Y.Value;
                pdu.Transform.Translation.Z.Value = ((DoubleComm)pduLegacy["Rect Block Start Z"]).Value + (0.5 * pdu.Size.Z.Value);

                // Add it to the container in the document
                ((IContainerComm)this.Parent.Parent["Block Container.PDUs"]).Add(pdu);

                // Set the parentage if it has been set
                if (!IsArchivalItem && pdu.IsGeometryActive)
                {
                    // The PDU is parented to this row's geometry parent only when it is active and
                    // non-archival; otherwise it sits in the PDU container without geometry
                    // parentage.
                    IGeometryComm parentage = GetGeometryParent(context);
                    parentage.AddChildGeometry(pdu.GUID);
                    pdu.GeometryParent = parentage.GUID;
                }
            }
        }
        #endregion

        /// <summary>
        /// Public entry to addDucts: a rack index past the end does nothing, and a length of 0
        /// fills up to the room height.
        /// </summary>
        [LaunchableMethod("RackRow")]
        public virtual void AddDuct(int rackIndex, double length, ICommContext context)
        {
            addDucts(rackIndex, length, context);
        }

        /// <summary>
        /// Adds a rack at the end of the row.
        /// </summary>
        [LaunchableMethod("RackRow")]
        public virtual void AddRack(ICommContext context)
        {
            this.AddRack(false, context);
        }

        /// <summary>
        /// Adds a rack at the end (opposingDirection false) or the start (true) and copies size,
        /// flow and thermal values from the neighbouring rack. It also grows the row and adds a
        /// duct when the row has vertical exhaust ducts.
        /// </summary>
        [LaunchableMethod("RackRow")]
        public virtual void AddRack(bool opposingDirection, ICommContext context)
        {
            // Add the rack and a default rack
            Rack newRack = Racks.AddDefaultRack(opposingDirection, context);

            // Index of the new rack: the last position, or 0 when added on the opposing side.
            int next = (!opposingDirection ? Racks.Count - 1 : 0);

            // Set the values to be the same as the previous rack
            if (Racks.Count > 1)
            {
                // The neighbour is the rack that used to be last, or the old first rack, which
                // sits at index 1 after the insertion.
                int previ = (opposingDirection ? 1 : next - 1);
                Rack prevRack = (Rack)Racks[previ];

                // Values are copied only when another rack exists; the first rack of a row keeps
                // AddDefaultRack's defaults. The flow direction comes from the row, not the
                // neighbour.
                newRack.Size.X.Value = prevRack.Size.X.Value;
                newRack.Size.Y.Value = prevRack.Size.Y.Value;
                newRack.Size.Z.Value = prevRack.Size.Z.Value;
                newRack.Size.X.PreferredUnits = prevRack.Size.X.PreferredUnits;
                newRack.Size.Y.PreferredUnits = prevRack.Size.Y.PreferredUnits;
                newRack.Size.Z.PreferredUnits = prevRack.Size.Z.PreferredUnits;
                newRack.FlowDirection.X.Value = this.FlowDirection.X.Value;
                newRack.FlowDirection.Y.Value = this.FlowDirection.Y.Value;
                newRack.FlowDirection.Z.Value = this.FlowDirection.Z.Value;
                newRack.FlowType = prevRack.FlowType;
                newRack.FlowRate.Value = prevRack.FlowRate.Value;
                newRack.FlowRate.PreferredUnits = prevRack.FlowRate.PreferredUnits;
                newRack.HeatLoad.Value = prevRack.HeatLoad.Value;
                newRack.HeatLoad.PreferredUnits = prevRack.HeatLoad.PreferredUnits;
                newRack.HeatRejectedByLiquid.Value = prevRack.HeatRejectedByLiquid.Value;                
                newRack.TempRiseExpected.Value = prevRack.TempRiseExpected.Value;
                newRack.TempRiseExpected.PreferredUnits = prevRack.TempRiseExpected.PreferredUnits;
                newRack.TempRiseSet.Value = prevRack.TempRiseSet.Value;
                newRack.TempRiseSet.PreferredUnits = prevRack.TempRiseSet.PreferredUnits;
                newRack.UseTotalHeatLoad.Value = prevRack.UseTotalHeatLoad.Value;

                // Step sign: +1 puts the new rack one rack length further along RowDirection, and
                // -1 one length back. Example: with a neighbour at x 2.5, width 1 and RowDirection
                // +X, an end add lands at 3.5 and an opposing add at 1.5.
                int posInt = (!opposingDirection ? 1 : -1);
                // Move the rack position by the flow direction
                newRack.Transform.Translation.X.Value = prevRack.Transform.Translation.X.Value + (newRack.Size.X.Value * RowDirection.X.Value * posInt);
                newRack.Transform.Translation.Y.Value = prevRack.Transform.Translation.Y.Value + (newRack.Size.Y.Value * RowDirection.Y.Value * posInt);
                newRack.Transform.Translation.Z.Value = prevRack.Transform.Translation.Z.Value + (newRack.Size.Z.Value * RowDirection.Z.Value * posInt);

                // Update the color without expensive events
                newRack.Color.A.Value = prevRack.Color.A.Value;
                newRack.Color.R.Value = prevRack.Color.R.Value;
                newRack.Color.G.Value = prevRack.Color.G.Value;
                newRack.Color.B.Value = prevRack.Color.B.Value;
            }

            // The row grows by one rack along its axis, and its centre moves half a rack in the
            // row direction. For an opposing-side add, the centre moves against the row
            // direction.
            Size.X.Value += Math.Abs(RowDirection.X.Value * newRack.Size.X.Value);
            Size.Z.Value += Math.Abs(RowDirection.Z.Value * newRack.Size.Z.Value);

            Transform.Translation.X.Value += (opposingDirection ? -1 : 1) * RowDirection.X.Value * 0.5 * newRack.Size.X.Value;
            Transform.Translation.Z.Value += (opposingDirection ? -1 : 1) * RowDirection.Z.Value * 0.5 * newRack.Size.Z.Value;

            // Ducts are added only when the row already has vertical exhaust ducts.
            if (VerticalExhaustDuct.Value)
            {
                if (VerticalExhaustDuctHeight.Value == 0)
                {
                    // A height of 0 is replaced by the new rack's top Y: its centre minus half its
                    // height plus its height.
                    VerticalExhaustDuctHeight.Value = newRack.Transform.Translation.Y.Value - (newRack.Size.Y.Value * 0.5) + newRack.Size.Y.Value;
                }
                // The duct goes on the new rack's index, which is 0 for an opposing-side add.
                addDucts(next, VerticalExhaustDuctHeight.Value, context);
            }
        }

        /// <summary>
        /// Removes the last rack.
        /// </summary>
        [LaunchableMethod("RackRow")]
        public virtual void RemoveRack(ICommContext context)
        {
            RemoveRack(false, context);
        }

        /// <summary>
        /// Removes the last rack, or the first when opposingSide is true, but never the only
        /// remaining rack.
        /// </summary>
        [LaunchableMethod("RackRow")]
        public virtual void RemoveRack(bool opposingSide, ICommContext context)
        {
            if (Racks.Count > 1)
            {
                int i = (!opposingSide ? Racks.Count - 1 : 0);
                Rack oldRack = (Rack)Racks[i];
                // The rack is taken out of the container and the child-geometry list before it is
                // detached and closed out; UpdateBounds runs afterwards.
                Racks.Remove(oldRack);
                RemoveChildGeometry(oldRack.GUID);
                oldRack.DetachObject(true, context);
                oldRack.CloseOut(context);
                UpdateBounds(context);
            }

        }
        /// <summary>
        /// Resets adaptive floor tiles tied to a removed rack row. It checks every tile in every
        /// active tile row under the root document whose Rackrow text equals removedRack.
        /// </summary>
        public void UpdatePowerTile(string removedRack, ICommContext context)
        {
            List<TileRow> tileRows = ((RootDocumentComm)context.CurrentApplication.Session.CurrentContext.CurrentRootDocument).GetActiveChildrenUnderRoot<TileRow>(context);
            foreach (TileRow tileRow in tileRows)
            {
                foreach (Tile tile in tileRow.Tiles)
                {
                    if (tile.Rackrow.Value.ToString() == removedRack)
                    {
                        // Non-adaptive tiles that match are left as they are.
                        if (tile.AdaptiveTile.Value)
                        {
                            // The tile goes back to a plain tile: adaptive off, rack row set to
                            // "Select", grey 0.333 in all four colour components and 25 percent
                            // open area.
                            tile.AdaptiveTile.Value = false;
                            tile.Rackrow.Value = "Select";
                            tile.Color.R.Value = 0.333;
                            tile.Color.G.Value = 0.333;
                            tile.Color.B.Value = 0.333;
                            tile.Color.A.Value = 0.333;
                            tile.PercentOpenArea.Value = 25;
                            Dictionary<string, object> data=new Dictionary<string, object>();
                            // The tile row is repaired with empty data and pushed to the engine
                            // after each matching tile, so several matches in one row repeat this
                            // work.
                            tileRow.Repair(data,context);
                            tileRow.UpdateEngine(context, true);
                        }
                    }
                }
            }
        }

        #region Protected Functions

        /// <summary>
        /// This function created a new rack for the row and returns that new rack.  It is recommended that
        /// if you make use of this function that you pass the geometry along to the method
        /// AddChildGeometry along with the possibility of a fix call on the rack container.
        /// </summary>
        /// <param name="index"> An integer value that specifies at which index in the rack translation this rack will be placed. </param>
        /// <param name="context"> The current context of the comm execution. </param>
        /// <returns> The newly added rack object. </returns>
        protected virtual Rack addRack(int index, double sizex, double sizey, double sizez, double startx, double startz, double flowx, double flowy, double flowz, ICommContext context)
        {
            Rack newRack = Racks.AddDefaultRack(false, context);

            // New racks inherit the row's active and visible flags; legacy import sets these flags
            // before adding racks, so its values pass on.
            newRack.IsGeometryActive = this.IsGeometryActive;
            newRack.IsGeometryVisible = this.IsGeometryVisible;
            newRack.Size.X.Value = sizex;
            newRack.Size.Y.Value = sizey;
            newRack.Size.Z.Value = sizez;
            // Centre = start + half size + index × size × direction component. Example: start X 1,
            // size 0.6, index 2 and RowDirection.X 1 give 1 + 0.3 + 1.2 = 2.5. Y ignores the start
            // and puts the base at 0 when RowDirection.Y is 0.
            newRack.Transform.Translation.X.Value = startx + 0.5 * newRack.Size.X.Value + index * newRack.Size.X.Value * this.RowDirection.X.Value;
            newRack.Transform.Translation.Y.Value = 0.5 * newRack.Size.Y.Value + index * newRack.Size.Y.Value * this.RowDirection.Y.Value;
            newRack.Transform.Translation.Z.Value = startz + 0.5 * newRack.Size.Z.Value + index * newRack.Size.Z.Value * this.RowDirection.Z.Value;
            newRack.FlowDirection.X.Value = flowx;
            newRack.FlowDirection.Y.Value = flowy;
            newRack.FlowDirection.Z.Value = flowz;

            AddChildGeometry(newRack.GUID);
            return newRack;
        }

        /// <summary>
        /// Returns null for an index at or past the end; a negative index goes straight to the
        /// container's indexer.
        /// </summary>
        protected virtual Rack getRack(int rowIndex, ICommContext context)
        {
            return rowIndex >= Racks.Count ? null : (Rack)Racks[rowIndex];
        }

        /// <summary>
        /// A method to make use of the method that is used internally to add a cable cutout.
        /// </summary>
        /// <param name="rowIndex"> An integer value that specifies at the index of which rack the
        /// cable cutout should be added on. </param>
        /// <param name="context"> The current context of the comm execution. </param>
        [LaunchableMethod("RackRow")]
        public virtual void AddCableCutout(int rowIndex, double flowrate, double sizex, double sizey, double sizez, ICommContext context)
        {
            addCableCutout(rowIndex, flowrate, sizex, sizey, sizez, context);
        }

        /// <summary>
        /// This method adds a cable cutout to the rack at the index specified in the parameter list.
        /// </summary>
        /// <param name="rowIndex"> An integer value that specifies at which index in the rack translation this
        /// cable cutout will be placed and also binds the cutout to a specific rack. </param>
        /// <param name="context"> The current context of the comm execution. </param>
        protected virtual void addCableCutout(int rowIndex, double flowrate, double sizex, double sizey, double sizez, ICommContext context)
        {
            Rack theRack = getRack(rowIndex, context);

            if (theRack != null)
            {
                // Named "DTSI {index}", so rack 0's cutout is "DTSI 0". A rack that already
                // contains that name gets no second cutout.
                string name = string.Format("DTSI {0}", rowIndex);

                if (!theRack.Contains(name))
                {
                    Cutout c = new Cutout();
                    c.Name = name;
                    c.PercentOpenArea.Value = flowrate;
                    c.Size.X.Value = sizex;
                    c.Size.Y.Value = sizey;
                    c.Size.Z.Value = sizez;
                    // Normal -Y makes the cutout face downward; the Y position below puts its
                    // bottom at the rack's bottom.
                    c.Normal.Y.Value = -1;

                    c.Transform.Translation.Y.Value = ((-0.5 * theRack.Size.Y.Value) + (0.5 * c.Size.Y.Value));
                    // Along the flow direction the centre sits at half the rack minus the full
                    // cutout size, leaving half the cutout between it and the rack face. Example:
                    // rack 1, cutout 0.2 and flow +X give a centre at 0.3, spanning 0.2 to 0.4,
                    // with the face at 0.5.
                    c.Transform.Translation.X.Value += theRack.FlowDirection.X.Value * (0.5 * theRack.Size.X.Value - c.Size.X.Value);
                    c.Transform.Translation.Z.Value += theRack.FlowDirection.Z.Value * (0.5 * theRack.Size.Z.Value - c.Size.Z.Value);
                    theRack.Cutouts.Add(c);
                    theRack.AddChildGeometry(c.GUID);
                }
            }
        }

        /// <summary>
        /// This method adds a duct to the rack in question and will set its duct length accordingly with the parameter length.
        /// </summary>
        /// <param name="rowIndex"> An integer value that specifies at which index in the rack translation this
        /// duct will be placed and also binds the duct to a specific rack. </param>
        /// <param name="length"> The length of the duct. </param>
        /// <param name="context"> The current context of the comm execution. </param>
        protected virtual void addDucts(int rowIndex, double length, ICommContext context)
        {
            Rack theRack = getRack(rowIndex, context);
            if (theRack == null)
            {
                return;
            }

            // Marks the row as having ducts before building, then clears the rack's ducts and
            // invalidates its cached geometry.
            VerticalExhaustDuct.Value = true;
            theRack.RemoveDucts(context);
            theRack.InvalidateLocalGeometry(context);
            GeometryBrickComm newDuct = null;
            // If exactly one duct is still present after RemoveDucts, it is reused as a Duct.
            // Otherwise a new brick named "Vertical Exhaust Duct" is created, with individual
            // selection, caching and library adding switched off, and added to Ducts.
            bool foundDuct = (theRack.Ducts.Count == 1);
            if (foundDuct)
            {
                newDuct = (Duct)theRack.Ducts[0];
            }
            else
            {
                newDuct = new GeometryBrickComm();
                newDuct.Name = "Vertical Exhaust Duct";
                newDuct.CanBeSelectedIndividually = false;
                newDuct.IsGeometryCachingEnabled = false;
                newDuct.CanAddToLibrary = false;
                newDuct.IsParentableNode = true;
                theRack.Ducts.Add(newDuct);
            }

            // Stick Flow Check
            if (theRack.FlowDirection.Z.Value == 0)
            {
                // With flow along X (Z component exactly 0), the duct covers 60 percent of the
                // rack's X and 75 percent of its Z; otherwise the two percentages swap. The sizes
                // are written only if both differ from the duct's current ones.
                double newXSize = theRack.Size.X.Value * 0.6;
                double newZSize = theRack.Size.Z.Value * 0.75;
                if (newXSize != newDuct.Size.X.Value && newZSize != newDuct.Size.Z.Value)
                {
                    newDuct.Size.X.Value = newXSize;
                    newDuct.Size.Z.Value = newZSize;
                }
            }
            else
            {
                double newXSize = theRack.Size.X.Value * 0.75;
                double newZSize = theRack.Size.Z.Value * 0.6;
                if (newXSize != newDuct.Size.X.Value && newZSize != newDuct.Size.Z.Value)
                {
                    newDuct.Size.X.Value = newXSize;
                    newDuct.Size.Z.Value = newZSize;
                }
            }

            // A length of 0 fills from the rack's top to the room height: room height - rack
            // height - rack bottom. Example: a room of 3 with a rack of 2 on the floor gives a
            // duct of 1. With no room the duct is 0.3.
            if (length == 0)
            {
                Room room = getRoom(context);
                if (room != null)
                {
                    newDuct.Size.Y.Value = room.Size.Y.Value - theRack.Size.Y.Value
                                              - (theRack.Transform.Translation.Y.Value - theRack.Size.Y.Value * 0.5);
                }
                else
                {
                    newDuct.Size.Y.Value = 0.3;
                }
            }
            else
            {
                newDuct.Size.Y.Value = length;
            }

            // The duct is pushed along the flow direction so its outer face is flush with the rack
            // face: centre F × (R - d) / 2. Example: R 1, d 0.6 and flow +X give a centre at 0.2
            // and an outer edge at 0.5. Y places the duct on top of the rack.
            newDuct.Transform.Translation.X.Value = theRack.FlowDirection.X.Value * 0.5 * (theRack.Size.X.Value - newDuct.Size.X.Value);
            newDuct.Transform.Translation.Y.Value = (theRack.Size.Y.Value * 0.5) + (newDuct.Size.Y.Value * 0.5);
            newDuct.Transform.Translation.Z.Value = theRack.FlowDirection.Z.Value * 0.5 * (theRack.Size.Z.Value - newDuct.Size.Z.Value);
            newDuct.Color.R.Value = DefaultDuctColor.R.Value;
            newDuct.Color.G.Value = DefaultDuctColor.G.Value;
            newDuct.Color.B.Value = DefaultDuctColor.B.Value;
            newDuct.Color.A.Value = DefaultDuctColor.A.Value;

            // A reused duct is not registered as child geometry again.
            if (!foundDuct)
            {
                theRack.AddChildGeometry(newDuct.GUID);
            }
        }

        /// <summary>
        /// Finds the room through the nearest CoolSimDoc ancestor. Without one, it uses the
        /// geometry parent if that is a Room; otherwise it returns null.
        /// </summary>
        protected virtual Room getRoom(ICommContext context)
        {
            IContainerComm model = GetNextCommParentByType("CoolSimDoc");
            Room room = null;

            if (model is CoolSimDoc)
            {
                room = ((CoolSimDoc)model).GetRoom();
            }
            else if (!string.IsNullOrEmpty(GeometryParent))
            {
                IGeometryComm parent = GetGeometryParent(context);

                if (parent != null && parent is Room)
                {
                    room = (Room)parent;
                }
            }

            return room;
        }

        /// <summary>
        /// Measures above rack 0.
        /// </summary>
        public virtual double GetAvailableVEDHeight(ICommContext context)
        {
            return GetAvailableVEDHeight(0, context);
        }

        /// <summary>
        /// Height left between the given rack's top and the room height, or 0 with no room. The
        /// rack index must be valid, since Racks[rackPos] is read directly.
        /// </summary>
        public virtual double GetAvailableVEDHeight(int rackPos, ICommContext context)
        {
            Room room = getRoom(context);
            if (room != null)
            {
                Rack rack = (Rack)Racks[rackPos];
                return room.Size.Y.Value - rack.Size.Y.Value - (rack.Transform.Translation.Y.Value - (rack.Size.Y.Value * 0.5));
            }

            return 0;
        }

        /// <summary>
        /// Moves this row and its racks along X or Z to close a small gap to another row on the
        /// same axis. The snap distance is a preference in feet, converted to metres (×0.3048) and
        /// clamped at 0.
        /// </summary>
        private void check_snapping(ICommContext context)
        {
            // get the preferences for the snapping value
            IContainerComm myContainer = (IContainerComm)GetCommParentsByType("RackRowContainer").FirstOrDefault();
            IPreferencesComm pc = (IPreferencesComm)context.CurrentMainApplication["Preferences"];
            double snappingvalue = Math.Max(0, pc.GetPreferenceAsDouble("Advanced/Snapping Parameter", "Snapping Value (in Ft)", context) * 0.3048);

            // check every rack row until you hit the threshold
            double xpos = this.Transform.Translation.X.Value;
            double zpos = this.Transform.Translation.Z.Value;

            // The *Y variables hold Z extents. All extents come from each row's own Size around
            // its translation.
            double minUnitX = xpos - this.Size.X.Value * 0.5;
            double maxUnitX = xpos + this.Size.X.Value * 0.5;
            double minUnitY = zpos - this.Size.Z.Value * 0.5;
            double maxUnitY = zpos + this.Size.Z.Value * 0.5;

            // Compares against the first RackRowContainer returned by the cached document's child
            // search, which need not be the container holding this row.
            RackRowContainer gridtiles = (RackRowContainer)doc.GetCommChildrenByType("RackRowContainer", true)[0];
            Boolean keepgoing = true;
            foreach (RackRow rack in gridtiles)
            {
                if (rack.GUID != this.GUID & keepgoing)
                {
                    double otherxpos = rack.Transform.Translation.X.Value;
                    double otherzpos = rack.Transform.Translation.Z.Value;

                    double minRowX = otherxpos - rack.Size.X.Value * 0.5;
                    double maxRowX = otherxpos + rack.Size.X.Value * 0.5;
                    double minRowY = otherzpos - rack.Size.Z.Value * 0.5;
                    double maxRowY = otherzpos + rack.Size.Z.Value * 0.5;

                    // Rows qualify when this row's centre lies strictly inside the other row's X
                    // span or its Z span.
                    if ((minRowX < xpos && xpos < maxRowX || minRowY < zpos && zpos < maxRowY)) // they're in the same row or column
                    {
                        // X Up / Down
                        if (rack.RowDirection.X.Value == 1 || rack.RowDirection.X.Value == -1)
                        {
                            // Both rows must run along ±X, checked with exact equality rather than
                            // a tolerance.
                            if (this.RowDirection.X.Value == 1 || this.RowDirection.X.Value == -1)
                            {
                                // Gap between this row's low edge and the other's high edge, used
                                // only when strictly between 0 and the snap distance. Example:
                                // with snap 1 ft = 0.3048 m, this min X 10.2 and other max X 10.0,
                                // the gap of 0.2 moves this row and its racks by -0.2 so the edges
                                // meet.
                                if ((minUnitX - maxRowX < snappingvalue) && (minUnitX - maxRowX > 0))
                                {
                                    this.Transform.Translation.X.Value -= (minUnitX - maxRowX); // shift it over
                                    foreach (Rack internalrack in this.Racks)
                                    {
                                        // keepgoing is cleared only by X-axis snaps, and in this
                                        // branch only if the row has racks. The Z-axis snaps below
                                        // leave the scan running.
                                        keepgoing = false;
                                        internalrack.Transform.Translation.X.Value -= (minUnitX - maxRowX); // shift it over
                                    }
                                    
                                }
                                else if ((minRowX - maxUnitX < snappingvalue) && (minRowX - maxUnitX > 0))
                                {
                                    keepgoing = false;
                                    this.Transform.Translation.X.Value += (minRowX - maxUnitX); // shift it over
                                    foreach (Rack internalrack in this.Racks)
                                    {
                                        internalrack.Transform.Translation.X.Value += (minRowX - maxUnitX); // shift it over
                                    }
                                }                                
                            }
                        }

                        // Z Left / Right
                        else if (rack.RowDirection.Z.Value == 1 || rack.RowDirection.Z.Value == -1)
                        {
                            // Same test on Z, for two rows that both run along ±Z.
                            if (this.RowDirection.Z.Value == 1 || this.RowDirection.Z.Value == -1)
                            {
                                if ((minUnitY - maxRowY < snappingvalue) && (minUnitY - maxRowY > 0))
                                {
                                    this.Transform.Translation.Z.Value -= (minUnitY - maxRowY); // shift it over
                                    foreach (Rack internalrack in this.Racks)
                                    {
                                        internalrack.Transform.Translation.Z.Value -= (minUnitY - maxRowY); // shift it over
                                    }
                                }
                                else if ((minRowY - maxUnitY < snappingvalue) && (minRowY - maxUnitY > 0))
                                {
                                    this.Transform.Translation.Z.Value += (minRowY - maxUnitY); // shift it over
                                    foreach (Rack internalrack in this.Racks)
                                    {
                                        internalrack.Transform.Translation.Z.Value += (minRowY - maxUnitY); // shift it over
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }
        #endregion

        #region "Protected Operations"

        /// <summary>
        /// Snapping runs before the base engine update, and only for an active row that can create
        /// an engine object.
        /// </summary>
        protected override void updateEngine(IGraphicsEngine engine, ICommContext context)
        {
            if (IsGeometryActive && CanCreateEngineObject(context))
            {
                check_snapping(context);                
            }
            base.updateEngine(engine, context);            
        }

        /// <summary>
        /// Rounds each rack height in every row of the first RackRowContainer ancestor, not just
        /// this row, to a whole number of U heights. It sets each row's Y centre to half that row's
        /// last rounded rack height.
        /// </summary>
        public void resetRackRowIRS()
        {
            List<GeometryComm> RackGeometry = new List<GeometryComm>();
            RackRowContainer RackRowEntryObjectIRS = (RackRowContainer)GetCommParentsByType("RackRowContainer")[0];

            if (RackRowEntryObjectIRS.Count == 0)
            {
                return;
            }


            foreach (RackRow RackRowEntryData in RackRowEntryObjectIRS)
            {
                RackGeometry.Add(RackRowEntryData);
                double RackHeightItem = 0;
                foreach (Rack rack in RackRowEntryData.Racks)
                {
                    GeometryComm geom = rack;
                    double DesiredStep = CoolSimConstants.Instance.UHeight.Value;
                    double CurrentHeight = geom.Size.Y.Value;
                    // Math.Round uses banker's rounding, so exact halves go to the even count.
                    // Example: U height 0.05 and height 1.98 give 39.6, rounded to 40, so the rack
                    // becomes 2.0.
                    double NumberOfSteps = Math.Round(CurrentHeight / DesiredStep);
                    RackHeightItem = DesiredStep * NumberOfSteps;
                    geom.Size.Y.Value = RackHeightItem;
                }
                // Each row in the container gets the Y centre of its own last rack height.
                RackRowEntryData.Transform.Translation.Y.Value = RackHeightItem * 0.5;
            }


        }

        /// <summary>
        /// Empty override: resetting selection does nothing for a rack row.
        /// </summary>
        protected override void resetSelection(IGraphicsEngine engine, ICommContext context)
        {
        }

        /// <summary>
        /// Axis-aligned box over every rack, built from centre ± half size on each axis. With no
        /// racks, the minima stay double.MaxValue and the maxima double.MinValue.
        /// </summary>
        protected override void getChildrenBoundingBox(out double minX, out double minY, out double minZ, out double maxX, out double maxY, out double maxZ)
        {
            minX = double.MaxValue;
            minY = double.MaxValue;
            minZ = double.MaxValue;
            maxX = double.MinValue;
            maxY = double.MinValue;
            maxZ = double.MinValue;
            foreach (Rack rack in Racks)
            {
                double test = rack.Transform.Translation.X.Value - (0.5 * rack.Size.X.Value);
                if (minX > test)
                {
                    minX = test;
                }

                test = rack.Transform.Translation.Y.Value - (0.5 * rack.Size.Y.Value);
                if (minY > test)
                {
                    minY = test;
                }

                test = rack.Transform.Translation.Z.Value - (0.5 * rack.Size.Z.Value);
                if (minZ > test)
                {
                    minZ = test;
                }		

                test = rack.Transform.Translation.X.Value + (0.5 * rack.Size.X.Value);
                if (maxX < test)
                {
                    maxX = test;
                }

                test = rack.Transform.Translation.Y.Value + (0.5 * rack.Size.Y.Value);
                if (maxY < test)
                {
                    maxY = test;
                }

                test = rack.Transform.Translation.Z.Value + (0.5 * rack.Size.Z.Value);
                if (maxZ < test)
                {
                    maxZ = test;
                }
            }

        }

        /// <summary>
        /// Shifts every rack by one offset so the centre of their combined box lands on the row's
        /// translation. Example: with a box centre X of 5 and a row X of 4, each rack moves -1.
        /// With no racks nothing moves.
        /// </summary>
        [LaunchableMethod("Graphics")]
        public override void RefreshChildLocations(ICommContext context)
        {
            double minX, minY, minZ, maxX, maxY, maxZ;
            getChildrenBoundingBox(out minX, out minY, out minZ, out maxX, out maxY, out maxZ);
            CBTriple<double> centerDiff = new CBTriple<double>( ((maxX-minX) * 0.5) + minX, ((maxY-minY) * 0.5) + minY, ((maxZ-minZ) * 0.5) + minZ);
            CBTriple<double> transDiff = new CBTriple<double>(this.Transform.Translation.X.Value - centerDiff.First, this.Transform.Translation.Y.Value - centerDiff.Second, this.Transform.Translation.Z.Value - centerDiff.Third);
            foreach (Rack rack in Racks)
            {
                rack.Transform.Translation.X.Value += transDiff.First;
                rack.Transform.Translation.Y.Value += transDiff.Second;
                rack.Transform.Translation.Z.Value += transDiff.Third;
            }
        }

        /// <summary>
        /// Returns the box as [minX, minY, minZ, maxX, maxY, maxZ].
        /// </summary>
        [LaunchableMethod("RackRow")]
        public virtual List<double> GetChildrenBoundingBox(ICommContext context)
        {
            double minX, minY, minZ, maxX, maxY, maxZ;
            getChildrenBoundingBox(out minX, out minY, out minZ, out maxX, out maxY, out maxZ);
            return new List<double>(new double[] { minX, minY, minZ, maxX, maxY, maxZ });
        }

        /// <summary>
        /// Runs its own steps only for an active row that is not being edited, and calls
        /// base.repair in every case.
        /// </summary>
        protected override void repair(Dictionary<string, object> data, ICommContext context)
        {
            if (IsGeometryActive && !this.IsEditing)
            {
                // The container's default count follows the real number of racks.
                this.Racks.DefaultRackCount = this.Racks.Count;
                this.GetNextCommParentByType("CoolSimDoc");

                Room room = getRoom(context);
                // need to enforce for entry object but only room creation (multi zone testing)
                if (room != null)
                {
                    bool passOnUpdateBounds = false;
                    // A caller can skip UpdateBounds by passing true under
                    // "PassOnTheUpdateBounds"; the value must be a boxed bool, or the unboxing
                    // cast throws.
                    if (data.ContainsKey("PassOnTheUpdateBounds"))
                        passOnUpdateBounds = (bool)data["PassOnTheUpdateBounds"];

                    if (!passOnUpdateBounds)
                        UpdateBounds(this.CurrentContext);
                    var roomBounds = room.GetRoomBounds(context);
                    // The row is snapped first and then moved back vertically into the room with its
                    // size kept (a row reaching below the floor is lifted onto it). Child positions
                    // are re-centred afterwards.
                    PerformSnap(context);
                    clipObject(roomBounds, Welvoro.Comm.Graphics.Geometry.ClipType.MinYMaxYOnly, context);
                    RefreshChildLocations(context);
                    // Ducts taller than the space above rack 0 are cut to fit, and their centre
                    // drops by half the cut so their bottoms stay put. Example: with 1.0 available
                    // and a duct of 1.2, the cut is 0.2 and the centre moves down 0.1.
                    if (VerticalExhaustDuct.Value)
                    {
                        double vedheight = GetAvailableVEDHeight(context);
                        foreach (Rack rack in this.Racks)
                        {
                            foreach (GeometryComm geom in rack.Ducts)
                            {
                                if (geom.Size.Y.Value > vedheight)
                                {
                                    double change = geom.Size.Y.Value - vedheight;
                                    geom.Size.Y.Value = vedheight;
                                    geom.Transform.Translation.Y.Value -= change * 0.5;
                                }
                            }
                        }
                    }
                }
            }

            base.repair(data, context);
        }

        /// <summary>
        /// Rotates the row about the vertical axis by 90, 270 or 180 degrees. It then repairs, so
        /// snapping, clipping to the room and re-centring run on the new layout.
        /// </summary>
        [LaunchableMethod("RackRow")]
        public virtual void RotateRackRow(RotateDirection dir, ICommContext context)
        {
            CBTriple<double> rotVec = new CBTriple<double> {First = 0, Second = 1, Third = 0};
            switch(dir)
            {
                case RotateDirection.Clockwise:
                    this.rotateObject(rotVec, 90, context);
                    break;
                case RotateDirection.Counterclockwise:
                    this.rotateObject(rotVec, 270, context);
                    break;
                default:
                    this.rotateObject(rotVec, 180, context);
                    break;
                    
            }
            
            this.Repair(new Dictionary<string, object>(), context);
        }

        /// <summary>
        /// Turns the row's flow direction 90 degrees in the horizontal plane, keeps its Y, copies
        /// it to every rack and updates bounds. Row direction and rack sizes stay as they were.
        /// </summary>
        public void flow_dir(ICommContext context)
        {
            double X = this.FlowDirection.X.Value;
            double Y = this.FlowDirection.Y.Value;
            double Z = this.FlowDirection.Z.Value;
            CBPair<double, double> NewFlowDirection = NumericUtilities.RotatePair(new CBPair<double, double>(0, 0), new CBPair<double, double>(X, Z), 90);

            this.FlowDirection.X.Value = NewFlowDirection.First;
            this.FlowDirection.Y.Value = Y;
            this.FlowDirection.Z.Value = NewFlowDirection.Second;

            foreach (Rack rack in Racks)
            {                
                rack.FlowDirection.X.Value = this.FlowDirection.X.Value;
                rack.FlowDirection.Y.Value = this.FlowDirection.Y.Value;
                rack.FlowDirection.Z.Value = this.FlowDirection.Z.Value;
            }

            UpdateBounds(context);
        }

        /// <summary>
        /// Rotates the row and flow directions about the origin, the rack footprints about the
        /// row's pre-rotation centre, and rack children about their rack's origin, all in the X–Z
        /// plane.
        /// </summary>
        protected override void rotateObject(CBTriple<double> rotVec, double angle, ICommContext context)
        {
            // Returns early only when the angle is none of 90, 180 and 270 and, at the same time,
            // no axis component matches (0, 1, 0).
            if (angle != 90 && angle != 180 && angle != 270 && rotVec.First != 0 && rotVec.Second != 1 && rotVec.Third != 0)
            {
                return;
            }

            // Row centre before rotation; every rack corner turns about this point.
            CBPair<double, double> original = new CBPair<double, double>(this.Transform.Translation.X.Value, this.Transform.Translation.Z.Value);

            //Set Row Alignment
            double X = this.RowDirection.X.Value;
            double Y = this.RowDirection.Y.Value;
            double Z = this.RowDirection.Z.Value;
            CBPair<double, double> NewRowDirection = NumericUtilities.RotatePair(new CBPair<double, double>(0, 0), new CBPair<double, double>(X, Z), angle);
            this.RowDirection.X.Value = NewRowDirection.First;
            this.RowDirection.Y.Value = Y;
            this.RowDirection.Z.Value = NewRowDirection.Second;

            //Set Flow Direction
            double XFlow = this.FlowDirection.X.Value;
            double YFlow = this.FlowDirection.Y.Value;
            double ZFlow = this.FlowDirection.Z.Value;
            CBPair<double, double> NewFlowDirection = NumericUtilities.RotatePair(new CBPair<double, double>(0, 0), new CBPair<double, double>(XFlow, ZFlow), angle);

            this.FlowDirection.X.Value = NewFlowDirection.First;
            this.FlowDirection.Y.Value = YFlow;
            this.FlowDirection.Z.Value = NewFlowDirection.Second;

            foreach (Rack rack in Racks)
            {
                // Each rack's four footprint corners are rotated, and their axis-aligned box gives
                // the new size and centre, so a quarter turn swaps the X and Z extents. Example: a
                // 2 × 1 rack becomes 1 × 2.
                List<CBPair<double, double>> allUnitEdges = new List<CBPair<double, double>>()
                    {
                        NumericUtilities.RotatePair(original, new CBPair<double, double>(rack.Transform.Translation.X.Value - (rack.Size.X.Value * 0.5), rack.Transform.Translation.Z.Value - (rack.Size.Z.Value * 0.5)), angle),
                        NumericUtilities.RotatePair(original, new CBPair<double, double>(rack.Transform.Translation.X.Value + (rack.Size.X.Value * 0.5), rack.Transform.Translation.Z.Value - (rack.Size.Z.Value * 0.5)), angle),
                        NumericUtilities.RotatePair(original, new CBPair<double, double>(rack.Transform.Translation.X.Value + (rack.Size.X.Value * 0.5), rack.Transform.Translation.Z.Value + (rack.Size.Z.Value * 0.5)), angle),
                        NumericUtilities.RotatePair(original, new CBPair<double, double>(rack.Transform.Translation.X.Value - (rack.Size.X.Value * 0.5), rack.Transform.Translation.Z.Value + (rack.Size.Z.Value * 0.5)), angle)
                    };

                CBPair<double, double> minUnitEdge = allUnitEdges[0];
                CBPair<double, double> maxUnitEdge = allUnitEdges[0];
                foreach (CBPair<double, double> cbItem in allUnitEdges)
                {
                    if (minUnitEdge.First > cbItem.First)
                        minUnitEdge.First = cbItem.First;
                    if (minUnitEdge.Second > cbItem.Second)
                        minUnitEdge.Second = cbItem.Second;
                    if (maxUnitEdge.First < cbItem.First)
                        maxUnitEdge.First = cbItem.First;
                    if (maxUnitEdge.Second < cbItem.Second)
                        maxUnitEdge.Second = cbItem.Second;
                }

                //Set unit size and Location through min left bottom end corner and max right top end corner.
                rack.Size.X.Value = maxUnitEdge.First - minUnitEdge.First;
                rack.Size.Z.Value = maxUnitEdge.Second - minUnitEdge.Second;
                rack.Transform.Translation.X.Value = minUnitEdge.First + rack.Size.X.Value * 0.5;
                rack.Transform.Translation.Z.Value = minUnitEdge.Second + rack.Size.Z.Value * 0.5;

                rack.FlowDirection.X.Value = this.FlowDirection.X.Value;
                rack.FlowDirection.Y.Value = this.FlowDirection.Y.Value;
                rack.FlowDirection.Z.Value = this.FlowDirection.Z.Value;

                //Rotate Cutout
                if (angle == 90 || angle == 180 || angle == 270)
                {
                    // Children are rotated only for quarter and half turns. Cutouts and ducts swap
                    // X and Z size except at 180 degrees, and their positions turn about (0, 0),
                    // the rack's own origin.
                    foreach (Cutout c in rack.Cutouts)
                    {
                        double xy = c.Size.X.Value;
                        if (angle != 180)
                        {
                            c.Size.X.Value = c.Size.Z.Value;
                            c.Size.Z.Value = xy;
                        }

                        CBPair<double, double> cutoutPosition = new CBPair<double, double>(c.Transform.Translation.X.Value, c.Transform.Translation.Z.Value);
                        CBPair<double, double> rotatedCutoutPosition = NumericUtilities.RotatePair(new CBPair<double, double>(0, 0), cutoutPosition, angle);

                        c.Transform.Translation.X.Value = rotatedCutoutPosition.First;
                        c.Transform.Translation.Z.Value = rotatedCutoutPosition.Second;
                    }

                    foreach (IGeometryComm d in rack.Ducts)
                    {
                        double xy = d.Size.X.Value;
                        if (angle != 180)
                        {
                            d.Size.X.Value = d.Size.Z.Value;
                            d.Size.Z.Value = xy;
                        }

                        CBPair<double, double> ductPosition = new CBPair<double, double>(d.Transform.Translation.X.Value, d.Transform.Translation.Z.Value);
                        CBPair<double, double> rotatedDuctPosition = NumericUtilities.RotatePair(new CBPair<double, double>(0, 0), ductPosition, angle);

                        d.Transform.Translation.X.Value = rotatedDuctPosition.First;
                        d.Transform.Translation.Z.Value = rotatedDuctPosition.Second;
                    }

                    // Servers take the rack's new X and Z size and its axis. Type "Server" gets
                    // the rack's flow direction and "ServerGap" its front direction; other types
                    // get no direction.
                    foreach(ServerBase server in rack.Servers)
                    {
                        server.Size.X.Value = rack.Size.X.Value;
                        server.Size.Z.Value = rack.Size.Z.Value;
                        server.Transform.Axis.X.Value = rack.Transform.Axis.X.Value;
                        server.Transform.Axis.Y.Value = rack.Transform.Axis.Y.Value;
                        server.Transform.Axis.Z.Value = rack.Transform.Axis.Z.Value;

                        if (server.Type == "Server")
                        {
                            Server tempServer = (Server)server;
                            tempServer.FlowDirection.X.Value = rack.FlowDirection.X.Value;
                            tempServer.FlowDirection.Y.Value = rack.FlowDirection.Y.Value;
                            tempServer.FlowDirection.Z.Value = rack.FlowDirection.Z.Value;
                        }
                        else if (server.Type == "ServerGap")
                        {
                            ServerGap tempGap = (ServerGap)server;
                            tempGap.FrontDirection.X.Value = rack.FlowDirection.X.Value;
                            tempGap.FrontDirection.Y.Value = rack.FlowDirection.Y.Value;
                            tempGap.FrontDirection.Z.Value = rack.FlowDirection.Z.Value;
                        }
                    }
                }
            }

            UpdateBounds(context);
        }

        /// <summary>
        /// Swaps X and Z of the flow direction, the row direction and every rack's size, turning an
        /// X row into a Z row. Rack positions and rack flow directions are not changed. Example:
        /// row (1,0,0) and flow (0,0,1) become (0,0,1) and (1,0,0).
        /// </summary>
        [LaunchableMethod("RackRow")]
        public virtual void SwapAlignment(ICommContext context)
        {
            // A flow with no horizontal component (X and Z both close to 0) returns without
            // changes.
            if (NumericUtilities.CompareIsClose(FlowDirection.X.Value, 0) && NumericUtilities.CompareIsClose(FlowDirection.Z.Value, 0))
            {
                return;
            }

            double temp = FlowDirection.Z.Value;
            FlowDirection.Z.Value = FlowDirection.X.Value;
            FlowDirection.X.Value = temp;
            temp = RowDirection.Z.Value;
            RowDirection.Z.Value = RowDirection.X.Value;
            RowDirection.X.Value = temp;
            foreach (Rack rack in Racks)
            {
                temp = rack.Size.Z.Value;
                rack.Size.Z.Value = rack.Size.X.Value;
                rack.Size.X.Value = temp;
            }
        }

        /// <summary>
        /// Negates the row's flow direction only; racks keep their own FlowDirection.
        /// </summary>
        [LaunchableMethod("RackRow")]
        public virtual void ReverseFlowDirection(ICommContext context)
        {
            FlowDirection.X.Value *= -1;
            FlowDirection.Y.Value *= -1;
            FlowDirection.Z.Value *= -1;
        }

        /// <summary>
        /// Negates the row direction without moving racks; later AddRack, ResetRackPositions and
        /// GetRackRowStartEdge calls use the new sign.
        /// </summary>
        [LaunchableMethod("RackRow")]
        public virtual void ReverseRowDirection(ICommContext context)
        {
            RowDirection.X.Value *= -1;
            RowDirection.Y.Value *= -1;
            RowDirection.Z.Value *= -1;
        }

        #endregion

        #region Table Helpers

        protected override List<string> getFilterFields()
        {
            return new List<string>{ "Type", "FlowType", "MakerName"};
        }

        /// <summary>
        /// Extends the base list with property names, atom keys as registered in the constructor,
        /// and dotted sub-fields such as "Size.X".
        /// </summary>
        protected override List<string> getListableFields()
        {
            List<string> fields = base.getListableFields();
            fields.Add("GUID");
            fields.Add("MakerName");
            fields.Add("ModelName");
            fields.Add("Flow Rate Per Rack");
            fields.Add("FlowType");
            fields.Add("Vertical Exhaust Duct");
            fields.Add("Heat Load");
            fields.Add("Temperature Rise Expected");
            fields.Add("Size.X");
            fields.Add("Size.Z");
            fields.Add("Size.Y");
            fields.Add("Flow Direction.X");
            fields.Add("Flow Direction.Z");
            return fields;
        }

        /// <summary>
        /// Type and flow type only.
        /// </summary>
        protected override List<string> getWhereByFields()
        {
            return new List<string>{"Type", "FlowType"};
        }

        protected override List<string> getWhereByColumnFields()
        {
            List<string> fields = base.getWhereByColumnFields();
            fields.Add("MakerName");
            fields.Add("ModelName");
            fields.Add("Flow Rate Per Rack");
            fields.Add("Heat Load");
            fields.Add("FlowType");
            fields.Add("Vertical Exhaust Duct");
            fields.Add("Temperature Rise Expected");
            fields.Add("Size.X");
            fields.Add("Size.Z");
            fields.Add("Size.Y");
            fields.Add("Flow Direction.X");
            fields.Add("Flow Direction.Z");
            return fields;
        }

        #endregion

        /// <summary>
        /// Defers entirely to the base class.
        /// </summary>
        protected override void updateGeometryFollowingState(List<string> guids, string parent, ICommContext context)
        {
            base.updateGeometryFollowingState(guids, parent, context);
        }

        /// <summary>
        /// Offset built from constants: TileXZOffset on X and Z, TileOffset on Y.
        /// </summary>
        public override CBTriple<double> GetVisualTranslationOffset(ICommContext context)
        {
            return new CBTriple<double>(CoolSimConstants.Instance.TileXZOffset.Value, CoolSimConstants.Instance.TileOffset.Value, CoolSimConstants.Instance.TileXZOffset.Value);
        }

        #region Overriden methods
        /// <summary>
        /// A leading space followed by the DefaultRackCount atom's own string form.
        /// </summary>
        public override string ToString()
        {
            return " " + DefaultRackCount;
        }

        /// <summary>
        /// Two rows compare on maker and model.
        /// </summary>
        protected override List<string> getComparableProperties()
        {
            return new List<string> { "MakerName", "ModelName" };
        }
        #endregion
        #region Recalculations

        /// <summary>
        /// Pushes the row's heat load, expected rise and liquid share into every rack and computes
        /// each rack's airflow from them. Nothing happens when individual specification is on.
        /// </summary>
        public void RefreshRackValue(Room room)
        {
            if (IndividualRackSpecification.Value)
            {
                return;
            }

            double calculatedFlowRate = 0;
            double Airdensity = room.Density.Value;
            double SpecificHeat = CoolSimConstants.Instance.SpecificHeatConstanat.Value;

            foreach (Rack rack in Racks)
            {
                rack.HeatLoad.Value = HeatLoad.Value;
                rack.TempRiseExpected.Value = TempRiseExpected.Value;
                rack.HeatRejectedByLiquid.Value = HeatRejectedByLiquid.Value;
                // Air-side heat = load × (1 - percent / 100). Example: 4000 with 25 percent liquid
                // gives 3000.
                double HeatLoadbeforeRejectedbyliquid = (rack.HeatLoad.Value) - (rack.HeatLoad.Value / 100) * (rack.HeatRejectedByLiquid.Value);
                // Flow = air heat / (density × specific heat × rise), rounded to 6 decimals.
                // Example: density 1.2, specific heat 1005 and rise 11.11 give 3000 / 13398.66 ≈
                // 0.223903. A rise of 0 makes the double division infinite, or NaN when the air
                // heat is also 0.
                rack.FlowRate.Value = System.Math.Round((HeatLoadbeforeRejectedbyliquid) / (Airdensity * SpecificHeat * rack.TempRiseExpected.Value), 6);
                calculatedFlowRate = rack.FlowRate.Value;
            }
            // Every rack received the same inputs, so the last computed value stands for all of
            // them; an empty row sets 0.
            this.FlowRatePerRack.Value = calculatedFlowRate;
        }

        /// <summary>
        /// Sum of the racks' heat loads; 0 for no racks.
        /// </summary>
        public double OverAllHeatLoadValue()
        {
            double overallheatload = 0;
            foreach (Rack rack in Racks)
            {
                overallheatload += rack.HeatLoad.Value;
            }
            return overallheatload;
        }

        /// <summary>
        /// Sum of the racks' flow rates; 0 for no racks.
        /// </summary>
        public double OverAllFlowRateValue()
        {
            double overallflowload = 0;
            foreach (Rack rack in Racks)
            {
                overallflowload += rack.FlowRate.Value;
            }
            return overallflowload;
        }

        #endregion
    }
}

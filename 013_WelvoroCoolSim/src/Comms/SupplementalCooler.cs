/*
 * Models a supplemental cooling unit as an extruded polygon block that carries inlet and outlet
 * planes, cooling-specification values and a container of child coolers. The constructor registers
 * every keyed entry that the typed properties later read. Geometry comes from three builders.
 * RefreshFromLegacy fills vertices, inlets and outlets from a legacy record. CreateDefaultSupCool
 * configures a passed-in cooler from this object's make and model through createXDV or createXDO,
 * and ChangeType rebuilds this object through those same two methods. UpdateEngine turns the
 * stored vertices, transform and planes into graphics objects, while repair, RotateSupCool and
 * rotateObject reorient and clamp the unit inside its room.
 */
using System;
using System.Collections.Generic;

using Welvoro.Comm;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Utils;

using Welvoro.Graphics.Base;

namespace Welvoro.CoolSim.Comms
{
    /// <summary>
    /// Every value lives as a named entry in the base container, so each property below is a keyed
    /// lookup followed by an as cast. If an entry holds a different type than the property expects,
    /// the cast yields null and the caller fails when it dereferences the result.
    /// </summary>
    public class SupplementalCooler : CoolSimPolygonBlock
    {
        /// <summary>
        /// Turn choices for RotateSupCool. Clockwise maps to 90 degrees and Counterclockwise to
        /// 270. Flip, like any other value, maps to 180.
        /// </summary>
        public enum RotateDirection
        {
            Clockwise = 0,
            Counterclockwise = 1,
            Flip = 2,
        }

        /// <summary>
        /// Set by CreateDefaultSupCool to the cooler it has just configured. No other method in
        /// this class writes it.
        /// </summary>
        public SupplementalCooler MyObject
        {
            get;set;
        }
        
        /// <summary>
        /// Make is compared against exact string literals in UpdateEngine, CreateDefaultSupCool,
        /// ChangeType, BindCoolingSpecification and rotateObject, so the stored text must match
        /// them character for character. The setter writes value.ToString() into the existing entry
        /// rather than replacing that entry.
        /// </summary>
        public StringComm Make
        {
            get { return this["Make"] as StringComm; }
            set { (this["Make"] as StringComm).Value = value.ToString(); }
        }

        /// <summary>
        /// The model string selects the hard-coded capacities and performance curves.
        /// BindCoolingSpecification replaces a model that its make does not accept with that make's
        /// first accepted model.
        /// </summary>
        public StringComm Model
        {
            get { return this["Model"] as StringComm; }
            set { (this["Model"] as StringComm).Value = value.ToString(); }
        }
        
        /// <summary>
        /// Holds ReturnSupply planes that UpdateEngine draws as children of the polygon. The
        /// builders clear this container and then append to it, so its entries are replaced on
        /// rebuild rather than edited in place.
        /// </summary>
        public IContainerComm Inlets
        {
            get { return this["Inlets"] as IContainerComm; }
        }

        public IContainerComm Outlets
        {
            get { return this["Outlets"] as IContainerComm; }
        }

        /// <summary>
        /// Set true whenever the flow normal is negative (NegativeX or NegativeZ extrusion) and
        /// false for a positive normal. RefreshFromLegacy, CreateDefaultSupCool and rotateObject
        /// each apply this rule.
        /// </summary>
        public BoolComm ReverseFlow
        {
            get { return this["Reverse Flow"] as BoolComm; }
        }

        public BoolComm FanStatus
        {
            get { return this["Fan Status"] as BoolComm; }
        }

        public BoolComm FanOn
        {
            get { return this["Fan On"] as BoolComm; }   
        }

        public BoolComm CoilOn
        {
            get { return this["Coil On"] as BoolComm; }   
        }

        /// <summary>
        /// Reads and writes the same Specification Method entry as SpecificationMethod, cast to and
        /// from the enum, so a change through either property is seen by both. The switches in this
        /// class treat 0 as cooling capacity, 1 as temperature drop, 2 as performance curve and 3
        /// as supply temperature.
        /// </summary>
        public SpecificationMethods Method
        {   
            get { return (SpecificationMethods)(this["Specification Method"] as IntegerComm).Value; }
            set { (this["Specification Method"] as IntegerComm).Value = (int)value; }
        }
        
        public DoubleComm FlowRate
        {
            get { return this["Flow Rate"] as DoubleComm; }
        }

        public IntegerComm SpecificationMethod
        {
            get { return this["Specification Method"] as IntegerComm; }
        }

        public DoubleComm ThermostatTemperature
        {
            get { return this["Thermostat Temperature"] as DoubleComm; }
        }

        public IntegerComm NumFans
        {
            get { return this["Number of Fans"] as IntegerComm; }
        }

        public IntegerComm Frequency
        {
            get { return this["Frequency"] as IntegerComm; }
        } 

        public DoubleComm CoolingCapacity
        {
            get { return this["Cooling Capacity"] as DoubleComm; }
        }

        /// <summary>
        /// setStateMap retags this entry from an absolute Temperature quantity to
        /// RelativeTemperature and converts its value the first time it sees the Temperature tag.
        /// </summary>
        public DoubleComm TempDrop
        {
            get { return this["Temperature Drop"] as DoubleComm; }
        }

        public DoubleComm SupplyTemp
        {
            get { return this["Supply Temperature"] as DoubleComm; }
        }

        public PerformanceData Performance
        {
            get { return this["Performance"] as PerformanceData; }
        }

        public BoolComm IndividualSpecification
        { 
            get { return this["Individual Specification"] as BoolComm;}
        }

        public IntegerComm FlowDirection
        {
            get { return this["Flow Direction"] as IntegerComm; }
        }

        /// <summary>
        /// Unit vector along which the units of a row are laid out. It is set to (1,0,0) or (0,0,1)
        /// by RefreshFromLegacy, CreateDefaultSupCool and rotateObject. RefreshFromLegacy scales it
        /// by the extrusion length to offset each unit in the row.
        /// </summary>
        public TripletComm RowDirection
        {
            get { return this["Row Direction"] as TripletComm; }
        }

        /// <summary>
        /// Child coolers appended by CreateDefaultSupCool. ChangeType and rotateObject cast
        /// Coolers.GetParentGeometry back to SupplementalCooler, so that parent must be a
        /// SupplementalCooler or those casts throw.
        /// </summary>
        public SupplementalCoolingContainer Coolers
        {
            get { return this["Coolers"] as SupplementalCoolingContainer; }
            set { this["Coolers"] = value; }
        } 

        /// <summary>
        /// Registers the entries the properties read and tags measured values with a quantity,
        /// which is what later unit parsing and conversion key on. The defaults are fan off, coil
        /// on, specification method 3 (supply temperature), thermostat parsed from "75 F" and
        /// supply temperature parsed from "55 F".
        /// </summary>
        public SupplementalCooler(): base()
        {
            this.Add("Make", new StringComm());
            this.Add("Model", new StringComm());
            this.Add("Fan On", new BoolComm(false));
            this.Add("Coil On", new BoolComm(true));
            this.Add("Inlets", new SupplyReturnContainer());
            this.Add("Outlets", new SupplyReturnContainer());
            this.Add("Reverse Flow", new BoolComm());
            this.Add("Fan Status", new BoolComm());
            this.Add("Row Direction", new TripletComm());
            this.Add("Flow Rate", new DoubleComm() { Quantity = "VolumeFlowRate" });
            this.Add("Specification Method", new IntegerComm(3));
            this.Add("Number of Fans", new IntegerComm());
            this.Add("Frequency", new IntegerComm());
            // The 25.0 passed to the constructor is overwritten by ValueFromString, so the
            // effective default comes from the unit-tagged string. Quantity is assigned before
            // parsing so that the string is read as a temperature.
            DoubleComm msg = new DoubleComm(25.0);
            msg.Quantity = "Temperature";
            msg.ValueFromString("75 F");
            this.Add("Thermostat Temperature", msg );
            this.Add("Cooling Capacity", new DoubleComm() { Quantity = "CoolingCapacity" });
            this.Add("Temperature Drop", new DoubleComm() { Quantity = "RelativeTemperature" });
            DoubleComm supplyTemp = new DoubleComm();
            supplyTemp.Quantity = "Temperature";
            supplyTemp.ValueFromString("55 F");
            this.Add("Supply Temperature", supplyTemp);
            this.Add("Performance", new PerformanceData());
            this.Add("LocalVertices", new PairCommListComm());
            this.Add("Coolers", new SupplementalCoolingContainer());
        }


        /// <summary>
        /// Runs after the base state map. It converts a Temperature Drop that is still tagged as an
        /// absolute Temperature into a RelativeTemperature value. The quantity test makes this a
        /// one-time change: once the tag is rewritten at the end, every later call returns at the
        /// test.
        /// </summary>
        protected override void setStateMap(StateBuilder builder, Dictionary<string, object> stateMap, IReporter reporter, ICommContext context)
        {
            base.setStateMap(builder, stateMap, reporter, context);

            DoubleComm TD = TempDrop;
            if (TD.Quantity != "Temperature")
                return;
            // Preferred temperature units come from the main application when there is one. A null
            // context, a null application or an empty answer all fall back to "F".
            string units = (context != null)
                ? context.CurrentMainApplication?.GetPreferredUnitsForQuantity("Temperature", context)
                : null;
            if (string.IsNullOrEmpty(units))
                units = "F";

            // DropKelvin receives the stored number with two converters. The first renders an
            // absolute kelvin value in the chosen units, and the second reads a number in those
            // units as a relative temperature back into kelvin. For Fahrenheit or Celsius the
            // absolute form carries an offset that the relative form lacks, so the two lambdas are
            // not inverses of each other.
            var um = Welvoro.Comm.Singletons.UnitsManager.Instance;
            TD.Value = SupplementalCoolerDrop.DropKelvin(
                TD.Value,
                (k) => um.ConvertDouble(k, "Temperature", "K", units),
                (shown) => um.ConvertDouble(shown, "RelativeTemperature", units, "K")
            );

            // Must stay after the conversion. If the quantity were left as Temperature, every
            // later call would pass the test and convert the already converted value again.
            TD.Quantity = "RelativeTemperature";
        }


        /// <summary>
        /// Takes the 2D bounding box of the polygon's vertices and writes it into Size, putting the
        /// extrusion length on the axis the polygon is pushed along. For Z and NEG_Z, Size becomes
        /// (length, X extent, Y extent). For X and NEG_X, it becomes (Y extent, X extent, length).
        /// Any other axis leaves Size unchanged. Example: the eight-vertex outline spans X 0 to
        /// 0.3556 and Y 0 to 0.9906, so on axis Z with length 0.6096 Size becomes (0.6096, 0.3556,
        /// 0.9906).
        /// </summary>
        private void findSmalestLargestAndsetSize(PolygonObject go)
        {
            PairComm smallest = new PairComm();
            PairComm largest = new PairComm();
            // The bounds start at the opposite float extremes so that the first vertex sets all
            // four. With no vertices they stay there, and both differences come out negative.
            float smallestX = float.MaxValue;
            float largestX = float.MinValue;
            float smallestY = float.MaxValue;
            float largestY = float.MinValue;
            for(int i = 0; i < go.VertexCount; i++)
            {
                Vec2<float> vec = go.GetVertex(i);
                if(vec.X < smallestX) smallestX = vec.X;
                if(vec.X > largestX) largestX = vec.X;
                if(vec.Y < smallestY) smallestY = vec.Y;
                if(vec.Y > largestY) largestY = vec.Y;
            }
            float diffX = largestX - smallestX;
            float diffY = largestY - smallestY;
            // The Z and NEG_Z branches are identical, and so are the X and NEG_X branches; only
            // the axis family decides which Size component receives the length.
            if(go.Axis == Welvoro.Graphics.Base.Axis.Z)
            {
                this.Size.X.Value = this.ExtrusionLength.Value;
                this.Size.Y.Value = diffX;
                this.Size.Z.Value = diffY;
            }
            else if(go.Axis == Welvoro.Graphics.Base.Axis.NEG_X)
            {
                this.Size.X.Value = diffY;
                this.Size.Y.Value = diffX;
                this.Size.Z.Value = this.ExtrusionLength.Value;
            }
            else if(go.Axis == Welvoro.Graphics.Base.Axis.NEG_Z)
            {
                this.Size.X.Value = this.ExtrusionLength.Value;
                this.Size.Y.Value = diffX;
                this.Size.Z.Value = diffY;
            }
            else if(go.Axis == Welvoro.Graphics.Base.Axis.X)
            {
                this.Size.X.Value = diffY;
                this.Size.Y.Value = diffX;
                this.Size.Z.Value = this.ExtrusionLength.Value;
            }
        }

        /// <summary>
        /// Rebuilds this cooler's graphics object from scratch: an extruded polygon from Vertices,
        /// with Transform and the display offset applied, plus one unfilled plane child per outlet
        /// and inlet. Nothing is drawn while the geometry is inactive or being edited. The object
        /// with this GUID is deleted just before the new one is created, so repeated calls replace
        /// the drawing rather than stacking copies.
        /// </summary>
        public override void UpdateEngine(ICommContext context, bool recurse)
        {
            if (!IsGeometryActive || IsEditing)
                return;

            // The display offset is added only to the drawn translation; Transform itself is not
            // modified.
            CBTriple<double> displayOffset = getDisplayOffset( context);
            // Each inlet and outlet plane is pushed this far along its own normal so that it sits
            // just off the face it marks instead of lying exactly on it.
            double normalOffset = 0.001;
          
            PolygonObject go = new PolygonObject();
            go.Name = this.Name;
            go.Color.Set(this.Color.R.Value, this.Color.G.Value, this.Color.B.Value, this.Color.A.Value);
            go.ScribeColor.Set(this.OutlineColor.R.Value, this.OutlineColor.G.Value, this.OutlineColor.B.Value, this.OutlineColor.A.Value);
            if(this.DrawOutline.Value == true)
            {
                go.Scribe = true;
            }

            if (Make.Value == "Liebert-XDV" && Vertices.Count > 8) // Ensure you don't get any XDO vertices for when converting an old file.
            {
                Vertices.Remove("Vertex 9");
                Vertices.Remove("Vertex 10");
                Vertices.Remove("Vertex 11");
                Vertices.Remove("Vertex 12");
                Vertices.Remove("Vertex 13");
            }

            // Vertices are copied in container order, which fixes the outline's point order.
            // Doubles are narrowed to float for the graphics layer.
            foreach (PairComm vec in Vertices)
            {
                go.AddVertex(new Vec2<float>(Convert.ToSingle(vec.X.Value), Convert.ToSingle(vec.Y.Value)));
            }

            go.Translation.Set(Transform.Translation.X.Value + displayOffset.First, Transform.Translation.Y.Value + displayOffset.Second, Transform.Translation.Z.Value + displayOffset.Third);
            go.Rotation.Set(Transform.Axis.X.Value, Transform.Axis.Y.Value, Transform.Axis.Z.Value, Transform.Angle.Value);
            go.Scale.Set(Transform.Scale.X.Value, Transform.Scale.Y.Value, Transform.Scale.Z.Value);
            // Length and Axis must be set on go before findSmalestLargestAndsetSize runs, because
            // that method switches on go.Axis and reads the vertices already added.
            go.Length = Convert.ToSingle(ExtrusionLength.Value);
            go.Axis = GeometryComm.GetGraphicsAxisDirection(ExtrusionAxis);
            // Allows text on all six faces of the extruded block.
            go.TextFaces = AlignFaces.Right | AlignFaces.Top | AlignFaces.Front | AlignFaces.Left | AlignFaces.Bottom | AlignFaces.Back;
            
            // Size is recomputed on every draw, so any Size set earlier by a builder is
            // overwritten here for the four supported axes.
            findSmalestLargestAndsetSize(go);

            // Each outlet becomes an unfilled plane named after the polygon with an " Outlet"
            // suffix. Its colours come from the shared colour table, and its normal is copied from
            // the outlet.
            foreach (ReturnSupply outlet in Outlets)
            {
                PlaneObject outletObject = new PlaneObject();

                // The plane's two sizes are the outlet's Size components that lie across its
                // normal. A normal near ±X uses Y and Z, near ±Y uses X and Z, and near ±Z uses X
                // and Y. Tilted normals such as (0, -0.78236, 0.6228) match none of the three
                // tests and fall to the last branch, which also uses X and Y.
                if (GeometryComm.compareIsClose(Math.Abs(outlet.Normal.X.Value), 1))
                {
                    outletObject.SizeX = Convert.ToSingle(outlet.Size.Y.Value);
                    outletObject.SizeZ = Convert.ToSingle(outlet.Size.Z.Value);
                }
                else if (GeometryComm.compareIsClose(Math.Abs(outlet.Normal.Y.Value), 1))
                {
                    outletObject.SizeX = Convert.ToSingle(outlet.Size.X.Value);
                    outletObject.SizeZ = Convert.ToSingle(outlet.Size.Z.Value);
                }
                else if (GeometryComm.compareIsClose(Math.Abs(outlet.Normal.Z.Value), 1))
                {
                    outletObject.SizeX = Convert.ToSingle(outlet.Size.X.Value);
                    outletObject.SizeZ = Convert.ToSingle(outlet.Size.Y.Value);
                }
                else
                {
                    outletObject.SizeX = Convert.ToSingle(outlet.Size.X.Value);
                    outletObject.SizeZ = Convert.ToSingle(outlet.Size.Y.Value);
                }
                outletObject.Name = go.Name + " Outlet";
            
                // Outlets read the "CRAC Return" and "CRAC Return Outline" entries from the
                // CoolSimColors singleton, while inlets below read the "CRAC Supply" pair.
                ColorComm color = Singletons.CoolSimColors.Instance["CRAC Return"];
                outletObject.Color.Set(color.R.Value, color.G.Value, color.B.Value, color.A.Value);
                
                color = Singletons.CoolSimColors.Instance["CRAC Return Outline"];
                outletObject.LineColor.Set(color.R.Value, color.G.Value, color.B.Value, color.A.Value);

                outletObject.Filled = false;
                outletObject.Normal.Set(outlet.Normal.X.Value, outlet.Normal.Y.Value, outlet.Normal.Z.Value);
                // Example: an outlet at (0, 0.127, 0.8382) with normal (0, -0.78236, 0.6228) gets
                // a plane at about (0, 0.12622, 0.83882) after the 0.001 push along its normal.
                outletObject.Translation.Set(
                    outlet.Transform.Translation.X.Value + normalOffset * outlet.Normal.X.Value,
                    outlet.Transform.Translation.Y.Value + normalOffset * outlet.Normal.Y.Value,
                    outlet.Transform.Translation.Z.Value + normalOffset * outlet.Normal.Z.Value);

                go.AddChild(outletObject);
            }

            // Mirrors the outlet loop, with the supply colours and an " Inlet" name suffix; the
            // size selection rules are identical.
            foreach (ReturnSupply inlet in Inlets)
            {
                PlaneObject inletObject = new PlaneObject();

                // Tilted inlet normals such as (0, -0.6653, 0.3348) are not close to 1 on any
                // axis, so they take the final branch and use Size X and Y.
                if (GeometryComm.compareIsClose(Math.Abs(inlet.Normal.X.Value), 1))
                {
                    inletObject.SizeX = Convert.ToSingle(inlet.Size.Y.Value);
                    inletObject.SizeZ = Convert.ToSingle(inlet.Size.Z.Value);
                }
                else if (GeometryComm.compareIsClose(Math.Abs(inlet.Normal.Y.Value), 1))
                {
                    inletObject.SizeX = Convert.ToSingle(inlet.Size.X.Value);
                    inletObject.SizeZ = Convert.ToSingle(inlet.Size.Z.Value);
                }
                else if(GeometryComm.compareIsClose(Math.Abs(inlet.Normal.Z.Value), 1))
                {
                    inletObject.SizeX = Convert.ToSingle(inlet.Size.X.Value);
                    inletObject.SizeZ = Convert.ToSingle(inlet.Size.Y.Value);
                }
                else
                {
                    inletObject.SizeX = Convert.ToSingle(inlet.Size.X.Value);
                    inletObject.SizeZ = Convert.ToSingle(inlet.Size.Y.Value);
                }
                inletObject.Name = go.Name + " Inlet";

                ColorComm color = Singletons.CoolSimColors.Instance["CRAC Supply"];
                inletObject.Color.Set(color.R.Value, color.G.Value, color.B.Value, color.A.Value);
        
                color = Singletons.CoolSimColors.Instance["CRAC Supply Outline"];
                inletObject.LineColor.Set(color.R.Value, color.G.Value, color.B.Value, color.A.Value);

                inletObject.Filled = false;
                inletObject.Normal.Set(inlet.Normal.X.Value, inlet.Normal.Y.Value, inlet.Normal.Z.Value);
                inletObject.Translation.Set(
                    inlet.Transform.Translation.X.Value + normalOffset * inlet.Normal.X.Value, 
                    inlet.Transform.Translation.Y.Value + normalOffset * inlet.Normal.Y.Value,
                    inlet.Transform.Translation.Z.Value + normalOffset * inlet.Normal.Z.Value);

                go.AddChild(inletObject);
            }

            // Deleting by GUID first keeps the engine from holding two objects for this cooler
            // once CreateObject registers the new one.
            GraphicsEngine.Delete(this.GUID);
            this.CreateObject(go);
        }

        /// <summary>
        /// Launchable entry point that forwards to addSupCooler, so both names end in
        /// CreateDefaultSupCool and give the same result.
        /// </summary>
        [LaunchableMethod("SupplementalCooler")]
        public virtual SupplementalCooler AddSupCooler(ICommContext context, IGeometryComm geom)
        {
			return addSupCooler(context, geom);
		}
		
        [LaunchableMethod("SupplementalCooler")]
        public virtual SupplementalCooler addSupCooler(ICommContext context, IGeometryComm geom)
        {      
            return CreateDefaultSupCool(geom, context);
        }

        [LaunchableMethod("Geometry")]
        public override void RefreshFromLegacy(ICommContext context)
        {
            // Archival items skip the existence test and keep their current name.
            if (IsArchivalItem == false)
            {
                IsGeometryActive = (Legacy["Sup Cool Group.SupCool Existence Flag"] as BoolComm).Value;
                IsGeometryVisible = (Legacy["Sup Cool Group.SupCool Visibility Flag"] as BoolComm).Value;
                string name = (Legacy["SupCool Name"] as StringComm).Value;
                // A record flagged absent, or one with no name, detaches this cooler from its
                // container and from its geometry parent and returns without rebuilding anything.
                // GeometryParent is cleared so later lookups no longer find the old parent.
                if (!IsGeometryActive || (string.IsNullOrEmpty(name)))
                {
                    this.RemoveFromParent();
                    if (!string.IsNullOrEmpty(this.GeometryParent))
                    {
                        this.GetGeometryParent(context).RemoveChildGeometry(this.GUID);
                        this.GeometryParent = "";
                    }

                    if (context.CurrentMainApplication.IsRunningInDebugMode(context))
                    {
                        // In debug mode a duplicate named with a " Copy" suffix is handed to the
                        // recycle library after the removal.
                        context.CurrentMainApplication.GetRecycleLibrary().RecycleObject((IGuidComm)this.Duplicate(this.Name + " Copy"), context);
                    }
                    return;
                }

                // The legacy name is kept when it is free; when the parent already contains it,
                // GetNextAvailableName supplies an alternative.
                this.Name = string.IsNullOrEmpty(name) ? this.Parent.GetNextAvailableName(getCommonName()) : (this.Parent.Contains(name) ? this.Parent.GetNextAvailableName(name) : name);
            }
            
            // supCool is the container that later supplies specification data, either as per-unit
            // modules or through dotted "Data." keys.
            IContainerComm supCool = Legacy["Sup Cool Group"] as IContainerComm;
            int flowDirection = (Legacy["SupCool Flow Direction"] as IntegerComm).Value;
            Vec3<double> normal = new Vec3<double>();
            int rowDirection = (Legacy["SupCool Alignment Direction"] as IntegerComm).Value;
            // Alignment code 0 lays the row along X with the flow normal along Z, and code 1 lays
            // it along Z with the normal along X. Flow direction 0 picks the positive normal and
            // any other value the negative one. Example: alignment 1 with flow direction 2 gives
            // RowDirection (0,0,1) and normal (-1,0,0).
            switch(rowDirection)
            {
                case 0:
                    RowDirection.X.Value = 1;
                    RowDirection.Y.Value = 0;
                    RowDirection.Z.Value = 0;
                    if(flowDirection == 0)
                        normal.Set(0, 0, 1);
                    else
                        normal.Set(0, 0, -1);
                    break;
                case 1:
                    RowDirection.X.Value = 0;
                    RowDirection.Y.Value = 0;
                    RowDirection.Z.Value = 1;
                    if(flowDirection == 0)
                        normal.Set(1, 0, 0);
                    else
                        normal.Set(-1, 0, 0);
                    break;
                default:
                    throw new NotImplementedException();
            }

            int coolersInRow = (Legacy["Number of SupCool Units in Row"] as IntegerComm).Value;
            // The factory creates a separate cooler here, and its only use below is to receive a
            // new GUID that is registered as a child geometry.
            IGeometryComm geom = CommFactory.GetComm(DefaultsStateApplier.GetFullTypeFromId("Welvoro_CoolSim_Comms_SupplementalCooler")) as IGeometryComm;
            List<string> coolerNames = new List<string>();
            // The loop body runs once with j = 0. As a result the name gets a "0" suffix, the row
            // offset is half an extrusion length, and the per-unit data label is plain "Data".
            for (int j = 0; j < 1; j++)
            {
                string name = (Legacy["SupCool Name"] as StringComm).Value;                
                Name = name + j;
                

                // Body colour channels come from the legacy record with alpha forced to 0.75,
                // while the outline colour comes from the shared "SupCool Outline" entry.
                Color.R.Value = ((Legacy["SupCool Color"] as ColorComm).R.Value);
                Color.G.Value = ((Legacy["SupCool Color"] as ColorComm).G.Value);
                Color.B.Value = ((Legacy["SupCool Color"] as ColorComm).B.Value);
                Color.A.Value = 0.75;
                ColorComm et = Singletons.CoolSimColors.Instance["SupCool Outline"];

                OutlineColor.R.Value = (et.R.Value);
                OutlineColor.G.Value = (et.G.Value);
                OutlineColor.B.Value = (et.B.Value);
                OutlineColor.A.Value = (et.A.Value);

                // Maps the normal to the extrusion axis: a positive normal keeps ReverseFlow false
                // and a negative one sets it true. Exact equality works here because the normal
                // was built from literal 0 and ±1 components above.
                if (normal.X == 1.0)
                {
                    ExtrusionAxis = AxisDirection.X;
                    ReverseFlow.Value = false;
                }
                else if (normal.X == -1.0)
                {
                    ExtrusionAxis = AxisDirection.NegativeX;
                    ReverseFlow.Value = true;
                }
                else if (normal.Z == 1.0)
                {
                    ExtrusionAxis = AxisDirection.Z;
                    ReverseFlow.Value = false;
                }
                else if (normal.Z == -1.0)
                {
                    ExtrusionAxis = AxisDirection.NegativeZ;
                    ReverseFlow.Value = true;
                }
                else
                {
                    throw new NotImplementedException("Unsupported SupCool Flow Direction");
                }

                // All three containers are cleared before the make switch, so the branches below
                // fill them from empty.
                int make = (Legacy["SupCool Make"] as IntegerComm).Value;
                int model = (Legacy["SupCool Model"] as IntegerComm).Value;
                Vertices.ClearAll();
                Inlets.ClearAll();
                Outlets.ClearAll();
                switch(make)
                {
                    case 0:
                        // Make code 0 builds an eight-vertex outline, 0.3556 wide and 0.9906 tall,
                        // extruded 0.6096, with one inlet and one tilted outlet. Model codes 0 and
                        // 1 choose the model string; any other code throws before geometry is
                        // touched.
                        Make.Value = "Liebert-XDV";
                        switch(model)
                        {
                            case 0:
                                Model.Value = "XDV8";
                                break;
                            case 1:
                                Model.Value = "XDV10";
                                break;
                            default:
                                throw new NotImplementedException();
                        }
                        ExtrusionLength.Value = 609.6/1000;
                        switch (ExtrusionAxis)
                        {
                            case AxisDirection.NegativeZ:
                                this.Transform.Translation.Z.Value += 1651/1000.0*0.6; // Translation.Z is essentially the same as 'Render Height'
                                break;
                            case AxisDirection.NegativeX:
                                // For negative axes the translation is pushed 0.9906, the full
                                // outline height, along that axis before the module start offset
                                // is added.
                                this.Transform.Translation.X.Value += 1651/1000.0*0.6;
                                break;
                        }
                        NumberOfVertices.Value = 8;
                        // outletSize is 1.651 × 0.6 = 0.9906, the outline's top edge. Vertices 3
                        // and 4 sit at that height, and the remaining vertices step down to 0.6858
                        // at X = 0.
                        double outletSize = 1651/1000.0*0.6;
                        Vertices.Add("vertex 1", new PairComm(0,0));
                        Vertices.Add("vertex 2", new PairComm(355.6/1000,0));

                        Vertices.Add("vertex 3", new PairComm(355.6/1000,outletSize));
                        Vertices.Add("vertex 4", new PairComm(254/1000.0,outletSize));
                        Vertices.Add("vertex 5", new PairComm(190.5/1000,914.4/1000));
                        Vertices.Add("vertex 6", new PairComm(127/1000.0,838.2/1000));
                        Vertices.Add("vertex 7", new PairComm(63.5/1000,762/1000.0));
                        Vertices.Add("vertex 8", new PairComm(0, 685.8/1000));


                        IContainerComm xdvModule = Legacy["XDV Module"] as IContainerComm;
                        // The module start coordinates and the row term are added to the existing
                        // translation, not assigned to it. Example: with j = 0 the row term is
                        // RowDirection × 0.6096 × 0.5, so row (1,0,0) and a start X of 2.0 raise
                        // the X translation by 2.3048.
                        this.Transform.Translation.X.Value += (xdvModule["XDV Start X"] as DoubleComm).Value + RowDirection.X.Value * (ExtrusionLength.Value*(j+.5));
                        this.Transform.Translation.Y.Value += (xdvModule["XDV Start Y"] as DoubleComm).Value + RowDirection.Y.Value * (ExtrusionLength.Value*(j+.5));
                        this.Transform.Translation.Z.Value += (xdvModule["XDV Start Z"] as DoubleComm).Value + RowDirection.Z.Value * (ExtrusionLength.Value*(j+.5));

                        // The single inlet faces against the flow normal and is 0.3556 tall. It
                        // spans the extrusion length along X for Z axes or along Z for X axes, and
                        // its centre sits at half its height, 0.1778.
                        ReturnSupply flow = new ReturnSupply();
                        flow.Name = "inlet_" + Name;
                        flow.Normal.X.Value = 0 - normal.X;
                        flow.Normal.Y.Value = 0 - normal.Y;
                        flow.Normal.Z.Value = 0 - normal.Z;
                        flow.Size.Y.Value = 355.6/1000;// 14.0 inches  to meters
                        switch (ExtrusionAxis)
                        {
                            case AxisDirection.NegativeZ: 
                            case AxisDirection.Z:
                                flow.Size.X.Value = ExtrusionLength.Value;
                                break;
                            case AxisDirection.X: 
                            case AxisDirection.NegativeX:
                                flow.Size.Z.Value = ExtrusionLength.Value;
                                break;
                        }
                        flow.Transform.Translation.X.Value = 0;
                        flow.Transform.Translation.Y.Value = 0.5 * flow.Size.Y.Value;
                        flow.Transform.Translation.Z.Value = 0;
                        Inlets.Add(flow);

                        // The single outlet is tilted: its normal has Y component -0.78236 and a
                        // horizontal part of ±0.6228 that takes the sign of the extrusion axis. It
                        // is raised 0.127 and set 0.8382 out along the axis. Its size is the
                        // extrusion length by 0.39676, with X and Y swapped for X axes.
                        ReturnSupply ret = new ReturnSupply();
                        ret.Name = "outlet_" + Name;
                        ret.Transform.Translation.Y.Value = 127.0/1000;

                        switch (ExtrusionAxis)
                        {
                            case AxisDirection.NegativeZ: 
                                ret.Size.X.Value = ExtrusionLength.Value;
                                ret.Size.Y.Value = 396.76/1000;
                                ret.Normal.X.Value = 0;
                                ret.Normal.Y.Value = -0.78236;
                                ret.Normal.Z.Value = -0.6228;
                                ret.Transform.Translation.X.Value = 0;
                                ret.Transform.Translation.Z.Value = -0.8382999999999999;
                                break;
                            case AxisDirection.Z: 
                                ret.Size.X.Value = ExtrusionLength.Value;
                                ret.Size.Y.Value = 396.76/1000;
                                ret.Normal.X.Value = 0;
                                ret.Normal.Y.Value = -0.78236;
                                ret.Normal.Z.Value = 0.6228;
                                ret.Transform.Translation.X.Value = 0;
                                ret.Transform.Translation.Z.Value = 0.8382;
                                break;
                            case AxisDirection.X: 
                                ret.Size.Y.Value = ExtrusionLength.Value;
                                ret.Size.X.Value = 396.76/1000;
                                ret.Normal.X.Value = 0.6228;
                                ret.Normal.Y.Value = -0.78236;
                                ret.Normal.Z.Value = 0;
                                ret.Transform.Translation.X.Value = 0.8382;
                                ret.Transform.Translation.Z.Value = 0;
                                break;
                            case AxisDirection.NegativeX: 
                                ret.Size.Y.Value = ExtrusionLength.Value;
                                ret.Size.X.Value = 396.76/1000;
                                ret.Normal.X.Value = -0.6228;
                                ret.Normal.Y.Value = -0.78236;
                                ret.Normal.Z.Value = 0;
                                ret.Transform.Translation.X.Value = -0.8382;
                                ret.Transform.Translation.Z.Value = 0;
                                break;
                        }
                        Outlets.Add(ret);

                        break;
                    case 1:
                        // Make code 1 builds a thirteen-vertex outline, 0.57149 wide and 1.8288
                        // tall, on the same 0.6096 extrusion. It is shifted 1.8288 along negative
                        // axes and gets two downward outlets and two tilted inlets.
                        Make.Value = "Liebert-XDO";
                        switch(model)
                        {
                            case 0:
                                Model.Value = "XDO16";
                                break;
                            case 1:
                                Model.Value = "XDO20";
                                break;
                            default:
                                throw new NotImplementedException();
                        }
                        ExtrusionLength.Value = 609.6/1000;
                        switch (ExtrusionAxis)
                        {
                            case AxisDirection.NegativeZ:
                                this.Transform.Translation.Z.Value += 1828.8/1000.0; // Translation.Z is essentially the same as 'Render Height'
                                break;
                            case AxisDirection.NegativeX:
                                this.Transform.Translation.X.Value += 1828.8/1000.0;
                                break;
                        }
                        NumberOfVertices.Value = 13;
                        
                        Vertices.Add("vertex 1", new PairComm(0,914.4/1000.0));
                        Vertices.Add("vertex 2", new PairComm(0,1219.2/1000.0));
                        Vertices.Add("vertex 3", new PairComm(76.2/1000.0,1219.2/1000.0));
                        Vertices.Add("vertex 4", new PairComm(76.2/1000.0,1447.8/1000.0));
                        Vertices.Add("vertex 5", new PairComm(158.79/1000.0,1447.8/1000.0));

                        Vertices.Add("vertex 6", new PairComm(350.51/1000.0,1828.8/1000.0));
                        Vertices.Add("vertex 7", new PairComm(571.49/1000.0,1828.8/1000.0));
                        Vertices.Add("vertex 8", new PairComm(571.49/1000.0,0));
                        Vertices.Add("vertex 9", new PairComm(350.51/1000.0,0));

                        Vertices.Add("vertex 10", new PairComm(158.79/1000.0,0.381));
                        Vertices.Add("vertex 11", new PairComm(76.2/1000.0,0.381));
                        Vertices.Add("vertex 12", new PairComm(76.2/1000.0,0.6096));
                        Vertices.Add("vertex 13", new PairComm(0,0.6096));


                        // The same additive placement as the first make, read from this make's
                        // module start entries.
                        IContainerComm xdoModule = Legacy["XDO Module"] as IContainerComm;
                        this.Transform.Translation.X.Value += (xdoModule["XDO Start X"] as DoubleComm).Value + RowDirection.X.Value * (ExtrusionLength.Value*(j+.5));
                        this.Transform.Translation.Y.Value += (xdoModule["XDO Start Y"] as DoubleComm).Value + RowDirection.Y.Value * (ExtrusionLength.Value*(j+.5));
                        this.Transform.Translation.Z.Value += (xdoModule["XDO Start Z"] as DoubleComm).Value + RowDirection.Z.Value * (ExtrusionLength.Value*(j+.5));

                        #region Outlet 1
                        // Both outlets face straight down and have zero height; each is 0.3048
                        // deep across the unit and the extrusion length along it. Outlet 1's
                        // centre is 0.5 × 0.3048 + 0.9144 = 1.0668 out along the axis, with the
                        // sign of the axis direction.
                        ret = new ReturnSupply();
                        ret.Name = "outlet_1_" + Name;

                        ret.Normal.X.Value = 0;
                        ret.Normal.Y.Value = -1;
                        ret.Normal.Z.Value = 0;

                        ret.Size.Y.Value = 0;
                        switch (ExtrusionAxis)
                        {
                            case AxisDirection.NegativeZ:
                                ret.Size.X.Value = ExtrusionLength.Value;
                                ret.Size.Z.Value = 0.3048;   // 12 Inches
                                ret.Transform.Translation.Z.Value = 0 - (0.5 * ret.Size.Z.Value + 0.9144);   // 36 Inches
                                break;
                            case AxisDirection.Z:
                                ret.Size.X.Value = ExtrusionLength.Value;
                                ret.Size.Z.Value = 0.3048;   // 12 Inches
                                ret.Transform.Translation.Z.Value = 0.5 * ret.Size.Z.Value + 0.9144;   // 36 Inches
                                break;
                            case AxisDirection.X:
                                ret.Size.X.Value = 0.3048;   // 12 Inches
                                ret.Size.Z.Value = ExtrusionLength.Value;
                                ret.Transform.Translation.X.Value = 0.5 * ret.Size.X.Value + 0.9144;   // 36 Inches
                                break;
                            case AxisDirection.NegativeX:
                                ret.Size.X.Value = 0.3048;   // 12 Inches
                                ret.Size.Z.Value = ExtrusionLength.Value;
                                ret.Transform.Translation.X.Value = 0 - (0.5 * ret.Size.X.Value + 0.9144);   // 36 Inches
                                break;
                        }
                        Outlets.Add(ret);
                        #endregion

                        #region Outlet 2
                        // Outlet 2 uses the same shape with a 0.6096 base, so its centre lands at
                        // 0.5 × 0.3048 + 0.6096 = 0.762 out along the axis.
                        ret = new ReturnSupply();
                        ret.Name = "outlet_2_" + Name;

                        ret.Normal.X.Value = 0;
                        ret.Normal.Y.Value = -1;
                        ret.Normal.Z.Value = 0;

                        ret.Size.Y.Value = 0;
                        switch (ExtrusionAxis)
                        {
                            case AxisDirection.NegativeZ:
                                ret.Size.X.Value = ExtrusionLength.Value;
                                ret.Size.Z.Value = 0.3048;   // 12 Inches
                                ret.Transform.Translation.Z.Value = 0 - (0.5 * ret.Size.Z.Value + 0.6096);   // 24 Inches
                                break;
                            case AxisDirection.Z:
                                ret.Size.X.Value = ExtrusionLength.Value;
                                ret.Size.Z.Value = 0.3048;   // 12 Inches
                                ret.Transform.Translation.Z.Value = 0.5 * ret.Size.Z.Value + 0.6096;   // 24 Inches
                                break;
                            case AxisDirection.X:
                                ret.Size.X.Value = 0.3048;   // 12 Inches
                                ret.Size.Z.Value = ExtrusionLength.Value;
                                ret.Transform.Translation.X.Value = 0.5 * ret.Size.X.Value + 0.6096;   // 24 Inches
                                break;
                            case AxisDirection.NegativeX:
                                ret.Size.X.Value = 0.3048;   // 12 Inches
                                ret.Size.Z.Value = ExtrusionLength.Value;
                                ret.Transform.Translation.X.Value = 0 - (0.5 * ret.Size.X.Value + 0.6096);   // 24 Inches
                                break;
                        }
                        Outlets.Add(ret);
                        #endregion

                        #region Inlet 1
                        // Both inlets are 0.42652 tall, raised 0.25465, and have normal Y -0.6653
                        // with a horizontal part of 0.3348. Inlet 1 sits 0.1905 out along the
                        // axis, and its horizontal normal points back against the axis sign.
                        flow = new ReturnSupply();
                        flow.Name = "inlet_1_" + Name;
                        flow.Size.Z.Value = 0;
                        switch (ExtrusionAxis)
                        {
                            case AxisDirection.NegativeZ: 
                                // Size:
                                flow.Size.X.Value = ExtrusionLength.Value;
                                flow.Size.Y.Value = 0.42652; // 16.79 inches

                                // Rotation:
                                flow.Normal.X.Value = 0;
                                flow.Normal.Y.Value = -.6653;
                                flow.Normal.Z.Value = .3348;
                                
                                // Translation:
                                flow.Transform.Translation.Y.Value = 0.25465;
                                flow.Transform.Translation.Z.Value = -0.1905;        // 7.5 Inches
                                break;
                            case AxisDirection.Z: 
                                // Size:
                                flow.Size.X.Value = ExtrusionLength.Value;
                                flow.Size.Y.Value = 0.42652; // 16.79 inches
                                flow.Normal.X.Value = 0;
                                flow.Normal.Y.Value = -.6653;
                                flow.Normal.Z.Value = -.3348;
                                
                                // Translation:
                                flow.Transform.Translation.Y.Value = 0.25465;
                                flow.Transform.Translation.Z.Value = 0.1905;        // 7.5 Inches
                                break;
                            case AxisDirection.X: 
                                // Size:
                                flow.Size.X.Value = 0.42652; // 16.79 inches
                                flow.Size.Y.Value = ExtrusionLength.Value;
                                flow.Normal.X.Value = -.3348;
                                flow.Normal.Y.Value = -.6653;
                                flow.Normal.Z.Value = 0;

                                // Translation:
                                flow.Transform.Translation.Y.Value = 0.25465;
                                flow.Transform.Translation.X.Value = 0.1905;        // 7.5 Inches
                                break;
                            case AxisDirection.NegativeX: 
                                // Size:
                                flow.Size.X.Value = 0.42652; // 16.79 inches
                                flow.Size.Y.Value = ExtrusionLength.Value;
                                flow.Normal.X.Value = .3348;
                                flow.Normal.Y.Value = -.6653;
                                flow.Normal.Z.Value = 0;
                                
                                // Translation:
                                flow.Transform.Translation.Y.Value = 0.25465;
                                flow.Transform.Translation.X.Value = -0.1905;        // 7.5 Inches
                                break;
                        }
                        Inlets.Add(flow);
                        #endregion

                        #region Inlet 2
                        // Inlet 2 sits 1.6383 out along the axis, and its horizontal normal has
                        // the opposite sign to inlet 1's, so the two inlets face each other across
                        // the unit.
                        flow = new ReturnSupply();
                        flow.Name = "inlet_2_" + Name;
                        flow.Size.Z.Value = 0;
                        switch (ExtrusionAxis)
                        {
                            case AxisDirection.NegativeZ: 
                                // Size:
                                flow.Size.X.Value = ExtrusionLength.Value;
                                flow.Size.Y.Value = 0.42652; // 16.79 inches

                                // Rotation:
                                flow.Normal.X.Value = 0;
                                flow.Normal.Y.Value = -.6653;
                                flow.Normal.Z.Value = -.3348;
                                
                                // Translation:
                                flow.Transform.Translation.Y.Value = 0.25465;
                                flow.Transform.Translation.Z.Value = -1.6383;      // 64.5 Inches

                                break;
                            case AxisDirection.Z: 
                                // Size:
                                flow.Size.X.Value = ExtrusionLength.Value;
                                flow.Size.Y.Value = 0.42652; // 16.79 inches
                                flow.Normal.X.Value = 0;
                                flow.Normal.Y.Value = -.6653;
                                flow.Normal.Z.Value = .3348;
                                
                                // Translation:
                                flow.Transform.Translation.Y.Value = 0.25465;
                                flow.Transform.Translation.Z.Value = 1.6383;
                                break;
                            case AxisDirection.X: 
                                // Size:
                                flow.Size.X.Value = 0.42652; // 16.79 inches
                                flow.Size.Y.Value = ExtrusionLength.Value;
                                flow.Normal.X.Value = .3348;
                                flow.Normal.Y.Value = -.6653;
                                flow.Normal.Z.Value = 0;

                                // Translation:
                                flow.Transform.Translation.Y.Value = 0.25465;
                                flow.Transform.Translation.X.Value = 1.6383;
                                break;
                            case AxisDirection.NegativeX: 
                                // Size:
                                flow.Size.X.Value = 0.42652; // 16.79 inches
                                flow.Size.Y.Value = ExtrusionLength.Value;
                                flow.Normal.X.Value = -.3348;
                                flow.Normal.Y.Value = -.6653;
                                flow.Normal.Z.Value = 0;
                                
                                // Translation:
                                flow.Transform.Translation.Y.Value = 0.25465;
                                flow.Transform.Translation.X.Value = -1.6383;
                                break;
                        }
                        Inlets.Add(flow);
                        #endregion

                        break;
                    default:
                        throw new NotImplementedException();
                }
                // The individual flag chooses between a per-unit module labelled "Data", "Data 1"
                // and so on, and the shared "Data." entries. With j = 0 the per-unit label is
                // plain "Data".
                bool indiv = (Legacy["SupCool Individual Specification Flag"] as BoolComm).Value;
                // The stored method code is taken verbatim. A value outside 0 to 3 matches no case
                // below and leaves capacity, drop, curve and supply temperature untouched.
                SpecificationMethod.Value = (Legacy["SupCool Cooling Specification Method"] as IntegerComm).Value;

                switch ((Int32)SpecificationMethod.Value)
                {
                    case 0: // Cooling Capacity
                        {
                            if (indiv)
                            {
                                string label = "Data";
                                if (j > 0)
                                    label += " " + j;
                                IContainerComm module = supCool[label] as IContainerComm;
                                // Value, Quantity and PreferredUnits are copied together so the
                                // number keeps the quantity and display units it had in the legacy
                                // record.
                                CoolingCapacity.Value = (module["SupCool Cooling Capacity"] as DoubleComm).Value;
                                CoolingCapacity.Quantity = (module["SupCool Cooling Capacity"] as DoubleComm).Quantity;
                                CoolingCapacity.PreferredUnits = (module["SupCool Cooling Capacity"] as DoubleComm).PreferredUnits;
                            }
                            else
                            {
                                // The shared path reads the same three fields through one dotted
                                // key per field.
                                CoolingCapacity.Value = (supCool["Data.SupCool Cooling Capacity"] as DoubleComm).Value;
                                CoolingCapacity.Quantity = (supCool["Data.SupCool Cooling Capacity"] as DoubleComm).Quantity;
                                CoolingCapacity.PreferredUnits = (supCool["Data.SupCool Cooling Capacity"] as DoubleComm).PreferredUnits;
                            }
                            break;
                        }
                        
                    case 1: // Relative Temp
                        {
                            if (indiv)
                            {
                                string label = "Data";
                                if (j > 0)
                                    label += " " + j;
                                IContainerComm module = supCool[label] as IContainerComm;
                                TempDrop.Value = (module["SupCool Temperature Drop"] as DoubleComm).Value;
                                TempDrop.Quantity = (module["SupCool Temperature Drop"] as DoubleComm).Quantity;
                                TempDrop.PreferredUnits = (module["SupCool Temperature Drop"] as DoubleComm).PreferredUnits;
                            }
                            else
                            {
                                TempDrop.Value = (supCool["Data.SupCool Temperature Drop"] as DoubleComm).Value;
                                TempDrop.Quantity = (supCool["Data.SupCool Temperature Drop"] as DoubleComm).Quantity;
                                TempDrop.PreferredUnits = (supCool["Data.SupCool Temperature Drop"] as DoubleComm).PreferredUnits;
                            }
                            break;
                        }
                        
                    // Reads the first module unless the individual flag is set and j > 0. Flow
                    // rate, method and thermostat setting are copied first, then the existing
                    // points are cleared and replaced.
                    case 2: // Performance Curve
                        {
                            string label = "Data";
                            if(indiv && j > 0)
                                label += " " + j;
                            IContainerComm sourceModule = supCool[label] as IContainerComm;
                            IContainerComm sourceContainer = sourceModule["SupCool Performance Curve Module"] as IContainerComm;
                            IContainerComm sourceData = sourceContainer["Performance Curve Data"] as IContainerComm;
                            int size = (sourceContainer["Number of Performance Curve"] as IntegerComm).Value;


                            Performance.Flowrate.Value = (sourceContainer["SupCool Performance Curve Flowrate"] as DoubleComm).Value;
                            Performance.Flowrate.Quantity = (sourceContainer["SupCool Performance Curve Flowrate"] as DoubleComm).Quantity;
                            Performance.Flowrate.PreferredUnits = (sourceContainer["SupCool Performance Curve Flowrate"] as DoubleComm).PreferredUnits;

                            Performance.Method = (PerformanceDataMethod)(sourceContainer["SupCool Performance Curve Method"] as IntegerComm).Value;

                            Performance.ThermostatTemperature.Value = (sourceContainer["SupCool Performance Curve Thermostat Setting"] as DoubleComm).Value;
                            Performance.ThermostatTemperature.Quantity = (sourceContainer["SupCool Performance Curve Thermostat Setting"] as DoubleComm).Quantity;
                            Performance.ThermostatTemperature.PreferredUnits = (sourceContainer["SupCool Performance Curve Thermostat Setting"] as DoubleComm).PreferredUnits;

                            // Clearing first means the curve ends up with exactly the number of
                            // points the record declares.
                            Performance.DataPoints.Clear<PerformanceDataItem>();

                            
                            // Reads the declared number of items named "Data", "Data 1" and so on.
                            // Each holds five doubles at positions 0 to 4, copied into Data0 to
                            // Data4 with their preferred units. A count of 0 leaves the curve
                            // empty.
                            for (int i = 0; i < size; i++)
                            {
                                string dataName = "Data";
                                string itemName = "PerformanceDataItem";
                                if (i > 0)
                                {
                                    dataName += " " + i;
                                    itemName += " " + i;
                                }

                                IContainerComm dataItem = sourceData[dataName] as IContainerComm;
                                PerformanceDataItem newDataItem = new PerformanceDataItem();
                                
                                newDataItem.Name = itemName;
                                newDataItem.Method = Performance.Method;

                                newDataItem.Data0.Value = (dataItem[0] as DoubleComm).Value;
                                newDataItem.Data0.PreferredUnits = (dataItem[0] as DoubleComm).PreferredUnits;
                                newDataItem.Data1.Value = (dataItem[1] as DoubleComm).Value;
                                newDataItem.Data1.PreferredUnits = (dataItem[1] as DoubleComm).PreferredUnits;
                                newDataItem.Data2.Value = (dataItem[2] as DoubleComm).Value;
                                newDataItem.Data2.PreferredUnits = (dataItem[2] as DoubleComm).PreferredUnits;
                                newDataItem.Data3.Value = (dataItem[3] as DoubleComm).Value;
                                newDataItem.Data3.PreferredUnits = (dataItem[3] as DoubleComm).PreferredUnits;
                                newDataItem.Data4.Value = (dataItem[4] as DoubleComm).Value;
                                newDataItem.Data4.PreferredUnits = (dataItem[4] as DoubleComm).PreferredUnits;

                                Performance.DataPoints.Add(newDataItem);
                            }

                            break;
                        }
                        
                    case 3: // Supply Temp
                        {
                            if (indiv)
                            {
                                string label = "Data";
                                if (j > 0)
                                    label += " " + j;
                                IContainerComm module = supCool[label] as IContainerComm;
                                SupplyTemp.Value = (module["Supcool Supply Temperature"] as DoubleComm).Value;
                                SupplyTemp.Quantity = (module["Supcool Supply Temperature"] as DoubleComm).Quantity;
                                SupplyTemp.PreferredUnits = (module["Supcool Supply Temperature"] as DoubleComm).PreferredUnits;
                            }
                            else
                            {
                                SupplyTemp.Value = (supCool["Data.Supcool Supply Temperature"] as DoubleComm).Value;
                                SupplyTemp.Quantity = (supCool["Data.Supcool Supply Temperature"] as DoubleComm).Quantity;
                                SupplyTemp.PreferredUnits = (supCool["Data.Supcool Supply Temperature"] as DoubleComm).PreferredUnits;
                            }
                            break;
                        }
                        
                }

                // Flow rate, fan count, fan status and frequency are read for every specification
                // method, from the same per-unit or shared source as above.
                if (indiv)
                {
                    string label = "Data";
                    if (j > 0)
                        label += " " + j;
                    IContainerComm module = supCool[label] as IContainerComm;
                    
                    FlowRate.Value = (module["SupCool Flowrate"] as DoubleComm).Value;
                    FlowRate.Quantity = (module["SupCool Flowrate"] as DoubleComm).Quantity;
                    FlowRate.PreferredUnits = (module["SupCool Flowrate"] as DoubleComm).PreferredUnits;
                    
                    NumFans.Value = (module["SupCool Number of Fans"] as IntegerComm).Value;
                    FanStatus.Value = (module["SupCool Fan Status Flag"] as BoolComm).Value;
                    Frequency.Value = (module["SupCool Frequency"] as IntegerComm).Value;
                }
                else
                {
                    FlowRate.Value = (supCool["Data.SupCool Flowrate"] as DoubleComm).Value;
                    FlowRate.Quantity = (supCool["Data.SupCool Flowrate"] as DoubleComm).Quantity;
                    FlowRate.PreferredUnits = (supCool["Data.SupCool Flowrate"] as DoubleComm).PreferredUnits;
                    
                    NumFans.Value = (supCool["Data.SupCool Number of Fans"] as IntegerComm).Value;
                    FanStatus.Value = (supCool["Data.SupCool Fan Status Flag"] as BoolComm).Value;
                    Frequency.Value = (supCool["Data.SupCool Frequency"] as IntegerComm).Value;

                }

                // Each call registers a newly generated GUID as a child geometry of this cooler.
                geom.GUID = Guid.NewGuid().ToString();
                AddChildGeometry(geom.GUID);
            }
        }

        /// <summary>
        /// Returns the room of the nearest CoolSimDoc ancestor when there is one, otherwise the
        /// geometry parent if it is a Room. It returns null when neither applies, and repair then
        /// leaves the position alone.
        /// </summary>
        protected virtual Room getRoom(ICommContext context)
        {
            IContainerComm doc = GetNextCommParentByType("CoolSimDoc");

            Room room = null;
            if (doc is CoolSimDoc)
            {
                room = (doc as CoolSimDoc).GetRoom();
            }
            else if (!string.IsNullOrEmpty(GeometryParent))
            {
                IGeometryComm geomParent = GetGeometryParent(context);
                if (geomParent != null && geomParent is Room)
                {
                    room = geomParent as Room;
                }
            }

            return room;
        }

        /// <summary>
        /// Clamps the translation so the unit stays inside the room, using different bounds for
        /// each extrusion axis. Y is only ever raised to 0 when the unit would dip below the floor.
        /// An axis not handled below, or a missing room, leaves the translation unchanged.
        /// </summary>
        protected override void repair(Dictionary<string, object> data, ICommContext context)
        {
            IContainerComm parentDoc = GetNextCommParentByType("CoolSimDoc");
            Room room = getRoom(context);
            if (room == null)
                return;

            // For Z, X is treated as the centre of Size.X and Z as the base. Example in a room 5
            // wide with Size.X 0.6096: X = 0.1 fails the lower test and becomes 0.3048, and X =
            // 4.9 fails the upper test and becomes 4.6952.
            if (ExtrusionAxis == AxisDirection.Z)
            {
                if (this.Transform.Translation.X.Value - this.Size.X.Value * 0.5 < 0)
                {
                    this.Transform.Translation.X.Value = this.Size.X.Value * 0.5;
                }
                if (this.Transform.Translation.Y.Value - this.Size.Y.Value * 0.5  < 0)
                {
                    this.Transform.Translation.Y.Value = 0;
                }
                if (this.Transform.Translation.Z.Value < 0)
                {
                    this.Transform.Translation.Z.Value = 0;
                }
                if (room.Size.X.Value < this.Transform.Translation.X.Value + this.Size.X.Value * 0.5)
                {
                    this.Transform.Translation.X.Value = room.Size.X.Value - this.Size.X.Value * 0.5;
                }
                if (room.Size.Z.Value < this.Transform.Translation.Z.Value + this.Size.Z.Value)
                {
                    this.Transform.Translation.Z.Value = room.Size.Z.Value - this.Size.Z.Value;
                }
            }
            else if (ExtrusionAxis == AxisDirection.NegativeX)
            {
                // For NegativeX, the lower X test uses the whole of Size.X, and an overshoot pins
                // X to the room width itself. Z is kept at least half of Size.Z from the wall.
                if (this.Transform.Translation.X.Value - this.Size.X.Value < 0)
                {
                    this.Transform.Translation.X.Value = this.Size.X.Value;
                }
                if (this.Transform.Translation.Y.Value - this.Size.Y.Value * 0.5 < 0)
                {
                    this.Transform.Translation.Y.Value = 0;
                }
                if (this.Transform.Translation.Z.Value - this.Size.Z.Value * 0.5 < 0)
                {
                    this.Transform.Translation.Z.Value = this.Size.Z.Value * 0.5;
                }
                if (room.Size.X.Value < this.Transform.Translation.X.Value + this.Size.X.Value * 0.5)
                {
                    this.Transform.Translation.X.Value = room.Size.X.Value;
                }
                if (room.Size.Z.Value < this.Transform.Translation.Z.Value + this.Size.Z.Value)
                {
                    this.Transform.Translation.Z.Value = room.Size.Z.Value - this.Size.Z.Value * 0.5;
                }
            }
            else if(ExtrusionAxis == AxisDirection.NegativeZ)
            {
                // For NegativeZ, Z is treated as the far end. It is raised to Size.Z when it is
                // smaller and capped at the room's Z size, while X is clamped as a centre.
                if (this.Transform.Translation.X.Value - this.Size.X.Value * 0.5 < 0)
                {
                    this.Transform.Translation.X.Value = this.Size.X.Value * 0.5;
                }
                if (this.Transform.Translation.Y.Value - this.Size.Y.Value * 0.5  < 0)
                {
                    this.Transform.Translation.Y.Value = 0;
                }
                if (this.Transform.Translation.Z.Value - this.Size.Z.Value < 0)
                {
                    this.Transform.Translation.Z.Value = this.Size.Z.Value;
                }
                if (room.Size.X.Value < this.Transform.Translation.X.Value + this.Size.X.Value * 0.5)
                {
                    this.Transform.Translation.X.Value = room.Size.X.Value - this.Size.X.Value * 0.5;
                }
                if (room.Size.Z.Value < this.Transform.Translation.Z.Value)
                {
                    this.Transform.Translation.Z.Value = room.Size.Z.Value;
                }
            }
            else if(ExtrusionAxis == AxisDirection.X)
            {
                // For X, X is treated as the near end: it is floored at 0 and capped at the room
                // width minus Size.X. Z is clamped as a centre.
                if (this.Transform.Translation.X.Value < 0)
                {
                    this.Transform.Translation.X.Value = 0;
                }
                if (this.Transform.Translation.Y.Value - this.Size.Y.Value * 0.5 < 0)
                {
                    this.Transform.Translation.Y.Value =  0;
                }
                if (this.Transform.Translation.Z.Value - this.Size.Z.Value * 0.5 < 0)
                {
                    this.Transform.Translation.Z.Value = this.Size.Z.Value * 0.5;
                }
                if (room.Size.X.Value < this.Transform.Translation.X.Value + this.Size.X.Value)
                {
                    this.Transform.Translation.X.Value = room.Size.X.Value - this.Size.X.Value;
                }
                if (room.Size.Z.Value < this.Transform.Translation.Z.Value + this.Size.Z.Value * 0.5)
                {
                    this.Transform.Translation.Z.Value = room.Size.Z.Value - this.Size.Z.Value * 0.5;
                }
            }


        }

       
        /// <summary>
        /// Configures the passed-in cooler as a default unit and appends it to Coolers. The flow
        /// direction is fixed at 0, so the cooler always gets normal +Z, extrusion axis Z and
        /// ReverseFlow false, while this object's row direction becomes X. Geometry follows this
        /// object's Make and Model, not the cooler's. An unrecognised make builds no geometry. An
        /// unrecognised model for a known make throws in the builder before
        /// BindCoolingSpecification can correct it.
        /// </summary>
        protected SupplementalCooler CreateDefaultSupCool(IGeometryComm geom, ICommContext context)
        {
            SupplementalCooler cooler = (SupplementalCooler)geom;

            if (IsArchivalItem == false)
            {
                IsGeometryActive = true;
                IsGeometryVisible = true;
            }

            // This object takes the cooler's name, so the template and the new child share it.
            this.Name = cooler.Name;

            int j = 1;
            IsGeometryActive = true;
            IsGeometryVisible = true;

            int flowDirection = 0;
            Vec3<double> normal = new Vec3<double>();
            RowDirection.X.Value = 1;
            RowDirection.Y.Value = 0;
            RowDirection.Z.Value = 0;
            if(flowDirection == 0)
                normal.Set(0, 0, 1);
            else
                normal.Set(0, 0, -1);
            
            // The body and outline are both white at 0.75 alpha, unlike the legacy path, which
            // reads the body colour from the record.
            cooler.Color.R.Value = 1;
            cooler.Color.G.Value = 1;
            cooler.Color.B.Value = 1;
            cooler.Color.A.Value = 0.75;
            cooler.OutlineColor.R.Value = 1;
            cooler.OutlineColor.G.Value = 1;
            cooler.OutlineColor.B.Value = 1;
            cooler.OutlineColor.A.Value = 0.75;

            if (normal.X == 1.0)
            {
                cooler.ExtrusionAxis = AxisDirection.X;
                cooler.ReverseFlow.Value = false;
            }
            else if (normal.X == -1.0)
            {
                cooler.ExtrusionAxis = AxisDirection.NegativeX;
                cooler.ReverseFlow.Value = true;
            }
            else if (normal.Z == 1.0)
            {
                cooler.ExtrusionAxis = AxisDirection.Z;
                cooler.ReverseFlow.Value = false;
            }
            else if (normal.Z == -1.0)
            {
                cooler.ExtrusionAxis = AxisDirection.NegativeZ;
                cooler.ReverseFlow.Value = true;
            }
            else
            {
                throw new NotImplementedException("Unsupported SupCool Flow Direction");
            }

            // The switch reads this object's Make, so the template's choice decides which builder
            // fills the cooler.
            switch (Make.Value)
            {
                case "Liebert-XDV":
                    createXDV(cooler, j, normal);
                    break;
                case "Liebert-XDO":
                    createXDO(cooler, j, normal);
                    break;
                default:
                    break;
            }

            // After the builder runs, specification method, make and model are copied from this
            // object onto the cooler, so BindCoolingSpecification works from the template's
            // choices. That method then writes the corrected make and model back onto this object.
            MyObject = cooler;

            cooler.SpecificationMethod.Value = (this["Specification Method"]as IntegerComm).Value;
            cooler.Make.Value = (this["Make"] as StringComm).Value;
            cooler.Model.Value = (this["Model"] as StringComm).Value;
            BindCoolingSpecification(cooler);

            Coolers.Add(cooler); 
            return cooler;
        }

        /// <summary>
        /// Fills the cooler with the thirteen-vertex outline, two downward outlets and two tilted
        /// inlets, sized for a 0.6096 extrusion along the cooler's current ExtrusionAxis. The model
        /// string is taken from this object's Model, and anything but the two accepted strings
        /// throws. Vertices, inlets and outlets are appended, so ChangeType clears the containers
        /// before calling this.
        /// </summary>
        private void createXDO(SupplementalCooler cooler, int i, Vec3<double> flowDir)
        {
            cooler.Make.Value = "Liebert-XDO";
            switch (Model.Value)
            {
                case "XDO16":
                    cooler.Model.Value = "XDO16";
                    break;
                case "XDO20":
                    cooler.Model.Value = "XDO20";
                    break;
                default:
                    throw new NotImplementedException();
            }

            // For negative axes the translation is pushed 1.8288, the full outline height, along
            // that axis.
            cooler.ExtrusionLength.Value = 609.6 / 1000;
            switch (cooler.ExtrusionAxis)
            {
                case AxisDirection.NegativeZ:
                    cooler.Transform.Translation.Z.Value += 1828.8 / 1000.0; // Translation.Z is essentially the same as 'Render Height'
                    break;
                case AxisDirection.NegativeX:
                    cooler.Transform.Translation.X.Value += 1828.8 / 1000.0;
                    break;
            }

            cooler.NumberOfVertices.Value = 13;

            cooler.Vertices.Add("vertex 1", new PairComm(0, 914.4 / 1000.0));
            cooler.Vertices.Add("vertex 2", new PairComm(0, 1219.2 / 1000.0));
            cooler.Vertices.Add("vertex 3", new PairComm(76.2 / 1000.0, 1219.2 / 1000.0));
            cooler.Vertices.Add("vertex 4", new PairComm(76.2 / 1000.0, 1447.8 / 1000.0));
            cooler.Vertices.Add("vertex 5", new PairComm(158.79 / 1000.0, 1447.8 / 1000.0));

            cooler.Vertices.Add("vertex 6", new PairComm(350.51 / 1000.0, 1828.8 / 1000.0));
            cooler.Vertices.Add("vertex 7", new PairComm(571.49 / 1000.0, 1828.8 / 1000.0));
            cooler.Vertices.Add("vertex 8", new PairComm(571.49 / 1000.0, 0));
            cooler.Vertices.Add("vertex 9", new PairComm(350.51 / 1000.0, 0));

            cooler.Vertices.Add("vertex 10", new PairComm(158.79 / 1000.0, 0.381));
            cooler.Vertices.Add("vertex 11", new PairComm(76.2 / 1000.0, 0.381));
            cooler.Vertices.Add("vertex 12", new PairComm(76.2 / 1000.0, 0.6096));
            cooler.Vertices.Add("vertex 13", new PairComm(0, 0.6096));

            

            // The first outlet gets only a name, a downward normal and zero height, with no
            // footprint or position set here.
            ReturnSupply outlet = new ReturnSupply();
            outlet.Name = "outlet_" + cooler.Name;

            outlet.Normal.X.Value = 0;
            outlet.Normal.Y.Value = -1;
            outlet.Normal.Z.Value = 0;

            outlet.Size.Y.Value = 0;

            cooler.Outlets.Add(outlet);

            // The second outlet is 0.3048 deep and the extrusion length along the unit, centred
            // 0.5 × 0.3048 + 0.6096 = 0.762 out along the axis.
            outlet = new ReturnSupply();
            outlet.Name = "outlet_1_" + cooler.Name;

            outlet.Normal.X.Value = 0;
            outlet.Normal.Y.Value = -1;
            outlet.Normal.Z.Value = 0;

            outlet.Size.Y.Value = 0;

            switch (cooler.ExtrusionAxis)
            {
                case AxisDirection.NegativeZ:
                    outlet.Size.X.Value = cooler.ExtrusionLength.Value;
                    outlet.Size.Z.Value = 0.3048;   // 12 Inches
                    outlet.Transform.Translation.Z.Value = 0 - (0.5 * outlet.Size.Z.Value + 0.6096);   // 24 Inches
                    break;
                case AxisDirection.Z:
                    outlet.Size.X.Value = cooler.ExtrusionLength.Value;
                    outlet.Size.Z.Value = 0.3048;   // 12 Inches
                    outlet.Transform.Translation.Z.Value = 0.5 * outlet.Size.Z.Value + 0.6096;   // 24 Inches
                    break;
                case AxisDirection.X:
                    outlet.Size.X.Value = 0.3048;   // 12 Inches
                    outlet.Size.Z.Value = cooler.ExtrusionLength.Value;
                    outlet.Transform.Translation.X.Value = 0.5 * outlet.Size.X.Value + 0.6096;   // 24 Inches
                    break;
                case AxisDirection.NegativeX:
                    outlet.Size.X.Value = 0.3048;   // 12 Inches
                    outlet.Size.Z.Value = cooler.ExtrusionLength.Value;
                    outlet.Transform.Translation.X.Value = 0 - (0.5 * outlet.Size.X.Value + 0.6096);   // 24 Inches
                    break;
            }

            cooler.Outlets.Add(outlet);

            #region Inlet 1
            // Uses the same inlet layout as the legacy builder: 0.42652 tall, raised 0.25465,
            // 0.1905 out along the axis, with the horizontal normal against the axis sign.
            ReturnSupply flow = new ReturnSupply();
            flow.Name = "inlet_1_" + cooler.Name;
            flow.Size.Z.Value = 0;
            switch (cooler.ExtrusionAxis)
            {
                case AxisDirection.NegativeZ:
                    // Size:
                    flow.Size.X.Value = cooler.ExtrusionLength.Value;
                    flow.Size.Y.Value = 0.42652; // 16.79 inches

                    // Rotation:
                    flow.Normal.X.Value = 0;
                    flow.Normal.Y.Value = -.6653;
                    flow.Normal.Z.Value = .3348;

                    // Translation:
                    flow.Transform.Translation.Y.Value = 0.25465;
                    flow.Transform.Translation.Z.Value = -0.1905;        // 7.5 Inches
                    break;
                case AxisDirection.Z:
                    // Size:
                    flow.Size.X.Value = cooler.ExtrusionLength.Value;
                    flow.Size.Y.Value = 0.42652; // 16.79 inches
                    flow.Normal.X.Value = 0;
                    flow.Normal.Y.Value = -.6653;
                    flow.Normal.Z.Value = -.3348;

                    // Translation:
                    flow.Transform.Translation.Y.Value = 0.25465;
                    flow.Transform.Translation.Z.Value = 0.1905;        // 7.5 Inches
                    break;
                case AxisDirection.X:
                    // Size:
                    flow.Size.X.Value = 0.42652; // 16.79 inches
                    flow.Size.Y.Value = cooler.ExtrusionLength.Value;
                    flow.Normal.X.Value = -.3348;
                    flow.Normal.Y.Value = -.6653;
                    flow.Normal.Z.Value = 0;

                    // Translation:
                    flow.Transform.Translation.Y.Value = 0.25465;
                    flow.Transform.Translation.X.Value = 0.1905;        // 7.5 Inches
                    break;
                case AxisDirection.NegativeX:
                    // Size:
                    flow.Size.X.Value = 0.42652; // 16.79 inches
                    flow.Size.Y.Value = cooler.ExtrusionLength.Value;
                    flow.Normal.X.Value = .3348;
                    flow.Normal.Y.Value = -.6653;
                    flow.Normal.Z.Value = 0;

                    // Translation:
                    flow.Transform.Translation.Y.Value = 0.25465;
                    flow.Transform.Translation.X.Value = -0.1905;        // 7.5 Inches
                    break;
            }
            cooler.Inlets.Add(flow);
            #endregion

            #region Inlet 2
            // Inlet 2 sits 1.6383 out along the axis, and its horizontal normal has the opposite
            // sign to inlet 1's.
            flow = new ReturnSupply();
            flow.Name = "inlet_2_" + cooler.Name;
            flow.Size.Z.Value = 0;
            switch (cooler.ExtrusionAxis)
            {
                case AxisDirection.NegativeZ:
                    // Size:
                    flow.Size.X.Value = cooler.ExtrusionLength.Value;
                    flow.Size.Y.Value = 0.42652; // 16.79 inches

                    // Rotation:
                    flow.Normal.X.Value = 0;
                    flow.Normal.Y.Value = -.6653;
                    flow.Normal.Z.Value = -.3348;

                    // Translation:
                    flow.Transform.Translation.Y.Value = 0.25465;
                    flow.Transform.Translation.Z.Value = -1.6383;      // 64.5 Inches

                    break;
                case AxisDirection.Z:
                    // Size:
                    flow.Size.X.Value = cooler.ExtrusionLength.Value;
                    flow.Size.Y.Value = 0.42652; // 16.79 inches
                    flow.Normal.X.Value = 0;
                    flow.Normal.Y.Value = -.6653;
                    flow.Normal.Z.Value = .3348;

                    // Translation:
                    flow.Transform.Translation.Y.Value = 0.25465;
                    flow.Transform.Translation.Z.Value = 1.6383;
                    break;
                case AxisDirection.X:
                    // Size:
                    flow.Size.X.Value = 0.42652; // 16.79 inches
                    flow.Size.Y.Value = cooler.ExtrusionLength.Value;
                    flow.Normal.X.Value = .3348;
                    flow.Normal.Y.Value = -.6653;
                    flow.Normal.Z.Value = 0;

                    // Translation:
                    flow.Transform.Translation.Y.Value = 0.25465;
                    flow.Transform.Translation.X.Value = 1.6383;
                    break;
                case AxisDirection.NegativeX:
                    // Size:
                    flow.Size.X.Value = 0.42652; // 16.79 inches
                    flow.Size.Y.Value = cooler.ExtrusionLength.Value;
                    flow.Normal.X.Value = -.3348;
                    flow.Normal.Y.Value = -.6653;
                    flow.Normal.Z.Value = 0;

                    // Translation:
                    flow.Transform.Translation.Y.Value = 0.25465;
                    flow.Transform.Translation.X.Value = -1.6383;
                    break;
            }
            cooler.Inlets.Add(flow);
            #endregion
        }

        /// <summary>
        /// Fills the cooler with the eight-vertex outline, one inlet and one tilted outlet, and
        /// also presets Size. The model string follows this object's Model and throws on anything
        /// but the two accepted strings. Containers are appended to, as in createXDO.
        /// </summary>
        private void createXDV(SupplementalCooler cooler, int i, Vec3<double> flowDir)
        {
            cooler.Make.Value = "Liebert-XDV";

            switch (Model.Value)
            {
                case "XDV8":
                    cooler.Model.Value = "XDV8";
                    break;
                case "XDV10":
                    cooler.Model.Value = "XDV10";
                    break;
                default:
                    throw new NotImplementedException();
            }


            cooler.ExtrusionLength.Value = 609.6 / 1000;
            // For negative axes the translation is pushed 0.9906 along that axis, the same value
            // used below as the outline's top edge.
            switch (cooler.ExtrusionAxis)
            {
                case AxisDirection.NegativeZ:
                    cooler.Transform.Translation.Z.Value += 1651 / 1000.0 * 0.6; // Translation.Z is essentially the same as 'Render Height'
                    break;

                case AxisDirection.NegativeX:
                    cooler.Transform.Translation.X.Value += 1651 / 1000.0 * 0.6;
                    break;
            }


            cooler.NumberOfVertices.Value = 8;

            double outletSize = 1651 / 1000.0 * 0.6;
            cooler.Vertices.Add("vertex 1", new PairComm(0, 0));
            cooler.Vertices.Add("vertex 2", new PairComm(355.6 / 1000, 0));

            cooler.Vertices.Add("vertex 3", new PairComm(355.6 / 1000, outletSize));
            cooler.Vertices.Add("vertex 4", new PairComm(254 / 1000.0, outletSize));
            cooler.Vertices.Add("vertex 5", new PairComm(190.5 / 1000, 914.4 / 1000));
            cooler.Vertices.Add("vertex 6", new PairComm(127 / 1000.0, 838.2 / 1000));
            cooler.Vertices.Add("vertex 7", new PairComm(63.5 / 1000, 762 / 1000.0));
            cooler.Vertices.Add("vertex 8", new PairComm(0, 685.8 / 1000));

            // Presets Size to (0.6096, 0, 0.9906) for Z axes and (0, 0, 0.6096) for X axes.
            // UpdateEngine replaces it from the vertex bounds whenever it draws.
            switch (cooler.ExtrusionAxis)
            {
                case AxisDirection.NegativeZ:
                case AxisDirection.Z:
                    cooler.Size.X.Value = cooler.ExtrusionLength.Value;
                    cooler.Size.Y.Value = 0;
                    cooler.Size.Z.Value = 1651 / 1000.0 * 0.6;
                    break;
                case AxisDirection.X:
                case AxisDirection.NegativeX:
                    cooler.Size.X.Value = 0;
                    cooler.Size.Y.Value = 0;
                    cooler.Size.Z.Value = cooler.ExtrusionLength.Value;
                    break;
            }
            

            // The inlet normal is the negated flowDir, so a +Z flow gives an inlet facing -Z. It
            // is 0.3556 tall and centred at 0.1778.
            ReturnSupply flow = new ReturnSupply();
            flow.Name = "inlet_" + cooler.Name;
            flow.Normal.X.Value = 0 - flowDir.X;
            flow.Normal.Y.Value = 0 - flowDir.Y;
            flow.Normal.Z.Value = 0 - flowDir.Z;
            flow.Size.Y.Value = 355.6 / 1000;// 14.0 inches  to meters
            switch (cooler.ExtrusionAxis)
            {
                case AxisDirection.NegativeZ:
                case AxisDirection.Z:
                    flow.Size.X.Value = cooler.ExtrusionLength.Value;
                    break;
                case AxisDirection.X:
                case AxisDirection.NegativeX:
                    flow.Size.Z.Value = cooler.ExtrusionLength.Value;
                    break;
            }
            flow.Transform.Translation.X.Value = 0;
            flow.Transform.Translation.Y.Value = 0.5 * flow.Size.Y.Value;
            flow.Transform.Translation.Z.Value = 0;
            cooler.Inlets.Add(flow);

            // Uses the same tilted outlet as the legacy builder: raised 0.127 and set 0.8382 out
            // along the axis, with the horizontal normal part ±0.6228 following the axis sign.
            ReturnSupply outlet = new ReturnSupply();
            outlet.Name = "outlet_" + cooler.Name;
            outlet.Transform.Translation.Y.Value = 127.0 / 1000;

            switch (cooler.ExtrusionAxis)
            {
                case AxisDirection.NegativeZ:
                    outlet.Size.X.Value = cooler.ExtrusionLength.Value;
                    outlet.Size.Y.Value = 396.76 / 1000;
                    outlet.Normal.X.Value = 0;
                    outlet.Normal.Y.Value = -0.78236;
                    outlet.Normal.Z.Value = -0.6228;
                    outlet.Transform.Translation.X.Value = 0;
                    outlet.Transform.Translation.Z.Value = -0.8382999999999999;
                    break;
                case AxisDirection.Z:
                    outlet.Size.X.Value = cooler.ExtrusionLength.Value;
                    outlet.Size.Y.Value = 396.76 / 1000;
                    outlet.Normal.X.Value = 0;
                    outlet.Normal.Y.Value = -0.78236;
                    outlet.Normal.Z.Value = 0.6228;
                    outlet.Transform.Translation.X.Value = 0;
                    outlet.Transform.Translation.Z.Value = 0.8382;
                    break;
                case AxisDirection.X:
                    outlet.Size.Y.Value = cooler.ExtrusionLength.Value;
                    outlet.Size.X.Value = 396.76 / 1000;
                    outlet.Normal.X.Value = 0.6228;
                    outlet.Normal.Y.Value = -0.78236;
                    outlet.Normal.Z.Value = 0;
                    outlet.Transform.Translation.X.Value = 0.8382;
                    outlet.Transform.Translation.Z.Value = 0;
                    break;
                case AxisDirection.NegativeX:
                    outlet.Size.Y.Value = cooler.ExtrusionLength.Value;
                    outlet.Size.X.Value = 396.76 / 1000;
                    outlet.Normal.X.Value = -0.6228;
                    outlet.Normal.Y.Value = -0.78236;
                    outlet.Normal.Z.Value = 0;
                    outlet.Transform.Translation.X.Value = -0.8382;
                    outlet.Transform.Translation.Z.Value = 0;
                    break;
            }

            cooler.Outlets.Add(outlet);
        }

        /// <summary>
        /// Turns the unit about the vertical Y axis and then runs Repair with empty data so that
        /// the new placement is clamped back into the room.
        /// </summary>
        public virtual void RotateSupCool(RotateDirection dir, ICommContext context)
        {
            CBTriple<double> rotVec = new CBTriple<double>();
            rotVec.First = 0;
            rotVec.Second = 1;
            rotVec.Third = 0;
            double angle = 0;
            // Clockwise gives 90 and Counterclockwise 270; Flip and any other value fall to the
            // default of 180.
            switch(dir)
            {
                case RotateDirection.Clockwise:
                    angle = 90;
                    break;
                case RotateDirection.Counterclockwise:
                    angle = 270;
                    break;
                default:
                    angle = 180;
                    break;
            }   
            // Translation gets dicked up by the rotate-object method unless we do things kind of clunky
            double posX = 0, posY = 0, posZ = 0;
            // The translation, with Z lifted by half of Size.Z, is recorded only when the
            // extrusion axis is Z before the turn. Otherwise the recorded values stay at zero.
            if (this.ExtrusionAxis == AxisDirection.Z)
            {
                posX = this.Transform.Translation.X.Value;
                posY = this.Transform.Translation.Y.Value;
                posZ = this.Transform.Translation.Z.Value + this.Size.Z.Value * 0.5;
            }
            // rotateObject can change the parent's extrusion axis and rebuild its inlets and
            // outlets, so the axis test below reads the state after the turn.
            rotateObject(rotVec, angle, context);

            // When the axis is NegativeX after the turn, the recorded position is written back
            // with X shifted by half of the new Size.X.
            if (this.ExtrusionAxis == AxisDirection.NegativeX)
            {
                this.Transform.Translation.X.Value = posX + this.Size.X.Value * 0.5;
                this.Transform.Translation.Y.Value = posY;
                this.Transform.Translation.Z.Value = posZ;
            }

            this.Repair(new Dictionary<string,object>(), context);
        }

        /// <summary>
        /// Rebuilds this cooler's outline, inlets and outlets for its current Make and Model. The
        /// containers are cleared first because the builders only append. An unknown make throws
        /// after the containers are already empty.
        /// </summary>
        public void ChangeType(ICommContext context)
        {
            Inlets.ClearAll();
            Outlets.ClearAll();
            this.Vertices.ClearAll();
            string make = Make.Value;
            string model = Model.Value;
            Vec3<double> normal = new Vec3<double>();
            // The normal comes from the parent cooler's extrusion axis: Z gives +Z, NegativeX
            // gives +X, NegativeZ gives -Z and X gives -X. Of the two builders, only createXDV
            // reads it, to orient its inlet.
            SupplementalCooler parent = (SupplementalCooler)Coolers.GetParentGeometry(context);
            if(parent.ExtrusionAxis == AxisDirection.Z)
                normal.Z = 1;
            else if (parent.ExtrusionAxis == AxisDirection.NegativeX)
                normal.X = 1;
            else if (parent.ExtrusionAxis == AxisDirection.NegativeZ)
                normal.Z = -1;
            else if (parent.ExtrusionAxis == AxisDirection.X)
                normal.X = -1;
            // this is passed as the cooler, so the builder reads and writes the same object's
            // Model, Transform and containers.
            switch (this.Make.Value)
            {
                case "Liebert-XDV":
                    createXDV(this, 0, normal);
                    break;
                case "Liebert-XDO":
                    createXDO(this, 0, normal);
                    break;
                default:
                    throw new NotImplementedException();
            }
        }
       
        /// <summary>
        /// Puts default cooling data on the cooler for its specification method and its make and
        /// model, then returns that same cooler. Because indiv is fixed false, each method takes
        /// its shared-default branch. Method 0 sets a capacity, 1 a temperature drop of 20, 2 a
        /// 17-point curve and 3 a supply temperature of 55; other codes set none of these. Flow
        /// rate, two fans, fan status on and frequency 1 are set for every method.
        /// </summary>
        public SupplementalCooler BindCoolingSpecification(SupplementalCooler cooler)
        {
            int i = 1;
            bool indiv = false;
            cooler.SpecificationMethod.Value = cooler.SpecificationMethod.Value;

            // ensure the model has a legal model
            if (cooler.Make.Value == "Liebert-XDV" && cooler.Model.Value != "XDV8" && cooler.Model.Value != "XDV10")
            {
                cooler.Model.Value = "XDV8";
            }
            if (cooler.Make.Value == "Liebert-XDO" && cooler.Model.Value != "XDO16" && cooler.Model.Value != "XDO20")
            {
                cooler.Model.Value = "XDO16";
            }
            // The corrected make and model are copied onto this object so the template matches the
            // cooler it configured.
            this.Make.Value = cooler.Make.Value;
            this.Model.Value = cooler.Model.Value ;

            switch (cooler.SpecificationMethod.Value)
            {
                case 0: // Cooling Capacity
                    {
                        if (indiv)
                        {
                            string label = "Data";
                            if (i > 0)
                                label += " " + i;
                        }
                        else
                        {
                            // Capacity defaults follow the model: 8000 or 10000 for the first
                            // make's two models and 16000 or 20000 for the second's, in the units
                            // returned for Power code 1. Any make other than the first is treated
                            // as the second here, and a model matching neither of that make's
                            // strings leaves PreferredValue unchanged.
                            cooler.CoolingCapacity.PreferredUnits = Welvoro.CoolSim.Legacy.ConverterUtils.ConvertUnits("Power", 1);
                            if (cooler.Make.Value == "Liebert-XDV")
                            {
                                if (cooler.Model.Value == "XDV8")
                                    cooler.CoolingCapacity.PreferredValue = 8000;
                                else if (cooler.Model.Value == "XDV10")
                                    cooler.CoolingCapacity.PreferredValue = 10000;
                            }
                            else
                            {
                                if (cooler.Model.Value == "XDO16")
                                    cooler.CoolingCapacity.PreferredValue = 16000;
                                else if (cooler.Model.Value == "XDO20")
                                    cooler.CoolingCapacity.PreferredValue = 20000;
                            }
                        }
                        break;
                    }

                case 1: // Relative Temp
                    {
                        if (indiv)
                        {
                            string label = "Data";
                            if (i > 0)
                                label += " " + i;
                        }
                        else
                        {
                            // The drop's units come from the Temperature code 0 conversion, and
                            // the default of 20 is expressed in those units.
                            cooler.TempDrop.PreferredUnits = Welvoro.CoolSim.Legacy.ConverterUtils.ConvertUnits("Temperature", 0);
                            cooler.TempDrop.PreferredValue = 20;
                        }
                        break;
                    }

                case 2: // Performance Curve
                    {
                        string label = "Data";
                        if (indiv && i > 0)
                            label += " " + i;
                        int size = 17;

                        // The thermostat setting defaults to 65 in the Temperature code 0 units,
                        // and existing curve points are cleared before the 17 new ones are added.
                        cooler.Performance.ThermostatTemperature.PreferredUnits = Welvoro.CoolSim.Legacy.ConverterUtils.ConvertUnits("Temperature", 0);
                        cooler.Performance.ThermostatTemperature.PreferredValue = 65;
                        cooler.Performance.DataPoints.Clear<PerformanceDataItem>();

                        // Both arrays start as 17 zeros. A make and model pair that matches none
                        // of the four branches leaves them that way, and the loop below still adds
                        // 17 points at zero.
                        int[] temp = new int[17];
                        double[] cap = new double[17];

                        // Note that the set points are hard-coded on purpose.  There is no GUI
                        // for this method and the set points are valid only for the specified
                        // hardware
                        if ( cooler.Make.Value == "Liebert-XDV")
                        {
                            if (cooler.Model.Value == "XDV8")
                            {
                                temp = new int[] {65, 70, 75, 80, 85, 86, 90, 92, 95, 98, 100,103,104,105,106,108,110};
                                cap = new double[] {1.912, 3.042, 4.172, 5.304, 6.432, 6.458, 7.564, 8.016, 8.7, 8.7, 8.7,8.7, 8.7, 8.7, 8.7, 8.7, 8.7};
                            }
                            else if (cooler.Model.Value == "XDV10")
                            {
                                temp = new int[] { 65, 70, 75, 80, 85, 86, 90, 92, 95, 98, 100, 103, 104, 105, 106, 108, 110 };
                                cap = new double[] { 1.804, 3.012, 4.22, 5.428, 6.636, 6.878, 7.844, 8.327, 9.052, 9.777, 10.26, 10.995, 11.226, 11.468, 11.7, 11.7, 11.7 };
                            }
                        }
                        else
                        {
                            if (cooler.Model.Value == "XDO16")
                            {
                                temp= new int[] { 65, 70, 75, 80, 85, 86, 90, 92, 95, 98, 100, 103, 104, 105, 106, 108, 110 };
                                cap = new double[] { 9.123, 10.798, 12.473, 14.148, 15.823, 16.158, 17.498, 17.5, 17.5, 17.5, 17.5, 17.5, 17.5, 17.5, 17.5, 17.5, 17.5 };
                            }
                            else if (cooler.Model.Value == "XDO20")
                            {
                                temp = new int[] { 65, 70, 75, 80, 85, 86, 90, 92, 95, 98, 100, 103, 104, 105, 106, 108, 110 };
                                cap = new double[] { 6.623, 9.034, 11.445, 13.856, 16.267, 16.749, 18.678, 19.642, 21.089, 22.536, 23.5, 23.5, 23.5, 23.5, 23.5, 23.5, 23.5 };
                            }
                        }

                        // Entry n of temp and entry n of cap form point n. For example, point 0 of
                        // the first make's first model is (65, 1.912). Only Data0 and Data1 are
                        // set; Data2 to Data4 keep their defaults.
                        for (int n = 0; n < size; n++)
                        {
                            string dataName = "Data";
                            string itemName = "PerformanceDataItem";
                            if (n > 0)
                            {
                                dataName += " " + n;
                                itemName += " " + n;
                            }

                            PerformanceDataItem newDataItem = new PerformanceDataItem();

                            newDataItem.Name = itemName;
                            newDataItem.Method = cooler.Performance.Method;

                            newDataItem.Data0.PreferredUnits = Welvoro.CoolSim.Legacy.ConverterUtils.ConvertUnits("Temperature", 0);
                            newDataItem.Data0.PreferredValue = (double) temp[n];

                            newDataItem.Data1.PreferredUnits = Welvoro.CoolSim.Legacy.ConverterUtils.ConvertUnits("Power", 0);
                            newDataItem.Data1.PreferredValue = (double) cap[n];

                            cooler.Performance.DataPoints.Add(newDataItem);
                        }
                        break;
                    }

                case 3: // Supply Temp
                    {
                        if (indiv)
                        {
                            string label = "Data";
                            if (i > 0)
                                label += " " + i;
                        }
                        else
                        {
                            cooler.SupplyTemp.PreferredUnits = Welvoro.CoolSim.Legacy.ConverterUtils.ConvertUnits("Temperature", 0);
                            cooler.SupplyTemp.PreferredValue = 55;
                        }
                        break;
                    }

            }

            // Default flow rate determines the preferred unit
            if (cooler.Make.Value == "Liebert-XDV")
            {
                // Both branches use the same units, and only the value differs: 1000 for the first
                // make and 2700 for any other.
                cooler.FlowRate.PreferredUnits = Welvoro.CoolSim.Legacy.ConverterUtils.ConvertUnits("FlowRate", 0);
                cooler.FlowRate.PreferredValue = 1000.0;
            }
            else
            {
                cooler.FlowRate.PreferredUnits = Welvoro.CoolSim.Legacy.ConverterUtils.ConvertUnits("FlowRate", 0);
                cooler.FlowRate.PreferredValue = 2700.0;
            }
            // Fan count, status and frequency are the same for every make and method.
            cooler.NumFans.Value = 2;
            cooler.FanStatus.Value = true;
            cooler.Frequency.Value = 1;

            return cooler;
        }

        /// <summary>
        /// Advances the parent cooler one step through the cycle Z, NegativeX, NegativeZ, X and
        /// back to Z, whatever rotation vector and angle are passed. This object's RowDirection
        /// becomes (0,0,1) after a move to NegativeX or X and (1,0,0) otherwise. The parent's
        /// inlets and outlets are then rebuilt for its make, but its vertices are not. Any axis
        /// other than the first three takes the last branch and becomes Z.
        /// </summary>
        protected override void rotateObject(CBTriple<double> rotVec, double angle, ICommContext context)
        {
            SupplementalCooler myParent = (SupplementalCooler) Coolers.GetParentGeometry(context);

            Vec3<double> normal = new Vec3<double>();
            if(myParent.ExtrusionAxis == AxisDirection.Z)
            {
                RowDirection.X.Value = 0;
                RowDirection.Y.Value = 0;
                RowDirection.Z.Value = 1;

                myParent.ExtrusionAxis = AxisDirection.NegativeX;
                normal.Set(-1, 0, 0);
            }
            else if(myParent.ExtrusionAxis == AxisDirection.NegativeX)
            {
                RowDirection.X.Value = 1;
                RowDirection.Y.Value = 0;
                RowDirection.Z.Value = 0;

                myParent.ExtrusionAxis = AxisDirection.NegativeZ;
                normal.Set(0, 0, -1);
            }
            else if(myParent.ExtrusionAxis == AxisDirection.NegativeZ)
            {
                RowDirection.X.Value = 0;
                RowDirection.Y.Value = 0;
                RowDirection.Z.Value = 1;

                myParent.ExtrusionAxis = AxisDirection.X;
                normal.Set(1, 0, 0);
            }
            else
            {
                RowDirection.X.Value = 1;
                RowDirection.Y.Value = 0;
                RowDirection.Z.Value = 0;

                myParent.ExtrusionAxis = AxisDirection.Z;
                normal.Set(0, 0, 1);
            }


            // Derives ReverseFlow from the new normal: true for NegativeX and NegativeZ, false for
            // X and Z. The axis written here is the same one chosen above.
            if (normal.X == 1.0)
            {
                myParent.ExtrusionAxis = AxisDirection.X;
                myParent.ReverseFlow.Value = false;
            }
            else if (normal.X == -1.0)
            {
                myParent.ExtrusionAxis = AxisDirection.NegativeX;
                myParent.ReverseFlow.Value = true;
            }
            else if (normal.Z == 1.0)
            {
                myParent.ExtrusionAxis = AxisDirection.Z;
                myParent.ReverseFlow.Value = false;
            }
            else if (normal.Z == -1.0)
            {
                myParent.ExtrusionAxis = AxisDirection.NegativeZ;
                myParent.ReverseFlow.Value = true;
            }
            else
            {
                throw new NotImplementedException("Unsupported SupCool Flow Direction");
            }
            // The first make gets one inlet facing against the new normal and one tilted outlet.
            // Each container is cleared just before its replacement is added.
            if (myParent.Make.Value == "Liebert-XDV")
            {
                ReturnSupply flow = new ReturnSupply();
                flow.Name = "inlet_" + myParent.Name;
                flow.Normal.X.Value = 0 - normal.X;
                flow.Normal.Y.Value = 0 - normal.Y;
                flow.Normal.Z.Value = 0 - normal.Z;
                flow.Size.Y.Value = 355.6 / 1000;// 14.0 inches  to meters
                switch (myParent.ExtrusionAxis)
                {
                    case AxisDirection.NegativeZ:
                    case AxisDirection.Z:
                        flow.Size.X.Value = myParent.ExtrusionLength.Value;
                        break;
                    case AxisDirection.X:
                    case AxisDirection.NegativeX:
                        flow.Size.Z.Value = myParent.ExtrusionLength.Value;
                        break;
                }
                flow.Transform.Translation.X.Value = 0;
                flow.Transform.Translation.Y.Value = 0.5 * flow.Size.Y.Value;
                flow.Transform.Translation.Z.Value = 0;
                myParent.Inlets.ClearAll();
                myParent.Inlets.Add(flow);

                // The tilted outlet uses the same sizes, normals and offsets as createXDV for the
                // new axis.
                ReturnSupply ret = new ReturnSupply();
                ret.Name = "outlet_" + myParent.Name;
                ret.Transform.Translation.Y.Value = 127.0 / 1000;

                switch (myParent.ExtrusionAxis)
                {
                    case AxisDirection.NegativeZ: 
                        ret.Size.X.Value = myParent.ExtrusionLength.Value;
                        ret.Size.Y.Value = 396.76/1000;
                        ret.Normal.X.Value = 0;
                        ret.Normal.Y.Value = -0.78236;
                        ret.Normal.Z.Value = -0.6228;
                        ret.Transform.Translation.X.Value = 0;
                        ret.Transform.Translation.Z.Value = -0.8382999999999999;
                        break;
                    case AxisDirection.Z: 
                        ret.Size.X.Value = myParent.ExtrusionLength.Value;
                        ret.Size.Y.Value = 396.76/1000;
                        ret.Normal.X.Value = 0;
                        ret.Normal.Y.Value = -0.78236;
                        ret.Normal.Z.Value = 0.6228;
                        ret.Transform.Translation.X.Value = 0;
                        ret.Transform.Translation.Z.Value = 0.8382;
                        break;
                    case AxisDirection.X: 
                        ret.Size.Y.Value = myParent.ExtrusionLength.Value;
                        ret.Size.X.Value = 396.76/1000;
                        ret.Normal.X.Value = 0.6228;
                        ret.Normal.Y.Value = -0.78236;
                        ret.Normal.Z.Value = 0;
                        ret.Transform.Translation.X.Value = 0.8382;
                        ret.Transform.Translation.Z.Value = 0;
                        break;
                    case AxisDirection.NegativeX: 
                        ret.Size.Y.Value = myParent.ExtrusionLength.Value;
                        ret.Size.X.Value = 396.76/1000;
                        ret.Normal.X.Value = -0.6228;
                        ret.Normal.Y.Value = -0.78236;
                        ret.Normal.Z.Value = 0;
                        ret.Transform.Translation.X.Value = -0.8382;
                        ret.Transform.Translation.Z.Value = 0;
                        break;
                }
                myParent.Outlets.ClearAll();
                myParent.Outlets.Add(ret);
            }
            else if (myParent.Make.Value == "Liebert-XDO")
            {
                #region Outlet 1

                // The second make gets two downward outlets centred 1.0668 and 0.762 out along the
                // axis. ClearAll runs only before the first outlet, so the second is appended to
                // it rather than wiping it.
                ReturnSupply ret = new ReturnSupply();
                ret.Name = "outlet_" + myParent.Name;

                ret.Normal.X.Value = 0;
                ret.Normal.Y.Value = -1;
                ret.Normal.Z.Value = 0;

                ret.Size.Y.Value = 0;
                switch (myParent.ExtrusionAxis)
                {
                    case AxisDirection.NegativeZ:
                        ret.Size.X.Value = myParent.ExtrusionLength.Value;
                        ret.Size.Z.Value = 0.3048;   // 12 Inches
                        ret.Transform.Translation.Z.Value = 0 - (0.5 * ret.Size.Z.Value + 0.9144);   // 36 Inches
                        break;
                    case AxisDirection.Z:
                        ret.Size.X.Value = myParent.ExtrusionLength.Value;
                        ret.Size.Z.Value = 0.3048;   // 12 Inches
                        ret.Transform.Translation.Z.Value = 0.5 * ret.Size.Z.Value + 0.9144;   // 36 Inches
                        break;
                    case AxisDirection.X:
                        ret.Size.X.Value = 0.3048;   // 12 Inches
                        ret.Size.Z.Value = myParent.ExtrusionLength.Value;
                        ret.Transform.Translation.X.Value = 0.5 * ret.Size.X.Value + 0.9144;   // 36 Inches
                        break;
                    case AxisDirection.NegativeX:
                        ret.Size.X.Value = 0.3048;   // 12 Inches
                        ret.Size.Z.Value = myParent.ExtrusionLength.Value;
                        ret.Transform.Translation.X.Value = 0 - (0.5 * ret.Size.X.Value + 0.9144);   // 36 Inches
                        break;
                }
                myParent.Outlets.ClearAll();
                myParent.Outlets.Add(ret);
                #endregion

                #region Outlet 2
                ret = new ReturnSupply();
                ret.Name = "outlet_1_" + myParent.Name;

                ret.Normal.X.Value = 0;
                ret.Normal.Y.Value = -1;
                ret.Normal.Z.Value = 0;

                ret.Size.Y.Value = 0;
                switch (myParent.ExtrusionAxis)
                {
                    case AxisDirection.NegativeZ:
                        ret.Size.X.Value = myParent.ExtrusionLength.Value;
                        ret.Size.Z.Value = 0.3048;   // 12 Inches
                        ret.Transform.Translation.Z.Value = 0 - (0.5 * ret.Size.Z.Value + 0.6096);   // 24 Inches
                        break;
                    case AxisDirection.Z:
                        ret.Size.X.Value = myParent.ExtrusionLength.Value;
                        ret.Size.Z.Value = 0.3048;   // 12 Inches
                        ret.Transform.Translation.Z.Value = 0.5 * ret.Size.Z.Value + 0.6096;   // 24 Inches
                        break;
                    case AxisDirection.X:
                        ret.Size.X.Value = 0.3048;   // 12 Inches
                        ret.Size.Z.Value = myParent.ExtrusionLength.Value;
                        ret.Transform.Translation.X.Value = 0.5 * ret.Size.X.Value + 0.6096;   // 24 Inches
                        break;
                    case AxisDirection.NegativeX:
                        ret.Size.X.Value = 0.3048;   // 12 Inches
                        ret.Size.Z.Value = myParent.ExtrusionLength.Value;
                        ret.Transform.Translation.X.Value = 0 - (0.5 * ret.Size.X.Value + 0.6096);   // 24 Inches
                        break;
                }
                myParent.Outlets.Add(ret);
                #endregion

                #region Inlet 1
                // Inlets are rebuilt as in createXDO. The container is cleared before inlet 1, and
                // inlet 2 is appended after it.
                ReturnSupply flow = new ReturnSupply();
                flow.Name = "inlet_1_" + myParent.Name;
                flow.Size.Z.Value = 0;
                switch (myParent.ExtrusionAxis)
                {
                    case AxisDirection.NegativeZ: 
                        // Size:
                        flow.Size.X.Value = myParent.ExtrusionLength.Value;
                        flow.Size.Y.Value = 0.42652; // 16.79 inches

                        // Rotation:
                        flow.Normal.X.Value = 0;
                        flow.Normal.Y.Value = -.6653;
                        flow.Normal.Z.Value = .3348;
                        
                        // Translation:
                        flow.Transform.Translation.Y.Value = 0.25465;
                        flow.Transform.Translation.Z.Value = -0.1905;        // 7.5 Inches
                        break;
                    case AxisDirection.Z: 
                        // Size:
                        flow.Size.X.Value = myParent.ExtrusionLength.Value;
                        flow.Size.Y.Value = 0.42652; // 16.79 inches
                        flow.Normal.X.Value = 0;
                        flow.Normal.Y.Value = -.6653;
                        flow.Normal.Z.Value = -.3348;
                        
                        // Translation:
                        flow.Transform.Translation.Y.Value = 0.25465;
                        flow.Transform.Translation.Z.Value = 0.1905;        // 7.5 Inches
                        break;
                    case AxisDirection.X: 
                        // Size:
                        flow.Size.X.Value = 0.42652; // 16.79 inches
                        flow.Size.Y.Value = myParent.ExtrusionLength.Value;
                        flow.Normal.X.Value = -.3348;
                        flow.Normal.Y.Value = -.6653;
                        flow.Normal.Z.Value = 0;

                        // Translation:
                        flow.Transform.Translation.Y.Value = 0.25465;
                        flow.Transform.Translation.X.Value = 0.1905;        // 7.5 Inches
                        break;
                    case AxisDirection.NegativeX: 
                        // Size:
                        flow.Size.X.Value = 0.42652; // 16.79 inches
                        flow.Size.Y.Value = myParent.ExtrusionLength.Value;
                        flow.Normal.X.Value = .3348;
                        flow.Normal.Y.Value = -.6653;
                        flow.Normal.Z.Value = 0;
                        
                        // Translation:
                        flow.Transform.Translation.Y.Value = 0.25465;
                        flow.Transform.Translation.X.Value = -0.1905;        // 7.5 Inches
                        break;
                }
                myParent.Inlets.ClearAll();
                myParent.Inlets.Add(flow);
                #endregion

                #region Inlet 2
                flow = new ReturnSupply();
                flow.Name = "inlet_2_" + myParent.Name;
                flow.Size.Z.Value = 0;
                switch (myParent.ExtrusionAxis)
                {
                    case AxisDirection.NegativeZ: 
                        // Size:
                        flow.Size.X.Value = myParent.ExtrusionLength.Value;
                        flow.Size.Y.Value = 0.42652; // 16.79 inches

                        // Rotation:
                        flow.Normal.X.Value = 0;
                        flow.Normal.Y.Value = -.6653;
                        flow.Normal.Z.Value = -.3348;
                        
                        // Translation:
                        flow.Transform.Translation.Y.Value = 0.25465;
                        flow.Transform.Translation.Z.Value = -1.6383;      // 64.5 Inches

                        break;
                    case AxisDirection.Z: 
                        // Size:
                        flow.Size.X.Value = myParent.ExtrusionLength.Value;
                        flow.Size.Y.Value = 0.42652; // 16.79 inches
                        flow.Normal.X.Value = 0;
                        flow.Normal.Y.Value = -.6653;
                        flow.Normal.Z.Value = .3348;
                        
                        // Translation:
                        flow.Transform.Translation.Y.Value = 0.25465;
                        flow.Transform.Translation.Z.Value = 1.6383;
                        break;
                    case AxisDirection.X: 
                        // Size:
                        flow.Size.X.Value = 0.42652; // 16.79 inches
                        flow.Size.Y.Value = myParent.ExtrusionLength.Value;
                        flow.Normal.X.Value = .3348;
                        flow.Normal.Y.Value = -.6653;
                        flow.Normal.Z.Value = 0;

                        // Translation:
                        flow.Transform.Translation.Y.Value = 0.25465;
                        flow.Transform.Translation.X.Value = 1.6383;
                        break;
                    case AxisDirection.NegativeX: 
                        // Size:
                        flow.Size.X.Value = 0.42652; // 16.79 inches
                        flow.Size.Y.Value = myParent.ExtrusionLength.Value;
                        flow.Normal.X.Value = -.3348;
                        flow.Normal.Y.Value = -.6653;
                        flow.Normal.Z.Value = 0;
                        
                        // Translation:
                        flow.Transform.Translation.Y.Value = 0.25465;
                        flow.Transform.Translation.X.Value = -1.6383;
                        break;
                }
                myParent.Inlets.Add(flow);
                #endregion
            }
        }
    }
    
}

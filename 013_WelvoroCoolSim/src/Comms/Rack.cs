/*
 * Models a rack as a geometry brick whose settings are named child values added in the constructor
 * and read back through typed indexer properties. updateEngine turns those settings into a
 * FrameObject tree and hands it to CreateObject. The tree holds a coloured frame, an inner box
 * when the rack holds no servers, flow arrows chosen by the flow type, and a box plus an indicator
 * plane for each cutout. RemoveDucts and RemoveCutouts delete child geometry from the graphics
 * engine and close each child out before emptying its container. check_snapping moves the rack's
 * translation to close small gaps to neighbouring rack rows, using a snapping distance read from
 * preferences. Every typed property casts the indexer result on each access, so it depends on the
 * constructor having added that exact key.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using Welvoro.Graphics.Base;
using Welvoro.Graphics.Interfaces;

using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Graphics.Geometry;

using Welvoro.Comm.Context;
using Welvoro.CoolSim.Singletons;

namespace Welvoro.CoolSim.Comms
{
   public class Rack : GeometryBrickComm
   {
        /// <summary>
        /// Root document captured once at construction; check_snapping searches it for the rack row
        /// container.
        /// </summary>
        CoolSimDoc doc;
        /// <summary>
        /// Backing field for HighlightRack; when true, updateEngine draws the frame in the
        /// "Highlight Color" instead of "Rack Frame".
        /// </summary>
        bool m_highlightRack = false;
        RackRow local_rackrow_once = null;

       #region Serialized fields

       public bool HighlightRack 
        { 
            get{ return m_highlightRack; }
            set{ m_highlightRack = value; }
        }


       /// <summary>
       /// Constructor default is (0, 0, -1); updateEngine uses its X and Z parts to size and place
       /// the front-rear arrow.
       /// </summary>
       public NormalVectorComm FlowDirection
       {
           get { return (NormalVectorComm)this["Flow Direction"]; }
       }
       /// <summary>
       /// Raw integer view of the same "Flow Type" entry that FlowType exposes as an enum;
       /// updateEngine reads this one.
       /// </summary>
       public IntegerComm FlowTypeInteger { get { return (IntegerComm)this["Flow Type"]; } }
       public IContainerComm Servers
       {
           get { return (IContainerComm)this["Servers"]; }
       }

       public IContainerComm Ducts
       {
           get { return (IContainerComm)this["Ducts"]; }
       }

       public IContainerComm Cutouts
       {
           get { return (IContainerComm)this["Cutouts"]; }
       }

       public DoubleComm FlowRate
       {
           get { return (DoubleComm)this["Flow Rate"]; }
       }

       public DoubleComm HeatLoad
       {
           get { return (DoubleComm)this["Heat Load"]; }
       }

       public DoubleComm HeatRejectedByLiquid
       {
           get { return (DoubleComm)this["Heat rejected by liquid"]; }
       }

       public DoubleComm TempRiseExpected
       {
           get { return (DoubleComm)this["Temperature Rise Expected"]; }
       }

       public DoubleComm TempRiseSet
       {
           get { return (DoubleComm)this["Temperature Rise Set"]; }
       }

       public BoolComm UseTotalHeatLoad
       {
           get { return (BoolComm)this["Use Total Heat Load"]; }
       }

       [Category("Rack"), Description("The flow type.")]
       [StateProperty(FieldTypes.Text)]
       public RackFlowType FlowType
       {
           // Casts the stored integer to the enum and writes it back as an int, so FlowType and
           // FlowTypeInteger always agree.
           get { return (RackFlowType)((IntegerComm)this["Flow Type"]).Value; }
           set { ((IntegerComm)this["Flow Type"]).Value = (int)value; }
       }

       #endregion

       public Rack() : base()
        {
            // Assumes the current root document is a CoolSimDoc; any other document type makes
            // this cast throw.
            doc = (CoolSimDoc)CurrentContext.CurrentRootDocument;

            m_canBeSelectedIndividually = false;
            SmallIconResource = "racksbtn.png";

           // These key strings must match the indexer strings in the properties exactly, including
           // the lower-case wording of "Heat rejected by liquid".
           this.Add("Flow Direction", new NormalVectorComm(0, 0, -1));
           this.Add("Flow Type", new IntegerComm(0));
           this.Add("Servers", new ServerContainer());
           this.Add("Ducts", new SimpleGeometryContainer());
           this.Add("Cutouts", new SimpleGeometryContainer());
           this.Add("Flow Rate", new DoubleComm(0.23) { Quantity = "VolumeFlowRate" });
           // Heat load defaults to 4000 with a lower bound of 1.
           this.Add("Heat Load", new DoubleComm(4000) { RangeMin = 1,
               Quantity = "Power"
           });
           // Heat rejected by liquid is bounded to 0..100 with a default of 0.
           this.Add("Heat rejected by liquid", new DoubleComm(0) { RangeMin = 0, RangeMax = 100 });
           // Both temperature rise values default to 13.89, but only the expected rise sets
           // RangeMin to 0.
           this.Add("Temperature Rise Expected",
               new DoubleComm(13.89) { Quantity = "RelativeTemperature",
                   Default = 13.89, RangeMinIsFixed = true, IsDefaultSet = true,
                   ResetIfOutOfRange = true, RangeMin = 0 });
           this.Add("Temperature Rise Set",
               new DoubleComm(13.89) { Quantity = "RelativeTemperature",
                   Default = 13.89, RangeMinIsFixed = true, IsDefaultSet = true,
                   ResetIfOutOfRange = true });
           this.Add("Use Total Heat Load", new BoolComm(false));

            // set the default value of the color to the deault value from the color singleton
            ColorComm csc = CoolSimColors.Instance["RackRow Fill"];
            // Copies the singleton's components instead of keeping the singleton ColorComm, so
            // later edits to this rack's colour do not touch the shared one.
            Color.R.Value = csc.R.Value;
            Color.G.Value = csc.G.Value;
            Color.B.Value = csc.B.Value;
            // Fill alpha is forced to 1 and line alpha to 0; with line alpha at 0, updateEngine
            // falls back to each source colour's own alpha.
            Color.A.Value = 1;
            LineColor.A.Value = 0;
            m_isGeometryCachingEnabled = true;
            IsParentableNode = true;
            IsParentableGeom = true;

            // Begin - add the following to support flow arrows in the rack.
            this.Add( "Top Arrow Radius", new DoubleComm( 0.015, "Length" ) );
            // Arrow sizes are lengths: radius 0.015, tip radius 0.06, default length 0.70, and a
            // tip-to-tail ratio of 0.55.
            this.Add( "Top Arrow Tip Radius", new DoubleComm( 0.06, "Length" ) );// 2.4 inches
            this.Add( "Top Arrow Length", new DoubleComm( 0.70, "Length" ) );
            this.Add( "Top Arrow Tip Tail Ratio", new DoubleComm( 0.55 ) );

            csc = CoolSimColors.Instance[ "Rack Arrow" ];
            // Arrow colours are copied component by component from the colour singleton, the same
            // way as the fill colour above.
            this.Add( "Top Arrow Color", new ColorComm( csc.R.Value, csc.G.Value, csc.B.Value, csc.A.Value ) );

            csc = CoolSimColors.Instance[ "Rack Arrow First" ];
            this.Add( "Top Arrow Color First", new ColorComm( csc.R.Value, csc.G.Value, csc.B.Value, csc.A.Value ) );

            // When true, updateEngine shortens the front-rear arrow so it never exceeds the rack's
            // depth along the flow direction.
            this.Add( "Top Arrow Restrain Length", new BoolComm( true ) );
            // End - add the following to support flow arrows in the rack.
        }


        #region Additional methods

        /// <summary>
        /// Iterates over a new list built from the ducts rather than over the container itself
        /// while each child is closed out. Engine deletion is skipped while IsEditing, and ClearAll
        /// runs even when the container was already empty.
        /// </summary>
        public virtual void RemoveDucts(ICommContext context)
        {
            if (Ducts.Count > 0)
            {
                foreach (GeometryBrickComm gc in new List<GeometryBrickComm>(Ducts.GetCommChildren<GeometryBrickComm>()))
                {
                    // Remove from the Graphics Engine
                    if (!IsEditing)
                    {
                        GraphicsEngine.Delete(gc.GUID);
                    }
                    gc.CloseOut(context);
                }
            }

            this.Ducts.ClearAll();
        }

        /// <summary>
        /// Only children of type Cutout are deleted from the engine and closed out, but ClearAll
        /// still empties the whole container afterwards.
        /// </summary>
        public virtual void RemoveCutouts(ICommContext context)
        {
            if (Cutouts.Count > 0)
            {
                foreach (Cutout gc in new List<Cutout>(Cutouts.GetCommChildren<Cutout>()))
                {
                    // Remove from the Graphics Engine
                    if (!IsEditing)
                    {
                        GraphicsEngine.Delete(gc.GUID);
                    }
                    gc.CloseOut(context);
                }
            }

            this.Cutouts.ClearAll();
        }
        #endregion

        #region Repair and strategy methods

        /// <summary>
        /// Empty override, so repair data passed in is ignored for racks.
        /// </summary>
        protected override void repair(System.Collections.Generic.Dictionary<string, object> data, ICommContext context)
        {
        }

        /// <summary>
        /// The snapping value preference is in feet and is converted to metres; for example 2 ft
        /// gives 0.6096 m. Negative values are clamped to 0. Positions and bounds are taken in the
        /// X/Z plane from the parent RackRow, and the correction is added to this rack's own
        /// translation.
        /// </summary>
        private void check_snapping( ICommContext context )
        {
            // Assumes the geometry parent is a RackRow; any other parent makes this cast throw.
            RackRow rowRack = (RackRow)GetGeometryParent(context);
            Welvoro.Comm.Containers.IPreferencesComm othercomm = (Welvoro.Comm.Containers.IPreferencesComm)((IContainerComm)context.CurrentMainApplication)["Preferences"];
            double snap_val = Math.Max(0, (double)(othercomm.GetPreferenceAsDouble("Advanced/Snapping Parameter", "Snapping Value (in Ft)", context) * .3048));
            double cur_x = rowRack.Transform.Translation.X.Value;
            double cur_y = rowRack.Transform.Translation.Z.Value;

            // Axis-aligned bounds are centre plus or minus half the size; a centre X of 5 with a
            // size of 2 gives 4..6.
            double rack_lx = cur_x - rowRack.Size.X.Value * .5;
            double rack_ux = cur_x + rowRack.Size.X.Value * .5;
            double rack_ly = cur_y - rowRack.Size.Z.Value * .5;
            double rack_uy = cur_y + rowRack.Size.Z.Value * .5;

            RackRowContainer doc_contain = null;
            // Takes the first RackRowContainer found and assumes at least one exists.
            doc_contain = (RackRowContainer)doc.GetCommChildrenByType("RackRowContainer", true)[0];
            List<RackRow> rack_rows = new List<RackRow>();
            foreach (RackRow start_rack in ( (DocumentComm)doc_contain ) )
            rack_rows.Add( start_rack );

            IOrderedEnumerable<RackRow> enumerable_list = rack_rows.OrderBy(x => x.Transform.Translation.X.Value);

            foreach (RackRow end_rack in (DocumentComm)doc_contain)
            {
                // The parent row is skipped so it is never compared against itself.
                if (end_rack == rowRack) { continue; }
                double end_rack_x = end_rack.Transform.Translation.X.Value;
                double end_rack_y = end_rack.Transform.Translation.Z.Value;

                double rack_lx_n = end_rack_x - end_rack.Size.X.Value * .5;
                double rack_ux_n = end_rack_x + end_rack.Size.X.Value * .5;
                double rack_ly_n = end_rack_y - end_rack.Size.Z.Value * .5;
                double rack_uy_n = end_rack_y + end_rack.Size.Z.Value * .5;

                // A row is only a candidate when the parent's centre lies strictly inside that
                // row's X span or its Z span, meaning the two rows line up along one axis.
                if ((rack_lx_n < cur_x && cur_x < rack_ux_n) || (rack_ly_n < cur_y && cur_y < rack_uy_n))
                {
                    // Snaps along X only when both rows have a RowDirection X of exactly +1 or -1.
                    // Example: rack_lx 10 and rack_ux_n 9.7 give a gap of 0.3, which is below
                    // 0.6096, so X drops by 0.3. A gap of zero or less, meaning touching or
                    // overlapping rows, is never moved.
                    if ((end_rack.RowDirection.X.Value == 1 || (end_rack.RowDirection.X.Value == -1))
                        && (rowRack.RowDirection.X.Value == 1 || (rowRack.RowDirection.X.Value == -1)))
                    {
                        if (rack_lx - rack_ux_n < snap_val && rack_lx - rack_ux_n > 0)
                        { this.Transform.Translation.X.Value -= (rack_lx - rack_ux_n); }
                        else if (rack_lx_n - rack_ux < snap_val && rack_lx_n - rack_ux > 0)
                        { this.Transform.Translation.X.Value += (rack_lx_n - rack_ux); }
                    }
                    else if ((end_rack.RowDirection.Z.Value == 1 || (end_rack.RowDirection.Z.Value == -1))
                        && (rowRack.RowDirection.Z.Value == 1 || (rowRack.RowDirection.Z.Value == -1)))
                    {
                        // Same rule along Z for rows whose RowDirection Z is exactly +1 or -1,
                        // closing a positive gap that is smaller than the snap value.
                        if ((rack_ly - rack_uy_n) < snap_val && (rack_ly - rack_uy_n) > 0)
                        { this.Transform.Translation.Z.Value -= (rack_ly - rack_uy_n); }
                        else if ((rack_ly_n - rack_uy) < snap_val && (rack_ly_n - rack_uy) > 0)
                        { this.Transform.Translation.Z.Value += (rack_ly_n - rack_uy); }
                    }
                }
            }
        }

        #endregion
        #region Graphics engine methods

        #region Update graphics engine methods
        protected override void updateEngine(IGraphicsEngine engine, ICommContext context)
        {
            // Nothing is built or sent to the engine when the geometry is inactive or the engine
            // object cannot be created.
            if (!IsGeometryActive || !CanCreateEngineObject(context)) { return; }

            // Calculate the offset to the face of the raised floor that we are using if this rack
            // is actually sitting on a face rather than the display region
            CBTriple<double> offset = getDisplayOffset(context);

            // The rack at index 0 in its parent gets "Top Arrow Color First" on its front-rear
            // arrow, which marks the first rack visually.
            bool firstServer = (this.GetIndexInParent() == 0);

            FrameObject obj = new FrameObject();
            obj.Name = Name;
            obj.Size.Set(Size.X.Value, Size.Y.Value, Size.Z.Value);

            Welvoro.Comm.Graphics.Interfaces.IGeometryComm parGeom = GetGeometryParent(context);
            // The frame position is the rack translation plus the display offset of the floor face
            // it rests on.
            obj.Translation.Set(Transform.Translation.X.Value + offset.First,
                Transform.Translation.Y.Value + offset.Second,
                Transform.Translation.Z.Value + offset.Third);
            obj.Margin = 0.025;

            double a = 0;
            // a takes the line alpha only when the geometry is visible and that alpha is positive;
            // otherwise it is 0.
            if (this.IsGeometryVisible && LineColor.A.Value > 0) { a = LineColor.A.Value; }                     // but if visible and line alpha is greater than zero, use it as alpha
            double alpha_value = a;                                                                             // initialize the alpha holder to this alpha that we have

            ColorComm src_color = CoolSimColors.Instance["Rack Frame"];                              // initialize the color source to the rack frame
            if (HighlightRack) { src_color = CoolSimColors.Instance["Highlight Color"]; obj.Margin = 0.025; }   // if highlight selected, use highlight color

            // Visible with a at 0 uses the source colour's alpha; invisible keeps 0. With the
            // constructor's line alpha of 0 and a visible rack, the frame alpha therefore comes
            // from "Rack Frame". The same test is repeated for each arrow and cutout colour below.
            alpha_value = (IsGeometryVisible && (a == 0)) ? src_color.A.Value : alpha_value;                    // if geometry is visible and not alpha fully transparent, then use the source alpha

            obj.Color.Set(src_color.R.Value, src_color.G.Value, src_color.B.Value, alpha_value);                // set the actual object color

            // The result of this call is not used here.
            context.CurrentApplication.IsRunningDebugGraphicsMode(context);

            // The inner box is drawn only for a rack with no servers; shrinking it by 0.001 on
            // each axis keeps its faces just inside the frame.
            if (Servers.Count == 0)
            {
                double thickness = 0.001;

                BoxObject rackChannel = new BoxObject();
                rackChannel.Name = obj.Name + " Server";

                RackRowContainer rowCont = RackRowContainer.Of(this);
                if ((rowCont != null) && rowCont.ColorsRacks)
                {
                    System.Drawing.Color pt = rowCont.PowerViewColorOf(this);
                    // Converts 0..255 colour bytes to 0..1, so 255 becomes 1.0 and 128 about
                    // 0.502; alpha comes from the rack's own fill colour.
                    rackChannel.Color.Set(pt.R / 255.0, pt.G / 255.0, pt.B / 255.0, (Color.A.Value));
                }
                else
                {
                    rackChannel.Color.Set(Color.R.Value, Color.G.Value, Color.B.Value, Color.A.Value);
                }
                rackChannel.Size.Set(Size.X.Value - thickness, Size.Y.Value - thickness, Size.Z.Value - thickness);

                obj.AddChild(rackChannel);
            }

            // These are the front - rear, or the top arrow inside the rack object
            obj.TextFaces = Welvoro.Graphics.Base.AlignFaces.Front | Welvoro.Graphics.Base.AlignFaces.Back | Welvoro.Graphics.Base.AlignFaces.Top;
            // Do we have record to show the 2d flow arrows to show that fluid flow is direct from front to back of rack
            RackFlowType ft = (RackFlowType)FlowTypeInteger.Value;
            // When CoolSimDoc.isLoadedModel is true, all arrows and cutouts are skipped and only
            // the frame and inner box are built.
            if (!CoolSimDoc.isLoadedModel) {
            ColorComm csc;
            // The front-rear arrow is drawn for FrontRear, FrontRearTop and FrontTop.
            if ((ft == RackFlowType.FrontRear) || 
                (ft == RackFlowType.FrontRearTop) || 
                (ft == RackFlowType.FrontTop) )
            {
                ArrowObject ar = new ArrowObject();
                ar.Name = obj.Name + " FrontRearArrow";
                ar.Radius = ((DoubleComm)this[ "Top Arrow Radius" ]).Value;
                ar.TipRadius = ((DoubleComm)this[ "Top Arrow Tip Radius" ]).Value;
                ar.TipToTailRatio = ((DoubleComm)this[ "Top Arrow Tip Tail Ratio" ]).Value;

                double scale_factor = 1;
                double dl = ((DoubleComm)this[ "Top Arrow Length" ]).Value;
                // Projects the rack size onto the flow direction in plan. With flow (0, 0, -1) and
                // a Size.Z of 0.6 the result is -0.6, and since 0.70 > 0.6 the scale is 0.6 / 0.7,
                // giving an arrow length of 0.6. A zero projection leaves the length unscaled.
                double flow_dotted_product = FlowDirection.X.Value * Size.X.Value + FlowDirection.Z.Value * Size.Z.Value;
                if( ((BoolComm)this[ "Top Arrow Restrain Length" ]).Value && (dl > Math.Abs( flow_dotted_product )) && (flow_dotted_product != 0) )
                {
                    scale_factor = Math.Abs( flow_dotted_product ) / dl;
                }
                ar.Length = dl * scale_factor;

                csc = ( ColorComm ) this[ "Top Arrow Color" ];
                if( firstServer )
                    csc = ( ColorComm ) this[ "Top Arrow Color First" ];
                alpha_value = (IsGeometryVisible && (a == 0)) ? csc.A.Value : alpha_value;                    // if geometry is visible and not alpha fully transparent, then use the source alpha
                ar.Color.Set( csc.R.Value, csc.G.Value, csc.B.Value, alpha_value );                // set the actual object color

                var vec = new Welvoro.Graphics.Base.Vec3<double>( FlowDirection.X.Value, FlowDirection.Y.Value, FlowDirection.Z.Value );
                ar.Axis = Welvoro.Graphics.Base.Util.Vec3ToAxisEnum( vec );

                // Moves the arrow back by half its length along the flow, so it is centred on the
                // rack, and lifts it to half the frame height.
                ar.Translation.Set( -.5 * ar.Length * FlowDirection.X.Value, .5 * obj.Size.Y, -.5 * ar.Length * FlowDirection.Z.Value );
                obj.AddChild( ar );
            }
                // The top arrow is drawn for FrontTop, FrontRearTop and BottomTop, so FrontTop and
                // FrontRearTop get both arrows. It points along +Y, always uses the full length
                // and never uses the first-rack colour.
                if ( (ft == RackFlowType.FrontTop) || 
                    (ft == RackFlowType.FrontRearTop) || 
                    (ft == RackFlowType.BottomTop) )
                {
                    ArrowObject ar = new ArrowObject();
                    ar.Name = obj.Name + " TopArrow";
                    ar.Radius = ((DoubleComm)this["Top Arrow Radius"]).Value;
                    ar.TipRadius = ((DoubleComm)this["Top Arrow Tip Radius"]).Value;
                    ar.TipToTailRatio = ((DoubleComm)this["Top Arrow Tip Tail Ratio"]).Value;
                    ar.Length = ((DoubleComm)this["Top Arrow Length"]).Value;

                    csc = (ColorComm)this["Top Arrow Color"];
                    alpha_value = (IsGeometryVisible && (a == 0)) ? csc.A.Value : alpha_value;                    // if geometry is visible and not alpha fully transparent, then use the source alpha
                    ar.Color.Set(csc.R.Value, csc.G.Value, csc.B.Value, alpha_value);                // set the actual object color

                    ar.Axis = Welvoro.Graphics.Base.Axis.Y;
                    ar.Translation.Set(0, .5 * obj.Size.Y, 0);
                    obj.AddChild(ar);
                }



                // The tile offset serves as the outline thickness for the cutout boxes and
                // indicator planes.
                double outline_thickness = CoolSimConstants.Instance.TileOffset.Value;
                // Add the cable cutouts
                // code begins here
                foreach (Cutout cc in Cutouts)
                {
                    BoxObject ccgc = new BoxObject();
                    ccgc.Name = cc.Name;
                    // get color from singleton
                    csc = CoolSimColors.Instance["Cable Cutout"];
                    alpha_value = (IsGeometryVisible && (a == 0)) ? csc.A.Value : alpha_value;                    // if geometry is visible and not alpha fully transparent, then use the source alpha
                    ccgc.Color.Set(csc.R.Value, csc.G.Value, csc.B.Value, alpha_value);               // set the alpha channel
                    // get color from singleton
                    csc = CoolSimColors.Instance["Cable Cutout Outline"];
                    alpha_value = (IsGeometryVisible && (a == 0)) ? csc.A.Value : alpha_value;                    // if geometry is visible and not alpha fully transparent, then use the source alpha
                    ccgc.ScribeColor.Set(csc.R.Value, csc.G.Value, csc.B.Value, alpha_value);         // set the alpha channel
                    ccgc.Scribe = true;
                    // Each cutout box is made 2 × outline_thickness taller than the cutout itself.
                    ccgc.Size.Set(cc.Size.X.Value, 
                        cc.Size.Y.Value + 2 * outline_thickness, 
                        cc.Size.Z.Value);
                    ccgc.Translation.Set(cc.Transform.Translation.X.Value, 
                        cc.Transform.Translation.Y.Value,
                        cc.Transform.Translation.Z.Value);
                    obj.AddChild(ccgc);

                    // Create an outline planeobj in the 3rd dimension to help indicate the depth of the opening.
                    PlaneObject planeObj = new PlaneObject();
                    planeObj.Name = ccgc.Name + " Indicator";
                    // get color from singleton
                    csc = CoolSimColors.Instance["Cable Cutout Outline"];
                    alpha_value = (IsGeometryVisible && (a == 0)) ? csc.A.Value : alpha_value;                    // if geometry is visible and not alpha fully transparent, then use the source alpha
                    planeObj.Color.Set(csc.R.Value, csc.G.Value, csc.B.Value, alpha_value);           // set the alpha channel
                    // get color from singleton
                    csc = CoolSimColors.Instance["Cable Cutout Outline"];
                    alpha_value = (IsGeometryVisible && (a == 0)) ? csc.A.Value : alpha_value;                    // if geometry is visible and not alpha fully transparent, then use the source alpha
                    planeObj.LineColor.Set(csc.R.Value, csc.G.Value, csc.B.Value, alpha_value);        // set the alpha channel
                    planeObj.Filled = true;
                    planeObj.SizeX = (float)ccgc.Size.X;
                    planeObj.SizeZ = (float)ccgc.Size.Z;
                    // The indicator plane faces opposite to the cutout's normal.
                    planeObj.Normal.Set(-cc.Normal.X.Value, -cc.Normal.Y.Value, -cc.Normal.Z.Value);
                    // The plane is pushed along its reversed normal by the rack size plus the
                    // outline thickness in X and Z, and raised to half the rack height plus the
                    // outline thickness.
                    planeObj.Translation.Set(cc.Transform.Translation.X.Value + (Size.X.Value + outline_thickness) * planeObj.Normal.X,
                        .5 * Size.Y.Value + outline_thickness,
                        cc.Transform.Translation.Z.Value + (Size.Z.Value + outline_thickness) * planeObj.Normal.Z);
                    obj.AddChild(planeObj);
                    }
            }

            // Sends the finished frame tree, with all of its children, to the engine in one call.
            CreateObject(obj, true);
        }
        #endregion
        #endregion
        #region framework method override
        /// <summary>
        /// Returns the field names "Type" and "MakerName" for this framework override.
        /// </summary>
        protected override System.Collections.Generic.List<string> getFilterFields()
        {
            return new System.Collections.Generic.List<string>(new string[] { "Type", "MakerName" });
        }

        #endregion
  }
}

using System;
using System.Collections.Generic;
using Welvoro.Comm;
using Welvoro.Comm.Containers;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.CoolSim.Comms;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Graphics.Base;

namespace Welvoro.CoolSim.Comms
    {
    /// <summary>
    /// Chiller container for Grouping together Chillers containers
    /// </summary>
    public class Chiller : GeometryBrickComm
        {

        /// <summary>
        /// Computed result initial Y (the center Y of Chiller)
        /// </summary>
        public double initY;

        //boolean hilight
        private bool m_highlightChiller = false;
        /// <summary>
        /// When set, the next updateEngine call draws an orange frame around the chiller.
        /// </summary>
        public bool HighlightChiller
            {
            get { return m_highlightChiller; }
            set { m_highlightChiller = value; }
            }

        //Chiller Type
        public ChillerType ChillersType
            {
            // The setting is stored as an IntegerComm under "Chiller Type", so it throws if that
            // entry is missing or holds another type; the constructor adds the entry before this
            // property is first used.
            get { return (ChillerType)((IntegerComm)this["Chiller Type"]).Value; }
            set { ((IntegerComm)this["Chiller Type"]).Value = (int)value; }
            }
        
        // Condensor Type for chiller
        public CondensorType CondensorsType
            {
            get { return (CondensorType)((IntegerComm)this["Condensor Type"]).Value; }
            // The enum is kept as an int, so the cast and the enum's integer values must stay
            // matched to the data already saved.
            set { ((IntegerComm)this["Condensor Type"]).Value = (int)value; }
            }

        // Chiller WaterReset Type, fixed or outdoor temperature reset
        public ChillerWaterResetType ChillersWaterResetType
            {
            get { return (ChillerWaterResetType)((IntegerComm)this["Chiller Water Reset Type"]).Value; }
            set { ((IntegerComm)this["Chiller Water Reset Type"]).Value = (int)value; }
            }

        // Chiller midpoint Axis for Z or X
        private ChillerMidpointAxis m_midpointAxis;
        public ChillerMidpointAxis MidPointAxis
            {
            get { return m_midpointAxis; }
            // Unlike the other settings, this value lives in a plain field, not in a child comm.
            set { m_midpointAxis = value;}
            }

        // Chiller Water entering temperature
        public DoubleComm WaterTemperature
            {
            // This returns the live DoubleComm, so callers can change the value in place.
            get { return (DoubleComm)this["Entering Water Temperature"]; }
            }
            
        // Chiller Condensor entering temperature
        public DoubleComm CondensorWaterSupplyTemperature
            {
            get { return (DoubleComm)this["Condensor Water Supply Temperature"]; }
            }
        // Chiller Water DeltaT temperature
        public DoubleComm ChillerWaterDeltaT
            {
            get { return (DoubleComm)this["Chiller Water DeltaT"]; }
            }


        // Chiller Rated Capacity which is user input
        public DoubleComm RatedCapacity
            {
            get { return (DoubleComm)this["Rated Capacity"]; }
            }

        // Chiller On / Off 
        public BoolComm ChillerOn
            {
            get { return (BoolComm)this["Chiller On"]; }
            }

         /// <summary>
         ///   a collection of ChillerCoefficientsDataItem objects associated with the chiller
        /// </summary>
        public ChillerCoefficientsData ChillerCoefficientsData
            {
              // This cast relies on the constructor having added this key with a
              // ChillerCoefficientsData.
              get { return (ChillerCoefficientsData)this["Chiller Coefficients Data"]; }
            }

        public ChillerCoefficientsDataItem ChillerCoefficientsDataItem
            {
                // This standalone item is separate from the items held inside
                // ChillerCoefficientsData.
                get { return (ChillerCoefficientsDataItem)this["Chiller Coefficients Data Item"]; }
            }


        /// <summary>
        /// Constructor
        /// </summary>
        public Chiller()
            {
            // The same icon is used by ChillerContainer.
            SmallIconResource = "chiller_button48x48.png";
            ContainerNotStoredInDB = false;
            UseDirectEditDialog = true;

            //Chiller type
            this.Add("Chiller Type", new IntegerComm(0));
            // The IntegerComm has to be added before the typed setter runs, because the setter
            // looks the entry up by key.
            ChillersType = ChillerType.Reciprocating;

            //Condensor type
            this.Add("Condensor Type", new IntegerComm(0));
            // The default condenser type is AirCooled; the raw 0 in the IntegerComm is replaced
            // straight away.
            CondensorsType = CondensorType.AirCooled;

            //Water reset type, fixed or outdoor temperature reset
            this.Add("Chiller Water Reset Type", new IntegerComm(0));
            ChillersWaterResetType = ChillerWaterResetType.Fixed;

            DoubleComm wt  = new DoubleComm();
            wt.Quantity = "Temperature";
            // Values are parsed together with their unit, so each DoubleComm is given its Quantity
            // before ValueFromString is called.
            wt.ValueFromString("50 F");
            this.Add("Entering Water Temperature", wt);
          
            DoubleComm cond = new DoubleComm();
            cond.Quantity = "Temperature";
            cond.ValueFromString("85 F");
            this.Add("Condensor Water Supply Temperature", cond);
            
            DoubleComm wDeltaT = new DoubleComm();
            wDeltaT.Quantity = "Temperature";
            // This 12 F value is a difference, so it is scaled by 5/9 to kelvin and not passed
            // through the absolute temperature conversion used above.
            wDeltaT.Value = 12.0 * 5.0 / 9.0;
            this.Add("Chiller Water DeltaT", wDeltaT);

            DoubleComm cap = new DoubleComm();
            cap.Quantity = "CoolingCapacity";
            // The default rated capacity is 800 kW.
            cap.ValueFromString("800 kW");
            this.Add("Rated Capacity", cap);


            //  Chiller Coefficients Data
            this.Add("Chiller Coefficients Data", new ChillerCoefficientsData());
            // The coefficients table starts out empty; InitializeChillerCoefficientsData fills it
            // with the six default values.
            this.Add("Chiller Coefficients Data Item", new ChillerCoefficientsDataItem());
            
            // A new chiller starts switched on.
            this.Add("Chiller On", new BoolComm(true));


            }

        // Override repair to exit for non own chillers!
        protected override void repair(Dictionary<string, object> data, Welvoro.Comm.Context.ICommContext context)
            {
            // Stops here when the geometry is not active, so objects pasted from the clipboard do
            // no room lookup and do not run base.repair.
            if (!IsGeometryActive)
                return;  //this is a comm pasted from clipboard

            //create Bounds so it can be quickly found later via Search manager.
            IContainerComm cd = GetNextCommParentByType("CoolSimDoc");
            Room room = null;
            if (cd is CoolSimDoc)
                {
                // Inside a CoolSimDoc, the room comes from the document; otherwise the
                // GeometryParent id is looked up.
                room = ((CoolSimDoc)cd).GetRoom();
                }
            else
                {
                if (string.IsNullOrEmpty(GeometryParent) == false)
                    {
                    IGeometryComm igparent = Welvoro.Comm.Singletons.SearchManager.Instance.GetGuidById<IGeometryComm>(GeometryParent, context);
                    // A parent that is found but is not a Room is ignored.
                    if (igparent != null && igparent is Room)
                        room = (Room)igparent;
                    }
                }

            if (room != null)
                room.GetAllBounds(context);

            base.repair(data, context);

            }

        // Update Engine
        protected override void updateEngine(Welvoro.Graphics.Interfaces.IGraphicsEngine engine, Welvoro.Comm.Context.ICommContext context)
            {
            // Nothing is drawn while the object is being edited or when its geometry is inactive.
            if (IsGeometryActive && !IsEditing)
                {
                // The display offset shifts the stored translation into view coordinates, for
                // example X 2.0 with an offset of 0.5 gives 2.5.
                CBTriple<double> offset = getDisplayOffset(context);

                BoxObject mainBox = new BoxObject();
                mainBox.Name = Name;
                mainBox.TextFaces = Welvoro.Graphics.Base.AlignFaces.Top | Welvoro.Graphics.Base.AlignFaces.Back | Welvoro.Graphics.Base.AlignFaces.Front;

                mainBox.Color = new Welvoro.Graphics.Base.Color(Color.R.Value,
                    Color.G.Value,
                    Color.B.Value,
                    Color.A.Value);
                // The box uses the object's full size and is placed at its translation plus the
                // display offset.
                mainBox.Size.Set(Size.X.Value, Size.Y.Value, Size.Z.Value);

                mainBox.Translation.Set(Transform.Translation.X.Value + offset.First,
                    Transform.Translation.Y.Value + offset.Second,
                    Transform.Translation.Z.Value + offset.Third);

                if (HighlightChiller)
                    {
                    // Create Hilight Object
                    FrameObject highlightBox = new FrameObject();
                    //set size to be sure it displays correctly
                    highlightBox.Size.Set(Size.X.Value, Size.Y.Value, Size.Z.Value);
                    // The frame is a child of the box, so a translation of zero places it on the
                    // box itself.
                    highlightBox.Translation.Set(0.0, 0.0, 0.0);
                    highlightBox.Margin = 0.025;
                    // The frame color is orange, RGB 1, 0.4, 0.
                    highlightBox.Color.Set(1, .4, 0.0);
                    highlightBox.TextFaces = Welvoro.Graphics.Base.AlignFaces.Front;
                    mainBox.AddChild(highlightBox);
                    }
                // The highlight frame must be added before CreateObject is called, or it is not
                // part of the drawn object.
                CreateObject(mainBox);

                }
            }

        /// <summary>
        /// Get the object base name.
        /// Could be override to change object base name (default is name of comm object)
        /// </summary>
        /// <returns>object name.</returns>
        protected override string getBaseName()
            {
            // Returns a fixed base name instead of the default comm name.
            return "Chiller";
            }


        /// <summary>
        /// Initialize the fixed chiller coefficients data item.
        /// </summary>
        public void InitializeChillerCoefficientsData()
            {
            // Chiller coefficients data table will always contain 6 data pairs
            ChillerCoefficientsData.ClearAllData();
            // Any existing items are cleared first, so calling this again still leaves exactly six
            // items.
            for (int i = 0; i < 6; i++)
                {
                ChillerCoefficientsDataItem item = new ChillerCoefficientsDataItem();
                ChillerCoefficientsData.AddDataItem(item);
                }

            // Initialize coefficients data table values
            ChillerCoefficientsData.GetItem(0).CoefficientsVal.Value = 0.5761729;
            ChillerCoefficientsData.GetItem(1).CoefficientsVal.Value = 0.0206313;
            ChillerCoefficientsData.GetItem(2).CoefficientsVal.Value = 0.0000776;
            ChillerCoefficientsData.GetItem(3).CoefficientsVal.Value = -0.0035118;
            ChillerCoefficientsData.GetItem(4).CoefficientsVal.Value = 0.0000031;
            ChillerCoefficientsData.GetItem(5).CoefficientsVal.Value = -0.0000786;
            }

        }
    }

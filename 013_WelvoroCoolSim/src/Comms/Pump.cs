/*
 * Models a box-shaped pump with child settings for modelling method, electric power per unit of
 * flow, two on/off flags and a coefficient table. The constructor adds these children and then
 * fills the table with four default coefficients. updateEngine draws the box shifted by the
 * display offset, framed when HighlightPump is set. It then calls createLines, which computes four
 * anchor points on the pump's top and on each attached object and passes each pair of anchor sets
 * to CanvasLineManager. repair only locates the room and requests its bounds before the base
 * repair.
 */
using System.Collections.Generic; 
using System.Linq; 
 
using Welvoro.Comm; 
using Welvoro.Comm.Base; 
using Welvoro.Comm.Graphics; 
using Welvoro.Comm.Atoms; 
using Welvoro.Comm.Containers; 
using Welvoro.Comm.Utils; 
using Welvoro.Comm.Singletons; 
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Context; 
using Welvoro.Comm.Graphics.ViewSpec;

using Welvoro.Graphics.Base; 
 
namespace Welvoro.CoolSim.Comms { 
    public class Pump : GeometryBrickComm { 
        /// <summary>
        /// When true, updateEngine adds an orange frame around the drawn box.
        /// </summary>
        private bool m_highlightPump = false; 

    public List<Pump> CondensorPump { get; set; } 

    public List<Pump> ChillerPump { get; set; } 

    public bool HighlightPump { 
      get { return m_highlightPump; } 
      set { m_highlightPump = value; } 
    } 

    /// <summary>
    /// Each accessor below casts the child stored under its key by the constructor; a key changed
    /// in one place and not the other breaks the accessor.
    /// </summary>
    public IntegerComm PumpModellingMethod { 
      get { return (IntegerComm)this["Pump Modelling Method"]; } 
    } 

    public DoubleComm ElectricPower { 
      get { return (DoubleComm)this["Electric Power Per Unit of Flow"]; } 
    } 

    public BoolComm ChillerPumpOn { 
      get { return (BoolComm)this["Chiller Pump On"]; } 
    } 

    public BoolComm CondensorPumpOn { 
      get { return (BoolComm)this["Condensor Pump On"]; } 
    } 

    public ChillerCoefficientsData PumpCoefficientsData { 
      get { return (ChillerCoefficientsData)this["Pump Coefficients Data"]; } 
    }  

    public ChillerCoefficientsDataItem PumpCoefficientsDataItem { 
      get { return (ChillerCoefficientsDataItem)this["Pump Coefficients Data Item"]; } 
    } 
 
        public Pump() : base() {
            SmallIconResource = "pump_button_48x48.png";
            ContainerNotStoredInDB = false;
            UseDirectEditDialog = true;

            DoubleComm pPower = new DoubleComm();
            pPower.Quantity = "Power";
            // The power value is parsed from text that includes its unit, after Quantity is set to
            // "Power".
            pPower.ValueFromString("100 w/gpm");


            // Every child is added before any accessor is used, since the accessors look children
            // up by these keys.
            this.Add("Pump Modelling Method", new IntegerComm(0));
            this.Add("Electric Power Per Unit of Flow", pPower);

            this.Add("Chiller Pump On", new BoolComm(true));
            this.Add("Condensor Pump On", new BoolComm(true));

            this.Add("Pump Coefficients Data", new ChillerCoefficientsData());
            this.Add("Pump Coefficients Data Item", new ChillerCoefficientsDataItem());

            PumpCoefficientsData.ContainerNotStoredInDB = false;

            // Must follow the Adds above because it reads PumpModellingMethod and
            // PumpCoefficientsData.
            InitializePumpCoefficientsData();
        }

        /// <summary>
        /// Inactive pumps skip the room lookup and the base repair; otherwise the room comes from
        /// the nearest CoolSimDoc ancestor, else from the GeometryParent GUID when that resolves to
        /// a Room.
        /// </summary>
        protected override void repair(Dictionary<string, object> data, ICommContext context) {
            if (!IsGeometryActive) {
                return; // can't repair inactive pumps. 
            }

            IContainerComm parent = GetNextCommParentByType("CoolSimDoc");
            Room roomData = null;

            if (parent is CoolSimDoc) {
                roomData = ((CoolSimDoc)parent).GetRoom();
            }
            else {
                if (!string.IsNullOrEmpty(GeometryParent)) {
                    var parentObject = SearchManager.Instance.GetGuidById<IGeometryComm>(GeometryParent, context);
                    if (parentObject != null && parentObject is Room) {
                        roomData = (Room)parentObject;
                    }
                }
            }

            if (roomData != null) {
                roomData.GetAllBounds(context);
            }

            base.repair(data, context);
        }

        protected override void updateEngine(Welvoro.Graphics.Interfaces.IGraphicsEngine engine, ICommContext context) {
            if (IsGeometryActive && !IsEditing) {
                // The box position adds the display offset on all three axes.
                CBTriple<double> displayOffset = this.getDisplayOffset(context);

                BoxObject gridBox = new BoxObject();
                gridBox.Name = Name;
                gridBox.TextFaces = AlignFaces.Front | AlignFaces.Bottom;
                gridBox.Color = new Welvoro.Graphics.Base.Color(Color.R.Value, Color.G.Value, Color.B.Value, Color.A.Value);
                gridBox.Size.Set(Size.X.Value, Size.Y.Value, Size.Z.Value);
                gridBox.Translation.Set(Transform.Translation.X.Value + displayOffset.First,
                                        Transform.Translation.Y.Value + displayOffset.Second,
                                        Transform.Translation.Z.Value + displayOffset.Third);

                if (HighlightPump) {
                    // The frame is a child of the box, so a zero translation places it at the
                    // box's own origin; it has the box's size, a 0.025 margin and RGB color (1.0,
                    // 0.40, 0).
                    FrameObject pumpHighlightFrame = new FrameObject();
                    pumpHighlightFrame.Size.Set(Size.X.Value, Size.Y.Value, Size.Z.Value);
                    pumpHighlightFrame.Translation.Set(0.0, 0.0, 0.0);
                    pumpHighlightFrame.Margin = 0.025;
                    pumpHighlightFrame.Color.Set(1.0, 0.40, 0);
                    pumpHighlightFrame.TextFaces = AlignFaces.Bottom;
                    gridBox.AddChild(pumpHighlightFrame);
                }

                CreateObject(gridBox);
                // The context's root document is set to this pump's before the context is handed
                // to createLines.
                context.CurrentRootDocument = RootDocument;
                createLines(context);
				
				
            }
        }

        protected override string getBaseName() {
            return "Pump";
        }


        /// <summary>
        /// This sets the pump model coefficients to the defaults when the data is not explicitly specified. 
        /// </summary>
        public void InitializePumpCoefficientsData() {
            // Resets to method 0, clears the table and adds four empty items so that indices 0 to
            // 3 exist before the defaults are written; GetItem below needs those four items.
            PumpModellingMethod.Value = 0;
            PumpCoefficientsData.ClearAllData();
            // create empty pump data.
            for (int i = 0; i < 4; i++) {
                ChillerCoefficientsDataItem tempData = new ChillerCoefficientsDataItem();
                PumpCoefficientsData.AddDataItem(tempData);
            }
            // This are the pump medel defaults.
            PumpCoefficientsData.GetItem(0).CoefficientsVal.Value = 0.0015;
            PumpCoefficientsData.GetItem(1).CoefficientsVal.Value = 0.0052;
            PumpCoefficientsData.GetItem(2).CoefficientsVal.Value = 1.1086;
            PumpCoefficientsData.GetItem(3).CoefficientsVal.Value = -0.1164;
        }

        public void createLines(ICommContext context) {
            CBTuple<DoubleTriple> pumpBound = GetBounds(context);
            List<DoubleTriple> pumpAnchors = new List<DoubleTriple>();
            List<DoubleTriple> attachedAnchors = new List<DoubleTriple>();

            // When the bounds match Size, the anchors are the midpoints of the four top edges:
            // bounds (0,0,0) to (2,1,4) with size 2 x 1 x 4 give north (1,1,0), west (0,1,2),
            // south (2,1,2) and east (1,1,4).
            DoubleTriple pumpTopNorthVertice = new DoubleTriple {
                X = pumpBound.First.X + Size.X.Value*0.5,
                Y = pumpBound.First.Y + Size.Y.Value,
                Z = pumpBound.First.Z
            };
            DoubleTriple pumpTopWestVertice = new DoubleTriple {
                X = pumpBound.First.X ,
                Y = pumpBound.First.Y + Size.Y.Value,
                Z = pumpBound.First.Z + Size.Z.Value*0.5
            };
            // South and east start from the second bound corner and take its Y directly, while
            // north and west add Size.Y to the first corner's Y.
            DoubleTriple pumpTopSouthVertice = new DoubleTriple {
                X = pumpBound.Second.X,
                Y = pumpBound.Second.Y,
                Z = pumpBound.Second.Z - Size.Z.Value*0.5
            };
            DoubleTriple pumpTopEastVertice = new DoubleTriple {
                X = pumpBound.Second.X - Size.X.Value * 0.5,
                Y = pumpBound.Second.Y,
                Z = pumpBound.Second.Z
            };

            pumpAnchors.Add(pumpTopNorthVertice);
            pumpAnchors.Add(pumpTopWestVertice);
            pumpAnchors.Add(pumpTopSouthVertice);
            pumpAnchors.Add(pumpTopEastVertice);

            // With nothing attached the method returns after building the pump anchors, and no
            // line is drawn.
            if (AttachedObjectsList.Count == 0 || AttachedObjectsList.Count == 0)
            {
                return;
            }

            foreach (StringComm strComm in AttachedObjectsList)
            {
               // Each entry holds the GUID of an attached object; entries that no longer resolve
               // are skipped.
               var attachedObject = (GeometryComm)SearchManager.Instance.GetGuidById(strComm.DisplayValue, context);
               if (attachedObject == null)
               {
                   continue;
               }
               // Attached anchors follow the same four-point scheme using the attached object's
               // own bounds and size; a resolved object that is not a GeometryComm makes the
               // earlier cast throw.
               CBTuple<DoubleTriple> attachedObjectBound = attachedObject.GetBounds(context);

                DoubleTriple attachedObjectTopNorthVertice = new DoubleTriple {
                    X = attachedObjectBound.First.X + attachedObject.Size.X.Value*0.5,
                    Y = attachedObjectBound.First.Y + attachedObject.Size.Y.Value,
                    Z = attachedObjectBound.First.Z
                };
                DoubleTriple attachedObjectTopWestVertice = new DoubleTriple {
                    X = attachedObjectBound.First.X,
                    Y = attachedObjectBound.First.Y + attachedObject.Size.Y.Value,
                    Z = attachedObjectBound.First.Z + attachedObject.Size.Z.Value * 0.5
                };
                DoubleTriple attachedObjectTopSouthVertice = new DoubleTriple {
                    X = attachedObjectBound.Second.X,
                    Y = attachedObjectBound.Second.Y,
                    Z = attachedObjectBound.Second.Z - attachedObject.Size.Z.Value * 0.5
                };
                DoubleTriple attachedObjectTopEastVertice = new DoubleTriple {
                    X = attachedObjectBound.Second.X - attachedObject.Size.X.Value * 0.5,
                    Y = attachedObjectBound.Second.Y,
                    Z = attachedObjectBound.Second.Z
                };

                attachedAnchors.Clear();
                attachedAnchors.Add(attachedObjectTopNorthVertice);
                attachedAnchors.Add(attachedObjectTopWestVertice);
                attachedAnchors.Add(attachedObjectTopSouthVertice);
                attachedAnchors.Add(attachedObjectTopEastVertice);

                // attachedAnchors is cleared for each object, so each call receives only the current
                // object's anchors.
                Welvoro.Comm.Graphics.ViewSpec.CanvasLineManager.Instance.CreateLinePath(pumpAnchors, attachedAnchors, pumpBound, attachedObjectBound, this, attachedObject, context, false);
            }
        }

    } // Pump 
} 

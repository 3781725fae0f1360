/*
 * Models an air inlet or outlet as a box in a room: it holds its flow settings as named child
 * values, snaps itself to nearby blocks, and draws itself with a direction arrow. The constructor
 * stores each child value under a string key, and the typed properties cast it back out by that
 * key. On each redraw, updateEngine snaps the position first and then builds a render box. Next it
 * sets the arrow's axis or rotation from inlet or outlet state, group membership, room halves or
 * the two angles held in UnitVector, and refreshes model_data through Model_Data and Data_Format.
 * repair fits the object to the enclosing room's bounds before handing on to the base class.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using System.ComponentModel;
using Welvoro.Comm.Context;
using Welvoro.Graphics.Base;
using Welvoro.Comm.Base;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Singletons;
using Welvoro.Graphics.Interfaces;
using Welvoro.Comm.Containers;
using Welvoro.RSFLib;
using Welvoro.CoolSimRSFLib;

namespace Welvoro.CoolSim.Comms
{
  /// <summary>
  /// User settings live either in plain fields marked StateProperty or in child comms added by the
  /// constructor; the getters below read the child comms back by key.
  /// </summary>
  public class VelocityIO : GeometryBrickComm
  {
    /// <summary>
    /// Chooses between the inlet and outlet branches in updateEngine; it starts true, so a new
    /// object starts as an inlet.
    /// </summary>
    bool m_isInlet = true;

    [Category("VelocityIO"), Description("."), StateProperty(FieldTypes.Boolean)]
    public bool IsInlet
    {
      get { return m_isInlet; }
      set { m_isInlet = value; }
    }

    /// <summary>
    /// When true, the arrow follows a coordinate axis. When false, directionArrowFlow does nothing
    /// and an inlet arrow is turned instead by the rotation built from the UnitVector angles.
    /// </summary>
    bool m_isNormalToSurface = true;


    /// <summary>
    /// When false, updateEngine adds an orange frame around the box; when true, the frame is left
    /// out.
    /// </summary>
    public bool HighlightVelocityIO
      {
          get { return m_highlightVelocityIO; }
          set { m_highlightVelocityIO = value; }
      }
    [Category("VelocityIO"), Description("."), StateProperty(FieldTypes.Boolean)]
    public bool IsOnRoom
      {
          get { return m_isOnRoom; }
          set { m_isOnRoom = value; }
      }

    [Category("VelocityIO"), Description("."), StateProperty(FieldTypes.Boolean)]
    public bool IsNormalToSurface
    {
      get { return m_isNormalToSurface; }
      set { m_isNormalToSurface = value; }
    }

    /// <summary>
    /// Although it is a vector type, GetRotationMatrix and Model_Data read its X and Y as two
    /// angles in degrees.
    /// </summary>
    public NormalVectorComm UnitVector
    {
      get { return (NormalVectorComm)this["UnitVector"]; }
    }     
    /// <summary>
    /// In directionArrowFlow it swaps the sign of the chosen axis, and in updateEngine it turns an
    /// inlet's arrow yellow.
    /// </summary>
    public BoolComm FlipFlowDirection
    {
      get { return (BoolComm)this["FlipFlowDirection"]; }
    }
    public BoolComm FlipFlowDirectionSecond
    {
      get { return (BoolComm)this["FlipFlowDirectionSecond"]; }
    }   
    
    /// <summary>
    /// Holds the direction from the last Model_Data run. The field is assigned only in
    /// updateEngine, so this is null until a redraw runs with isLoadedModel false.
    /// </summary>
    public NormalVectorComm Get_Model_Data
      {
          get { return model_data; }
      }
      
      
    public DoubleComm UnitVecX
    {
        get { return (DoubleComm)this["UnitVecX"]; }
    }
    
    public DoubleComm UnitVecY
    {
        get { return (DoubleComm)this["UnitVecY"]; }
    }
    
    public DoubleComm UnitVecZ
    {
        get { return (DoubleComm)this["UnitVecZ"]; }
    }
    
    /// <summary>
    /// Like the getters around it, this casts the child stored under the key, so the key string and
    /// stored type must match the constructor's Add exactly, spaces included, as in "Air Flow
    /// Rate".
    /// </summary>
    public DoubleComm Pressure
    {
      get { return (DoubleComm)this["Pressure"]; }
    }
    

    public DoubleComm AirFlowRate
    {
      get { return (DoubleComm)this["Air Flow Rate"]; }
    }


    public DoubleComm AirTemperature
    {
      get { return (DoubleComm)this["Air Temperature"]; }
    }


    public DoubleComm OnRoomWallStartIndex
    {
      get { return (DoubleComm)this["On RoomWall Start Index"]; }
    }

    public DoubleComm Velocity
    {
        get { return (DoubleComm)this["Velocity"]; }
    }
    
    public SupplyReturnContainer Returns
    {
        get { return (SupplyReturnContainer)this["Returns"]; }
    }
    
    public SupplyReturnContainer Supplies
    {
        get { return (SupplyReturnContainer)this["Supplies"]; }
    }
    
    public BoolComm FillReturns
    {
        get { return (BoolComm)this["Fill Returns"]; }
    }
    
    public BoolComm FillSupplies
    {
        get { return (BoolComm)this["Fill Supplies"]; }
    }

    /// <summary>
    /// Decides which coordinate check_snapping moves, which axis the arrow uses, which pair of
    /// rotations GetRotationMatrix builds and which case of Model_Data runs; YZ, XZ and XY are the
    /// values the code branches on.
    /// </summary>
    [Category("VelocityIO"), Description("The VelocityIO plane."), StateProperty(FieldTypes.Text)]
    public virtual VelocityIOPlane Plane
    {
      get { return m_velocityIOPlane; }
      set { m_velocityIOPlane = value; }
    }    

    /// <summary>
    /// updateEngine replaces the backing field with a new Vec3 on every arrow redraw, so a value
    /// set here lasts only until then.
    /// </summary>
    public Vec3<double> Coordinates
    {
      get { return m_coordinates; }
      set { m_coordinates = value; }
    }

    public double initY;    

    /// <summary>
    /// One arrow instance is kept and reconfigured on every redraw. Axis and Rotation are each
    /// written only in some branches, so a value left by an earlier draw stays on the arrow until a
    /// branch overwrites it.
    /// </summary>
    ArrowObject supflowarrow = new ArrowObject();
    VelocityIOPlane m_velocityIOPlane;
    bool m_highlightVelocityIO;
    bool m_isOnRoom;

    
    /// <summary>
    /// Captured once in the constructor; its size splits the room into halves when an outlet arrow
    /// is aimed.
    /// </summary>
    Room m_room;
    
    /// <summary>
    /// doc and root both hold the root document that was current at construction.
    /// </summary>
    CoolSimDoc doc;
    CoolSimDoc root;

    /// <summary>
    /// Context of that document; the group lookup and directionArrowFlow use it rather than the
    /// context passed to updateEngine.
    /// </summary>
    ICommContext m_context;

    NormalVectorComm model_data;
    Vec3<double> m_coordinates;

    /// <summary>
    /// Casts the current root document to CoolSimDoc, so it throws InvalidCastException when the
    /// current root is any other type. It then adds each child comm with its default value, and the
    /// typed getters depend on these keys.
    /// </summary>
    public VelocityIO()
    {
      SmallIconResource = "velocity_in_01_42_70.png";
      doc = (CoolSimDoc)CurrentContext.CurrentRootDocument;
      root = (CoolSimDoc)CurrentContext.CurrentRootDocument;
      m_room = ((CoolSimDoc)CurrentContext.CurrentRootDocument).GetRoom();
      ContainerNotStoredInDB = false;
      UseDirectEditDialog = true;
      m_context = doc.CurrentContext;

      // Quantity is set before the default is parsed from text with its unit, as in 101325 pa,
      // 4800 cfm and 60 F.
      DoubleComm Pressure = new DoubleComm();
      Pressure.Quantity = "Pressure";
      Pressure.ValueFromString("101325 pa");
      Add("Pressure", Pressure);
      DoubleComm AFR = new DoubleComm();
      AFR.Quantity = "VolumeFlowRate";
      AFR.ValueFromString("4800 cfm");
      Add("Air Flow Rate", AFR);
      // This one has no Quantity, so its text is a bare number.
      DoubleComm OnRoomStartIndex = new DoubleComm();
      OnRoomStartIndex.ValueFromString("0");
      Add("On RoomWall Start Index", OnRoomStartIndex);

      DoubleComm AirTemp = new DoubleComm();
      AirTemp.Quantity = "Temperature";
      AirTemp.ValueFromString("60 F");
      Add("Air Temperature", AirTemp);

      // The "Velocity" key and each of the three UnitVec keys hold their own DoubleComm
      // instance, so each can be written independently.
      DoubleComm vel = new DoubleComm();
      vel.Quantity = "Velocity";
      Add("Velocity", vel);


      BoolComm FlipFlow = new BoolComm();
      FlipFlow.ValueFromString("false");
      this.Add("FlipFlowDirection", FlipFlow);
      BoolComm FlipFlowSec = new BoolComm();
      FlipFlowSec.ValueFromString("false");
      this.Add("FlipFlowDirectionSecond", FlipFlowSec);      

      // X and Y start at 0, angles that Model_Data turns into (0, 0, 1) on the XY plane.
      NormalVectorComm normalvector = new NormalVectorComm(0, 0, -1);
      this.Add("UnitVector", normalvector);      

      this.Add("UnitVecX", new DoubleComm { Quantity = "Velocity" });
      this.Add("UnitVecY", new DoubleComm { Quantity = "Velocity" });
      this.Add("UnitVecZ", new DoubleComm { Quantity = "Velocity" }); 

      this.Add("Returns", new SupplyReturnContainer());
      this.Add("Supplies", new SupplyReturnContainer());
      this.Add("Fill Returns", new BoolComm(false));
      this.Add("Fill Supplies", new BoolComm(false));

      // These lines use the Returns and Supplies getters, so they must come after the Add calls
      // above.
      Returns.ContainerNotStoredInDB = false;
      Supplies.ContainerNotStoredInDB = false;
    }



    /// <summary>
    /// Moves this object's centre along the plane's normal when its low face is close to a
    /// RectangularBlock's face. The preference is in feet and is turned into metres by 0.3048, with
    /// negatives raised to zero. At zero neither test below can pass, so nothing snaps.
    /// </summary>
    private void check_snapping(ICommContext context)
    {
      IPreferencesComm localPreferences = (IPreferencesComm)context.CurrentMainApplication["Preferences"];
      double snappingValue = (localPreferences.GetPreferenceAsDouble("Advanced/Snapping Parameter", "Snapping Value (in Ft)", context)*0.3048);
      snappingValue = Math.Max(0.0, snappingValue);
      // Position and bounds are read once here, so every block is compared with the position
      // before any snap in this call; when several blocks qualify, the last match wins.
      List<RectangularBlock> children = doc.GetActiveChildrenUnderRoot<RectangularBlock>(this.CurrentContext);
      double X = Transform.Translation.X.Value;
      double Y = Transform.Translation.Y.Value;
      double Z = Transform.Translation.Z.Value;
      double X_min = X - (Size.X.Value / 2.0);
      double X_Size = Size.X.Value;

      double Y_min = Y - (Size.Y.Value / 2.0);
      double Y_Size = Size.Y.Value;
      double Z_min = Z - (Size.Z.Value / 2.0);
      double Z_Size = Size.Z.Value;

      foreach (RectangularBlock child in children)
      {
        double childX = child.Transform.Translation.X.Value;
        double childY = child.Transform.Translation.Y.Value;
        double childZ = child.Transform.Translation.Z.Value;

        double childX_min = childX - (child.Size.X.Value / 2.0); double childX_max = childX + (child.Size.X.Value / 2.0);
        double childY_min = childY - (child.Size.Y.Value / 2.0); double childY_max = childY + (child.Size.Y.Value / 2.0);
        double childZ_min = childZ - (child.Size.Z.Value / 2.0); double childZ_max = childZ + (child.Size.Z.Value / 2.0);

        // A block qualifies only if this object's centre lies strictly inside the block's X span
        // or strictly inside its Z span.
        if ((childX_min < X && X < childX_max) || (childZ_min < Z && Z < childZ_max))
        {
          // Only this object's low face is tested, and the centre, not the face, is set to the
          // block's edge. Example with a snap of 1 ft (0.3048 m): block X span 1.5 to 2.5 and
          // X_min 2.55 give a gap of 0.05, so X becomes 2.5.
          if (Plane == VelocityIOPlane.YZ)
          {
            if ((X_min - childX_max) < snappingValue && (X_min - childX_max) > 0)
            {
              this.Transform.Translation.X.Value = childX_max;
            }
            else if ((childX_min - X_min) < snappingValue && (childX_min - X_min) > 0)
            {
              // Here X_min lies below the block's low face by less than the snap distance, so the
              // centre moves onto that face.
              this.Transform.Translation.X.Value = childX_min;
            }
          }
          else if (Plane == VelocityIOPlane.XY)
          {
            if ((Z_min - childZ_max) < snappingValue && (Z_min - childZ_max) > 0)
            {
              this.Transform.Translation.Z.Value = childZ_max;
            }
            else if ((childZ_min - Z_min) < snappingValue && (childZ_min - Z_min) > 0)
            {
              this.Transform.Translation.Z.Value = childZ_min;
            }
          }
          else if (Plane == VelocityIOPlane.XZ)
          {
            if ((Y_min - childY_max) < snappingValue && (Y_min - childY_max) > 0)
            {
              this.Transform.Translation.Y.Value = childY_max;
            }
            else if ((childY_min - Y_min) < snappingValue && (childY_min - Y_min) > 0)
            {
              this.Transform.Translation.Y.Value = childY_min;
            }
          }
        }
      }
    }


    /// <summary>
    /// Sets only supflowarrow.Axis, and only when the arrow is normal to the surface. Inside a
    /// group, the sign depends on this object's position relative to the group's centre; outside a
    /// group it depends only on FlipFlowDirection.
    /// </summary>
    public void directionArrowFlow(bool isInGroup, TripletComm centerPoint, ICommContext context)
    {
        if (IsNormalToSurface == false)
        {
            return;
        }
        // Example on the YZ plane with X 1 and centre X 3: unflipped, 1 >= 3 is false, so NEG_X
        // points away from the centre; flipped, X points toward it. A Plane outside the three
        // cases leaves Axis unchanged.
        if (isInGroup)
        {
            if (FlipFlowDirection.Value)
            {
                switch (Plane)
                {
                    case VelocityIOPlane.YZ:
                        supflowarrow.Axis = (Transform.Translation.X.Value < centerPoint.X.Value) ? Axis.X : Axis.NEG_X;
                        break;
                    case VelocityIOPlane.XY:
                        supflowarrow.Axis = (Transform.Translation.Z.Value < centerPoint.Z.Value) ? Axis.Z : Axis.NEG_Z;
                        break;
                    case VelocityIOPlane.XZ:
                        supflowarrow.Axis = (Transform.Translation.Y.Value < centerPoint.Y.Value) ? Axis.Y : Axis.NEG_Y;
                        break;
                }
            }
            else
            {
                switch (Plane)
                {
                    case VelocityIOPlane.YZ:
                        supflowarrow.Axis = (Transform.Translation.X.Value >= centerPoint.X.Value) ? Axis.X : Axis.NEG_X;
                        break;
                    case VelocityIOPlane.XY:
                        supflowarrow.Axis = (Transform.Translation.Z.Value >= centerPoint.Z.Value) ? Axis.Z : Axis.NEG_Z;
                        break;
                    case VelocityIOPlane.XZ:
                        supflowarrow.Axis = (Transform.Translation.Y.Value >= centerPoint.Y.Value) ? Axis.Y : Axis.NEG_Y;
                        break;
                }
            }
        }
        else
        {
                // Settings for Direction of Arrow Inward and Outward
                if (FlipFlowDirection.Value)
                {
                    // The default case also catches any Plane other than YZ and XY, giving a Y
                    // axis.
                    switch (Plane)
                    {
                        case VelocityIOPlane.YZ:
                            supflowarrow.Axis = Axis.NEG_X;
                            break;
                        case VelocityIOPlane.XY:
                            supflowarrow.Axis = Axis.NEG_Z;
                            break;
                        default:
                            supflowarrow.Axis = Axis.NEG_Y;
                            break;
                    }
                }
                else
                {
                    switch (Plane)
                    {
                        case VelocityIOPlane.YZ:
                            supflowarrow.Axis = Axis.X;
                            break;
                        case VelocityIOPlane.XY:
                            supflowarrow.Axis = Axis.Z;
                            break;
                        default:
                            supflowarrow.Axis = Axis.Y;
                            break;
                    }
                }
        }
    }



    /// <summary>
    /// Skips drawing while the geometry is inactive or being edited. Snapping runs first because
    /// the box position is read from the object's transform afterwards.
    /// </summary>
    protected override void updateEngine(IGraphicsEngine engine, ICommContext context)      
    {
      if (IsGeometryActive == false || IsEditing == true)
      {
        return;
      }

      check_snapping(context);

      CBTriple<double> offset = getDisplayOffset(context);

      // This local BoxObject hides the inherited Transform member: in this method the bare name is
      // the render box, while this.Transform is the object's own placement.
      BoxObject Transform = new BoxObject();

      // Arrow sizes are fixed and do not scale with the box.
      double supflowarrowWidth = 0.02;
      double supflowarrowHeight = 0.05;
      double supflowarrowLength = 0.55;
      double supflowarrowTailningRatio = 0.55;

      Transform.Name = this.Name;
      Transform.TextFaces = AlignFaces.Bottom;
      Transform.Color = new Color(this.Color.R.Value, this.Color.G.Value, this.Color.B.Value, this.Color.A.Value);
      Transform.Size.Set(this.Size.X.Value, this.Size.Y.Value, this.Size.Z.Value);
      Transform.Translation.Set(this.Transform.Translation.X.Value + offset.First,
      this.Transform.Translation.Y.Value + offset.Second,
      this.Transform.Translation.Z.Value + offset.Third);

      if (HighlightVelocityIO == false)
      {
        FrameObject basicFrame = new FrameObject();
        basicFrame.Size.Set(Size.X.Value, Size.Y.Value, Size.Z.Value);
        basicFrame.Translation.Set(0, 0, 0);
        basicFrame.Margin = .025;
        basicFrame.Color.Set(1, .4, 0);
        basicFrame.TextFaces = AlignFaces.Front | AlignFaces.Back | AlignFaces.Left | AlignFaces.Right;
        Transform.AddChild(basicFrame);
     }

      SupplyReturnContainer myReturns = Returns;
      SupplyReturnContainer mySupplies = Supplies;

      if (myReturns != null || mySupplies!= null || true)
      {
        // Small Supply air Plane Arrow
        if (CoolSimDoc.isLoadedModel == false)
        {
            // All arrow work, including the model_data refresh, happens only when
            // CoolSimDoc.isLoadedModel is false; otherwise only the box and frame are drawn.
            supflowarrow.Name = Transform.Name + " SupplyArrow";
            supflowarrow.TipRadius = supflowarrowHeight;
            supflowarrow.Radius = supflowarrowWidth;
            supflowarrow.Length = supflowarrowLength;
            supflowarrow.TipToTailRatio = supflowarrowTailningRatio;

            // model_data is replaced by a new vector here, so a reference taken earlier from
            // Get_Model_Data keeps the old values.
            m_coordinates = new Vec3<double>();
            model_data = new NormalVectorComm();
            // The arrow is cyan by default with the object's own alpha; the branches below switch
            // it to yellow for outlets and for flipped inlets.
            ColorComm NormalColor = new ColorComm(0, 1, 1, 1);
            NormalColor.A.Value = Color.A.Value;
            supflowarrow.Color.Set(NormalColor.R.Value, NormalColor.G.Value, NormalColor.B.Value, NormalColor.A.Value);

            if (IsNormalToSurface == true)
            {
                if (IsInlet)
                {
                    if (doc != null)
                    {
                        // Takes the first GeometryGroupContainer under the root; the [0] index
                        // needs at least one to exist.
                        GeometryGroupContainer grpCon = (GeometryGroupContainer)root.GetCommChildrenByType("GeometryGroupContainer",false)[0];
                        bool isInGroup = false;
                        if (grpCon.Count > 0)
                        {
                            // Membership is tested by GUID, and the loop checks every group rather
                            // than stopping at the first match.
                            foreach (GeometryGroup item in grpCon)
                            {
                                if (item.ContainsItem(this.GUID))
                                {
                                    isInGroup = true;
                                }
                            }
                        }
                        // When the object is in no group, centerPoint stays a fresh TripletComm
                        // and directionArrowFlow does not read it.
                        TripletComm centerPoint = new TripletComm();
                        GeometryGroup myGeometryGroup = new GeometryGroup();
                        myGeometryGroup.demo(m_context);
                        if (isInGroup == true)
                        {
                            // The static ObjectWithCenter map is read by this object's Name, not
                            // its GUID, after demo has run on a new GeometryGroup.
                            centerPoint = GeometryGroup.ObjectWithCenter[this.Name];
                        }
                        directionArrowFlow(isInGroup, centerPoint, m_context);
                    }

                    if (FlipFlowDirection.Value)
                    {
                        NormalColor = new ColorComm(1, 1, 0, 1);
                        NormalColor.A.Value = Color.A.Value;
                        supflowarrow.Color.Set(NormalColor.R.Value, NormalColor.G.Value, NormalColor.B.Value, NormalColor.A.Value);
                    }
                }
                else if (IsInlet == false)
                {


                    // Outlet arrows point away from the room's middle along the plane normal.
                    // Example on the XY plane with room Z size 3 and Z 1: 1 < 1.5, so NEG_Z.
                    NormalColor = new ColorComm(1, 1, 0, 1);
                    NormalColor.A.Value = Color.A.Value;
                    supflowarrow.Color.Set(NormalColor.R.Value, NormalColor.G.Value, NormalColor.B.Value, NormalColor.A.Value);
                    if ((Plane == VelocityIOPlane.XY) && (this.Transform.Translation.Z.Value < m_room.Size.Z.Value / 2))
                    {
                        supflowarrow.Axis = Axis.NEG_Z;
                    }
                    else if ((Plane == VelocityIOPlane.XY) && (this.Transform.Translation.Z.Value >= m_room.Size.Z.Value / 2))
                    {
                        supflowarrow.Axis = Axis.Z;
                    }
                    else if ((Plane == VelocityIOPlane.YZ) && (this.Transform.Translation.X.Value < m_room.Size.X.Value / 2))
                    {
                        supflowarrow.Axis = Axis.NEG_X;
                    }
                    else if ((Plane == VelocityIOPlane.YZ) && (this.Transform.Translation.X.Value >= m_room.Size.X.Value / 2))
                    {
                        supflowarrow.Axis = Axis.X;
                    }
                    else if ((Plane == VelocityIOPlane.XZ) && (this.Transform.Translation.Y.Value < m_room.Size.Y.Value / 2))
                    {
                        supflowarrow.Axis = Axis.NEG_Y;
                    }
                    else
                    {
                        supflowarrow.Axis = Axis.Y;
                    }

                }
            }
            else if (IsInlet == false)
            {
                // This is the same half-room rule for an outlet whose arrow is not normal; the XZ
                // test is written the other way round but gives the same axis for XZ.
                NormalColor = new ColorComm(1, 1, 0, 1);
                NormalColor.A.Value = Color.A.Value;
                supflowarrow.Color.Set(NormalColor.R.Value, NormalColor.G.Value, NormalColor.B.Value, NormalColor.A.Value);
                if ((Plane == VelocityIOPlane.XY) && (this.Transform.Translation.Z.Value < m_room.Size.Z.Value / 2))
                {
                    supflowarrow.Axis = Axis.NEG_Z;
                }
                else if ((Plane == VelocityIOPlane.XY) && (this.Transform.Translation.Z.Value >= m_room.Size.Z.Value / 2))
                {
                    supflowarrow.Axis = Axis.Z;
                }
                else if ((Plane == VelocityIOPlane.YZ) && (this.Transform.Translation.X.Value < m_room.Size.X.Value / 2))
                {
                    supflowarrow.Axis = Axis.NEG_X;
                }
                else if ((Plane == VelocityIOPlane.YZ) && (this.Transform.Translation.X.Value >= m_room.Size.X.Value / 2))
                {
                    supflowarrow.Axis = Axis.X;
                }
                else if ((Plane == VelocityIOPlane.XZ) && (this.Transform.Translation.Y.Value >= m_room.Size.Y.Value / 2))
                {
                    supflowarrow.Axis = Axis.Y;
                }
                else
                {
                    supflowarrow.Axis = Axis.NEG_Y;
                }
            }
            else
            {
              // An inlet that is not normal is turned by converting the rotation matrix into an
              // axis and an angle, which Rotation.Set receives as x, y, z and the angle in
              // radians.
              double[,] rot = GetRotationMatrix();

              double epsilon = 0.01;
              double looseEpsilon = 0.1;
              // A nearly symmetric matrix means the angle is 0 or 180 degrees, where the usual
              // axis formula divides by almost zero. The looseEpsilon then separates the
              // identity, whose trace is close to 3, from a half turn.
              if (Math.Abs(rot[0, 1] - rot[1, 0]) < epsilon
                        && Math.Abs(rot[0, 2] - rot[2, 0]) < epsilon
                        && Math.Abs(rot[1, 2] - rot[2, 1]) < epsilon)
              {
                if (Math.Abs(rot[0, 1] + rot[1, 0]) < looseEpsilon
                        && Math.Abs(rot[0, 2] + rot[2, 0]) < looseEpsilon
                        && Math.Abs(rot[1, 2] + rot[2, 1]) < looseEpsilon
                        && Math.Abs(rot[0, 0] + rot[1, 1] + rot[2, 2] - 3) < looseEpsilon)
                {
                  // For the identity any axis works with a zero angle, so the X axis is used.
                  supflowarrow.Rotation.Set(1, 0, 0, 0);
                }
                else
                {
                  // For a half turn the matrix equals 2nn^T - I, so (diagonal + 1) / 2 gives the
                  // squared axis components and the averaged off-diagonal sums give their
                  // products. The largest diagonal term is the divisor; if even that is below
                  // epsilon, a fixed axis with two components of about 1/sqrt(2) is used. Example
                  // on YZ with first angle 180: r00 = r11 = 0 and r22 = 1, so the axis is (0, 0,
                  // 1) with angle pi.
                  double rotationX;
                  double rotationY;
                  double rotationZ;
                  double halfTurn = Math.PI;
                  double r00 = (rot[0, 0] + 1) / 2;
                  double r11 = (rot[1, 1] + 1) / 2;
                  double r22 = (rot[2, 2] + 1) / 2;
                  double r01 = (rot[0, 1] + rot[1, 0]) / 4;
                  double r02 = (rot[0, 2] + rot[2, 0]) / 4;
                  double r12 = (rot[1, 2] + rot[2, 1]) / 4;
                  if (r00 > r11 && r00 > r22)
                  {
                    if (r00 < epsilon)
                    {
                      rotationX = 0;
                      rotationY = 0.7071;
                      rotationZ = 0.7071;
                    }
                    else
                    {
                      rotationX = Math.Sqrt(r00);
                      rotationY = r01 / rotationX;
                      rotationZ = r02 / rotationX;
                    }
                  }
                  else if (r11 > r22)
                  {
                    if (r11 < epsilon)
                    {
                      rotationX = 0.7071; rotationY = 0;
                      rotationZ = 0.7071;
                    }
                    else
                    {
                      rotationY = Math.Sqrt(r11);
                      rotationX = r01 / rotationY;
                      rotationZ = r12 / rotationY;
                    }
                  }
                  else
                              if (r22 < epsilon)
                    {
                      rotationX = 0.7071;
                      rotationY = 0.7071;
                      rotationZ = 0;
                    }
                  else
                  {
                    rotationZ = Math.Sqrt(r22);
                    rotationX = r02 / rotationZ;
                    rotationY = r12 / rotationZ;
                  }
                  supflowarrow.Rotation.Set(rotationX, rotationY, rotationZ, halfTurn);
                }

              }
              else
              {
                // In the general case the antisymmetric part gives the axis scaled by 2
                // sin(angle), so dividing by its length S normalizes the axis; S below 0.001 is
                // replaced by 1. Example on YZ with first angle 90 and second 0: rot is
                // [[0,-1,0],[1,0,0],[0,0,1]], S = 2, the angle is acos(0) = pi/2 and the axis is
                // (0, 0, 1).
                double S = Math.Sqrt((rot[2, 1] - rot[1, 2]) * (rot[2, 1] - rot[1, 2])
                                          + (rot[0, 2] - rot[2, 0]) * (rot[0, 2] - rot[2, 0])
                                          + (rot[1, 0] - rot[0, 1]) * (rot[1, 0] - rot[0, 1]));
                if (Math.Abs(S) < 0.001)
                  S = 1;
                double myangle = Math.Acos((rot[0, 0] + rot[1, 1] + rot[2, 2] - 1) / 2);
                double myx = (rot[2, 1] - rot[1, 2]) / S;
                double myy = (rot[0, 2] - rot[2, 0]) / S;
                double myz = (rot[1, 0] - rot[0, 1]) / S;
                supflowarrow.Rotation.Set(myx, myy, myz, myangle);
              }
            }

            // The plane picks the Model_Data case: YZ is 0, XZ is 1, and XY or any other value is
            // 2.
            Transform.AddChild(supflowarrow);
            if (Plane == VelocityIOPlane.YZ) Model_Data(0);
            else if (Plane == VelocityIOPlane.XZ) Model_Data(1);
            else Model_Data(2);
        }
      }
      // Runs whenever the first check passed, with or without the arrow.
      CreateObject(Transform);
    }



    /// <summary>
    /// Builds a 3x3 rotation from UnitVector's X and Y, read as degrees and turned into radians, as
    /// the product first_rot x second_rot. The axes are Z then Y for YZ, Z then X for XZ, and X
    /// then Y for XY.
    /// </summary>
    private double[,] GetRotationMatrix()
    {
      double first_angle = UnitVector.X.Value * Math.PI / 180;
      double second_angle = UnitVector.Y.Value * Math.PI / 180;
      // Both start as empty arrays and are replaced only for the three named planes.
      double[,] first_rot = new double[0, 0];
      double[,] second_rot = new double[0, 0];
      if (this.Plane == VelocityIOPlane.YZ)
      {
        first_rot = new double[,]{
            {Math.Cos(first_angle),-Math.Sin(first_angle),0},
            {Math.Sin(first_angle),Math.Cos(first_angle),0},
            {0,0,1}}; //in Z- axix

        second_rot = new double[,]{
            {Math.Cos(second_angle),0,Math.Sin(second_angle)},
            {0,1,0},
            {-Math.Sin(second_angle),0,Math.Cos(second_angle)}};             //In Y- axis
      }
      else if (this.Plane == VelocityIOPlane.XZ)
      {
        first_rot = new double[,]{ 
            {Math.Cos(first_angle),-Math.Sin(first_angle),0},
            {Math.Sin(first_angle),Math.Cos(first_angle),0},
            {0,0,1}}; // in Z-axis

        // The sine signs are swapped compared with the Z form above, so in right-handed terms this
        // turns about X by the negative of the angle.
        second_rot = new double[,]{        
            {1,0,0},
            {0,Math.Cos(second_angle),Math.Sin(second_angle)},
            {0,-Math.Sin(second_angle),Math.Cos(second_angle)}}; //In X-axis
      }
      else if (this.Plane == VelocityIOPlane.XY)
      {
        first_rot = new double[,]{
            {1,0,0},
            {0,Math.Cos(first_angle),Math.Sin(first_angle)},
            {0,-Math.Sin(first_angle),Math.Cos(first_angle)}}; //In X -asis
        
        second_rot = new double[,]{       
            {Math.Cos(second_angle),0,Math.Sin(second_angle)},
            {0,1,0},
            {-Math.Sin(second_angle),0,Math.Cos(second_angle)}}; //In Y- axis

      }
      return MatrixMultiplication(first_rot,second_rot);
    }


    /// <summary>
    /// Plain 3x3 product rotMat1 x rotMat2: each entry is a row of the first dotted with a column
    /// of the second, so both inputs must be at least 3 by 3. Applied to column vectors, rotMat2
    /// acts first.
    /// </summary>
    private double[,] MatrixMultiplication(double[,] rotMat1, double[,] rotMat2)
    {
      double[,] product = new double[3, 3];
      for (int row = 0; row < 3; row++)
      {
        for (int col = 0; col < 3; col++)
        {
          product[row, col] = 0;
        }
      }
     

      for (int row = 0; row < 3; row++)
      {
        for (int col = 0; col < 3; col++)
        {
          for (int k = 0; k < 3; k++)
          {
            product[row, col] += rotMat1[row, k] * rotMat2[k, col];
          }
        }
      }
      return product;
    }

  
    /// <summary>
    /// Turns the two UnitVector angles into a unit direction and writes it into model_data, with
    /// the component order set by the plane index. In each case one component is 1 / sqrt(1 + ...)
    /// and the others are multiples of it, so their squares sum to one before Data_Format clamps
    /// and rounds them.
    /// </summary>
    private void Model_Data(int plane)
    {
      // Y_90 is the first angle and Z_90 the second, both in radians.
      double Y_90 = (UnitVector.X.Value) * Math.PI / 180;
      double Z_90 = (UnitVector.Y.Value) * Math.PI / 180;
      // An exact multiple of 180 for the second angle would make its tangent zero and the 1 / tan
      // terms infinite, so a tiny positive angle is used instead; values that are only close are
      // not caught.
      if (UnitVector.Y.Value == 0 || UnitVector.Y.Value == 180 || UnitVector.Y.Value == 360 || UnitVector.Y.Value == -180 || UnitVector.Y.Value == -360)
        Z_90 = 1.7453292519943297e-07;
      double Y_axis = 1 / Math.Sqrt(1 + Math.Pow(Math.Tan(Y_90), 2) + (1 / Math.Pow(Math.Tan(Z_90), 2)));

      if (plane == 0)
      {
        // Y_axis flips sign for a second angle in (180, 360) or (-180, 0), and flips again for a
        // first angle in (90, 270) or (-270, -90), so when both hold the sign is unchanged.
        if ((((UnitVector.Y.Value) > 180) && ((UnitVector.Y.Value) < 360)) || (((UnitVector.Y.Value) < 0) && ((UnitVector.Y.Value) > -180)))
          Y_axis = 0 - Y_axis;
        if ((((UnitVector.X.Value) > 90) && ((UnitVector.X.Value) < 270)) || (((UnitVector.X.Value) < -90) && ((UnitVector.X.Value) > -270)))
          Y_axis = 0 - Y_axis;
        // Example with first angle 0 and second 90: the second tangent is huge, so Y_axis is 1,
        // Z_axis is about 0 and X_axis is 0, giving model_data (1, 0, 0).
        double Z_axis = Y_axis / Math.Tan(Z_90);
        double X_axis = Y_axis * Math.Tan(UnitVector.X.Value * Math.PI / 180);
        model_data.X.Value = Data_Format(Y_axis);
        model_data.Y.Value = Data_Format(Z_axis);
        model_data.Z.Value = Data_Format(X_axis);
      }
      else if (plane == 1)
      {
        if ((((UnitVector.Y.Value) > 180) && ((UnitVector.Y.Value) < 360)) || (((UnitVector.Y.Value) < 0) && ((UnitVector.Y.Value) > -180)))
          Y_axis = 0 - Y_axis;
        if ((((UnitVector.X.Value) > 90) && ((UnitVector.X.Value) < 270)) || (((UnitVector.X.Value) < -90) && ((UnitVector.X.Value) > -270)))
          Y_axis = 0 - Y_axis;
        double Z_axis = Y_axis / Math.Tan(Z_90);
        // Same as case 0 except that the X part takes the opposite sign and the results go into
        // other components; first 0 and second 90 give (0, 1, 0).
        double X_axis = Math.Tan(UnitVector.X.Value * Math.PI / 180);
        X_axis = (0 - Y_axis) * X_axis;
        model_data.Y.Value = Data_Format(Y_axis);
        model_data.X.Value = Data_Format(X_axis);
        model_data.Z.Value = Data_Format(Z_axis);

      }
      else
      {
        double Z90,X90;

        // The XY plane uses its own guards. A 90 or 270 degree first angle would make tan
        // infinite, so a large finite value is used instead. These tangent values feed the
        // normalizing term directly.
        if (UnitVector.Y.Value == 0 || UnitVector.Y.Value == 180 || UnitVector.Y.Value == 360 || UnitVector.Y.Value == -180 || UnitVector.Y.Value == -360)
          X90 = 1.7453292519943297e-07;
        else
          X90 = Math.Tan(UnitVector.Y.Value * Math.PI / 180);
        if (UnitVector.X.Value == 90 || UnitVector.X.Value == 270 || UnitVector.X.Value == -90 || UnitVector.X.Value == -270)
          Z90 = 1745.3117987018095;
        else
          Z90 = Math.Tan(UnitVector.X.Value * Math.PI / 180);

        // X_axis is the normalizing term here, and the other two become X_axis * Z90 / X90 and
        // X_axis / X90. The sign flip of X90 just below comes after X_axis is computed, so it
        // changes only the derived two. Example with both angles 0: X90 is the tiny value and Z90
        // is 0, so X_axis is about 1.7e-7, which rounds to 0, and the result is (0, 0, 1).
        double X_axis = 1 / Math.Sqrt(1 + (1 + Math.Pow(Z90, 2)) / Math.Pow(X90, 2));
        if ((UnitVector.X.Value > 90 && UnitVector.X.Value < 270) || (UnitVector.X.Value < -90 && UnitVector.X.Value > -270))
          X90 = 0 - X90;
        if ((UnitVector.Y.Value > 180 && UnitVector.Y.Value < 360) || (UnitVector.Y.Value < 0 && UnitVector.Y.Value > -180))
          X_axis = 0 - X_axis;
        Z90 = X_axis * Z90 / X90;
        X90 = X_axis / X90;
        model_data.X.Value = Data_Format(X_axis);
        model_data.Y.Value = Data_Format(Z90);
        model_data.Z.Value = Data_Format(X90);
      }
    }
    /// <summary>
    /// Clamps to [-10, 10] and rounds to four decimals with Math.Round's default round-to-even at
    /// midpoints. Because -0 == 0 is true for doubles, both zero checks catch either zero, and the
    /// second replaces a negative zero from rounding with positive zero; -0.00004 gives 0.
    /// Examples: 0.123456 gives 0.1235, and 25 gives 10.
    /// </summary>
    private double Data_Format (double data)
    {

      if (data == -0)
      {
        return 0;
      }
      double result;
      if (data > 10)
      {
        result = 10;
        return Math.Round(result, 4);
      }
      if (data < -10)
      {
        result = -10;
        return Math.Round(result, 4);
      }
      result = Math.Round(data, 4);
      if (result == -0)
        result = 0;
      return (result);                      
    }
    /// <summary>
    /// Does nothing for inactive geometry, and then base.repair is skipped too. Otherwise it finds
    /// the room through the nearest CoolSimDoc parent or else through the GeometryParent id, snaps
    /// and clips the object to the room's bounds on any side, and then calls base.repair.
    /// </summary>
    protected override void repair(Dictionary<string, object> data, ICommContext context)
    {
      if (!IsGeometryActive)
      {
        return;
      }

      IContainerComm parent = GetNextCommParentByType("CoolSimDoc");
      Room room = null;

      if (parent is CoolSimDoc)
      {
        room = ((CoolSimDoc)parent).GetRoom();
      }
      else if (!string.IsNullOrEmpty(GeometryParent))
      {
        // The parent might be the room that was dropped onto the canvas
        IGeometryComm commParentContainer = SearchManager.Instance.GetGuidById<IGeometryComm>(GeometryParent, context);
        // The lookup result counts only if it is a Room; any other geometry leaves room null, so
        // snapping and clipping are skipped.
        if (commParentContainer != null && commParentContainer is Room)
        {
          room = (Room)commParentContainer;
        }
      }

      if (room != null)
      {
        CBTuple<DoubleTriple> cb = room.GetAllBounds(context);
        // PerformSnap runs before clipObject, so the clipping applies to the snapped position.
        PerformSnap(context);
        clipObject(cb, ClipType.ClipAnySide, context);
      }

      base.repair(data, context);
    }
    protected override string getBaseName()
    {
      return "VelocityIO";
    }


  }
}

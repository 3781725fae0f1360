/*
 * Models a flat grill object tied to a room: it owns a percent-open-area value, a color and a
 * location choice, and keeps its size and placement in step with its room. RefreshFromLegacy
 * copies existence, visibility, name, open area, color, size and start position out of the Legacy
 * container. An object that is inactive or unnamed is detached; otherwise it is placed at the
 * room's height. updateEngine turns the current state into a filled grid box for drawing, and
 * repair clips the grill to the room bounds and resets its height to the room top. Both fall back
 * to the enclosing CoolSimDoc's room when the GeometryParent GUID lookup fails.
 */
using System; 
using System.Collections.Generic; 
using System.Linq; 
using System.ComponentModel; 
 
using Welvoro.Comm; 
using Welvoro.Comm.Graphics; 
using Welvoro.Comm.Atoms; 
using Welvoro.Comm.AtomLists; 
using Welvoro.Comm.Containers; 
using Welvoro.Comm.Base; 
using Welvoro.Comm.Graphics.Geometry; 
using Welvoro.Comm.Graphics.Interfaces; 
using Welvoro.Comm.Singletons; 
using Welvoro.Comm.Context; 
using Welvoro.Comm.Extensions; 
using Welvoro.Comm.Utils; 

using Welvoro.Graphics.Base; 
 
using Welvoro.CoolSim.Singletons; 
 
namespace Welvoro.CoolSim.Comms { 
  public class PostSurface : GeometryOrgPlaneComm { 
 
  /// <summary>
  /// Ceiling is the value the constructor sets; repair gives every value the same ceiling height
  /// and posts a warning for any value other than Ceiling.
  /// </summary>
  public enum GrillLocationType { 
    Ceiling, 
    PosX, 
    PosZ, 
    NegX, 
    NegZ 
  } 

  /// <summary>
  /// Reads the child the constructor stores under "Percent Open Area"; the key here and in the
  /// constructor must match or the lookup and cast break.
  /// </summary>
  public DoubleComm PercentOpenArea { 
    get { return (DoubleComm)this["Percent Open Area"]; } 
  } 
 

  private GrillLocationType m_grillLocationType; 

  /// <summary>
  /// Shown in the "Grill" category and stored as text state; the setter accepts any enum value
  /// without checks.
  /// </summary>
  [CategoryAttribute("Grill"), DescriptionAttribute("The grill location type."), 
    StateProperty(FieldTypes.Text)] 
  public virtual  GrillLocationType GrillLocation { 
    get { return m_grillLocationType; } 
    set { m_grillLocationType = value; } 
  } 

  /// <summary>
  /// The 2 to 98 range is set before the default of 80 is assigned.
  /// </summary>
  public PostSurface() : base() { 
	this.Add("Percent Open Area", new DoubleComm()); 
	PercentOpenArea.RangeMax = 98.0; 
	PercentOpenArea.RangeMin = 2.0; 
	PercentOpenArea.Value = 80.0; 
 
	m_grillLocationType = GrillLocationType.Ceiling; 
  	  
    // Kludge to get initial non-default colors. 
    // Set base class color to the configured grill color. 
 	this.Color.R.Value = CoolSimColors.Instance["Grill"].R.Value; 
 	this.Color.G.Value = CoolSimColors.Instance["Grill"].G.Value; 
 	this.Color.B.Value = CoolSimColors.Instance["Grill"].B.Value; 
 	this.Color.A.Value = CoolSimColors.Instance["Grill"].A.Value; 
 
  } 
 
  [LaunchableMethod("Geometry")] 
  public override void RefreshFromLegacy(ICommContext context) { 
	if (!IsArchivalItem) { 
        // Both flags come straight from the Legacy booleans; an inactive grill or one with an
        // empty name is removed below instead of placed.
        this.IsGeometryActive = ((Welvoro.Comm.Atoms.BoolComm) this.Legacy["Grill Existence Flag"]).Value; 
        this.IsGeometryVisible = ((Welvoro.Comm.Atoms.BoolComm) this.Legacy["Grill Visibility Flag"]).Value; 
        string grillName = ((Welvoro.Comm.Atoms.StringComm) this.Legacy["Grill Name"]).Value; 
        if (!IsGeometryActive || String.IsNullOrEmpty(grillName)) { 
            // Removal detaches the object from its container, then, if it has a geometry parent,
            // drops its GUID from that parent's children and clears GeometryParent so the field no
            // longer names the room.
            RemoveFromParent(); 
            if (!string.IsNullOrEmpty(GeometryParent)) { 
                GetGeometryParent(context).RemoveChildGeometry(GUID); 
                GeometryParent = ""; 
            } 

            // Only in debug mode is the detached object also handed to the recycle library; either
            // way the method returns before any values are copied.
            if (context.CurrentMainApplication.IsRunningInDebugMode(context)) { 
                context.CurrentMainApplication.GetRecycleLibrary().RecycleObject(this, context); 
            } 
            return; 
        } 
        else { 
            // A name already present in the parent is passed to the parent's GetNextAvailableName
            // rather than reused as is.
            Name = String.IsNullOrEmpty(grillName) ? Parent.GetNextAvailableName(getCommonName()) : 
                (Parent.Contains(grillName) ? Parent.GetNextAvailableName(grillName) : grillName); 
        } 
    } 
    PercentOpenArea.Value = ((Welvoro.Comm.Atoms.DoubleComm) this.Legacy["Grill Percent Open Area"]).Value; 
    this.Color.R.Value = ((Welvoro.Comm.AtomLists.ColorComm) this.Legacy["Grill Color"]).R.Value; 
    this.Color.G.Value = ((Welvoro.Comm.AtomLists.ColorComm) this.Legacy["Grill Color"]).G.Value; 
    this.Color.B.Value = ((Welvoro.Comm.AtomLists.ColorComm) this.Legacy["Grill Color"]).B.Value; 
    // Alpha is fixed at 0.5 whatever alpha the Legacy color holds, while R, G and B are taken from
    // it.
    this.Color.A.Value = 0.5; 
    this.Size.X.Value = ((Welvoro.Comm.Atoms.DoubleComm) this.Legacy["Grill Length"]).Value; 
    this.Size.Z.Value = ((Welvoro.Comm.Atoms.DoubleComm) this.Legacy["Grill Width"]).Value; 

    // The room is found by the GeometryParent GUID; a missing room throws, and a found object that
    // is not a Room makes the cast throw InvalidCastException.
    var parentRoom = (Room) (SearchManager.Instance.GetGuidById<IGeometryComm>(this.GeometryParent, CurrentContext)); 
        if (parentRoom == null) { 
            throw new Exception("Failed to get room height from room data."); 
        } 
 
    // Y is set to the room's Size.Y; X and Z become the centre, e.g. a start X of 2.0 and length
    // 1.0 give X = 2.0 + 0.5 * 1.0 = 2.5.
    this.Transform.Translation.Y.Value = parentRoom.Size.Y.Value; 
    this.Transform.Translation.X.Value = ((Welvoro.Comm.Atoms.DoubleComm) this.Legacy["Grill X Start Position"]).Value + 0.5 * this.Size.X.Value; 
    this.Transform.Translation.Z.Value = ((Welvoro.Comm.Atoms.DoubleComm) this.Legacy["Grill Z Start Position"]).Value + 0.5 * this.Size.Z.Value; 
 
    
    // Reached only when the object was kept, after all local values are set.
    base.RefreshFromLegacy(context); 
  } 
 
  protected override void updateEngine(Welvoro.Graphics.Interfaces.IGraphicsEngine engine, ICommContext context) {
  
 	// Returns without drawing when the grill is inactive or in edit mode.
 	if (!IsGeometryActive || this.IsEditing) { 
		return; // don't add active grills or grills being edited. 
	    } 
    	CBTriple<double> 	displayOffset = this.getDisplayOffset(context); 

    GridObject gridBox = new GridObject(); 

	gridBox.Name = this.Name; 
	gridBox.Filled = true; 
	gridBox.Color.Set(this.Color.R.Value, this.Color.G.Value, this.Color.B.Value, this.Color.A.Value); 
	gridBox.SizeX = Convert.ToSingle(this.Size.X.Value); 
	gridBox.SizeZ = Convert.ToSingle(this.Size.Z.Value); 
	// Only Y is adjusted, raised by the shared GrillOffset above the stored translation; X and Z
	// are used as stored.
	gridBox.Translation.Set(this.Transform.Translation.X.Value, 
                            this.Transform.Translation.Y.Value + CoolSimConstants.Instance.GrillOffset.Value, 
                            this.Transform.Translation.Z.Value); 
	gridBox.TextFaces = AlignFaces.Bottom; 

    // If the GUID lookup fails, the root document's room is used and this grill is added to it as
    // child geometry; a root document of another type makes the cast throw, and no room at all
    // throws below.
    var parentRoom = (Room)(SearchManager.Instance.GetGuidById<IGeometryComm>(this.GeometryParent, CurrentContext));
    if (parentRoom == null) {
        CoolSimDoc pcDoc = (CoolSimDoc)context.CurrentRootDocument;
        if (pcDoc != null) {
                parentRoom = pcDoc.GetRoom();
                parentRoom.AddChildGeometry(this.GUID);
        }
    }
    if (parentRoom == null) {
        throw new Exception("Failed to get room height from room data.");
    }

    // Spacing is half the room's floor tile size on both axes; a tile size of 2.0 gives 1.0 in X
    // and Z.
    gridBox.SpacingX = Convert.ToSingle(parentRoom.FloorTileSize.Value) * 0.5f;
    gridBox.SpacingZ = gridBox.SpacingX; // floor grid tiles are square for now 

    // The outline color comes from the shared "Grill Outline" entry, while the fill uses this
    // object's own color.
    ColorComm colorComm = (ColorComm) CoolSimColors.Instance["Grill Outline"];
        
    gridBox.LineColor.Set(colorComm.R.Value, colorComm.G.Value, colorComm.B.Value, colorComm.A.Value);

    CreateObject(gridBox);
  }

  /// <summary>
  /// The room comes from the nearest CoolSimDoc ancestor when there is one, otherwise from the
  /// GeometryParent GUID; a found object that is not a Room is ignored, and without a room only
  /// base.repair runs.
  /// </summary>
  protected override void repair(Dictionary<string, object> data, ICommContext context) {
        if (!IsGeometryActive) {
            return; // can't repair inactive grills. 
        }
        IContainerComm parent = GetNextCommParentByType("CoolSimDoc");
        Room roomData = null;
        if (parent is CoolSimDoc) {
            roomData = ((CoolSimDoc)parent).GetRoom();
        } else {
            if (!string.IsNullOrEmpty(GeometryParent)) {
                var parentObject = SearchManager.Instance.GetGuidById<IGeometryComm>(GeometryParent, context);
                if (parentObject != null && parentObject is Room) {
                    roomData = (Room)parentObject;
                }
            }
        }

        // Put the grill on the ceiling - original assumption

        if (roomData != null) {
            var grillBounds = GetBounds(context);
            CBTuple<DoubleTriple> roomBounds = roomData.GetRoomBounds(context);
            // Clipping to the room bounds runs before the height is set, so the Y assignment below
            // overrides any change clipping made to the Y translation.
            clipObject(roomBounds, ClipType.ClipAnySide, context);

            // Every branch puts the grill at room translation Y plus room height; a room at Y 0.5
            // with height 3.0 gives 3.5. Values other than Ceiling also post a warning naming the
            // value to the application's "Messages" library.
            switch (GrillLocation) {
                case GrillLocationType.Ceiling: {
                        Transform.Translation.Y.Value = roomData.Transform.Translation.Y.Value + roomData.Size.Y.Value;
                        break;
                    }

                // these options are not supported yet.
                case GrillLocationType.PosX: {
                        ((MessageLibrary)((IContainerComm)context.CurrentApplication)["Messages"]).AddWarning("Beta Function Unavailable", "Unfortunately, '" + GrillLocation.ToString() +
                                                                       "' is unavailable at this time.", context);
                        Transform.Translation.Y.Value = roomData.Transform.Translation.Y.Value + roomData.Size.Y.Value;
                        break;
                    }
                case GrillLocationType.NegX: {
                    ((MessageLibrary)((IContainerComm)context.CurrentApplication)["Messages"]).AddWarning("Beta Function Unavailable", "Unfortunately, '" + GrillLocation.ToString() +
                                                                                                  "' is unavailable at this time.", context);
                    Transform.Translation.Y.Value = roomData.Transform.Translation.Y.Value + roomData.Size.Y.Value;
                        break;
                    }
                case GrillLocationType.PosZ: {
                    ((MessageLibrary)((IContainerComm)context.CurrentApplication)["Messages"]).AddWarning("Beta Function Unavailable", "Unfortunately, '" + GrillLocation.ToString() +
                                                                                                 "' is unavailable at this time.", context);
                    Transform.Translation.Y.Value = roomData.Transform.Translation.Y.Value + roomData.Size.Y.Value;
                        break;
                    }
                case GrillLocationType.NegZ: {
                    ((MessageLibrary)((IContainerComm)context.CurrentApplication)["Messages"]).AddWarning("Beta Function Unavailable", "Unfortunately, '" + GrillLocation.ToString() +
                                                                                                "' is unavailable at this time.", context);
                    Transform.Translation.Y.Value = roomData.Transform.Translation.Y.Value + roomData.Size.Y.Value;
                        break;
                    }
                default: {
                    ((MessageLibrary)((IContainerComm)context.CurrentApplication)["Messages"]).AddWarning("Beta Function Unavailable", "Unfortunately, '" + GrillLocation.ToString() +
                                                                                                "' is unavailable at this time.", context);
                    Transform.Translation.Y.Value = roomData.Transform.Translation.Y.Value + roomData.Size.Y.Value;
                        break;
                    }
            } // switch (GrillLocation)

        } // if (roomData != null)

        base.repair(data, context);
  } 
 
   /// <summary>
   /// The Legacy keys and color entries above use the spelling "Grill", unlike this base name.
   /// </summary>
   protected override string getBaseName() { 
    	return "Grille"; 
    } 
} 
 
} 

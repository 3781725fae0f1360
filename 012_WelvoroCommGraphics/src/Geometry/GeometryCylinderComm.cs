namespace Welvoro.Comm.Graphics.Geometry {
  using System.Collections.Generic;
  using Welvoro.Comm.Atoms;
  using Welvoro.Comm.Base;
  using Welvoro.Comm.Context;
  using Welvoro.Comm.Utils;
  using Welvoro.Graphics.Interfaces;
  using Welvoro.Comm.Graphics.Interfaces;
  using System.ComponentModel;
  using Welvoro.Graphics.Base;

  /// <summary>Cylinder geometry Comm.
/// </summary>
  public class GeometryCylinderComm : GeometryComm, IGeometryCylinderComm {
    /// <summary>Radius of the cylinder.
/// </summary>
    public virtual DoubleComm CylinderRadius {
      get { return (DoubleComm)this["Cylinder Radius"]; }
    }

    /// <summary>Height of the cylinder.
/// </summary>
    public virtual DoubleComm CylinderHeight {
      get { return (DoubleComm)this["Cylinder Height"]; }
    }

    /// <summary>Axis along which the cylinder is aligned.
/// </summary>
    [Category("Block")]
    [Description("Direction of cylinder.")]
    [StateProperty(FieldTypes.Text)]
    public virtual AxisDirection CylinderAxis {
      get { return m_axisDirection; }
      set { m_axisDirection = value; }
    }

    /// <summary>Default constructor.
/// </summary>
    public GeometryCylinderComm()
      : base() {
      m_graphicsType = GraphicsObjectType.Cylinder;
      // A radius of 0.5 and a height of 1.0 along Y give a unit size of 1 × 1 × 1 at scale 1.
      Add(new DoubleComm() { Name = "Cylinder Radius", Value = 0.5,
        Quantity="Length" });
      Add(new DoubleComm() { Name = "Cylinder Height", Value = 1.0, 
        Quantity="Length" });
      m_axisDirection = AxisDirection.Y;
    }

    /// <summary>Repairs the comm by updating its transform to match the size.
/// </summary>
    /// <param name="data">Incoming dictionary of data to update comm from.
/// </param>
    public override void Repair(Dictionary<string, object> data, ICommContext context) {
      // Size is brought in line with radius, height and scale before base repair, so the base step
      // works on the current extents.
      updateSize(context);
      base.Repair(data, context);
    }

    /// <summary>Given the corners of a given bounding box limit the size of
/// this object by the inner intersection of the cylinders bounding box
/// and the given bounding box.  Also if this size changes update
/// the scale and translation to enforce being able to see the
/// entire cylinder.
/// </summary>
    /// <param name="corners">Bounding box corners.</param>
    /// <param name="clip">Type of clipping to performm</param>
    protected override void clipObject(CBTuple<DoubleTriple> corners,
      ClipType clip, ICommContext context) {
      if (clip == ClipType.DontClipOrMove) {
        return;
      }
      CBTuple<DoubleTriple> thisBounds = GetBounds(context);
      CBTuple<DoubleTriple> inters =
        NumericUtilities.GetInnerIntersectionBoundingBox(thisBounds, corners);
      // Shrinks to the intersection of the two boxes and recentres on it. Radius and height are
      // taken from the new size.
      if (clip == ClipType.ClipAnySide) {
        this.Size.X.Value = inters.Second.X - inters.First.X;
        this.Size.Y.Value = inters.Second.Y - inters.First.Y;
        this.Size.Z.Value = inters.Second.Z - inters.First.Z;
        updateExtrusionFromSize(context);
        this.Transform.Translation.X.Value = inters.First.X + this.Size.X.Value * 0.5;
        this.Transform.Translation.Y.Value = inters.First.Y + this.Size.Y.Value * 0.5;
        this.Transform.Translation.Z.Value = inters.First.Z + this.Size.Z.Value * 0.5;
        return;
      }
      // Only KeepSize goes further. Any other clip type leaves the object unchanged.
      if (clip != ClipType.KeepSize) {
        return;
      }
      // KeepSize shifts the box inside the limits rather than cutting it, and cuts only when it
      // cannot fit. Example: X 0..4 within 1..3 first moves to 1..5, then ends at 1..3, size 2.
      if (thisBounds.First.X < corners.First.X) {
        double dx = corners.First.X - thisBounds.First.X;
        thisBounds.First.X = corners.First.X;
        thisBounds.Second.X += dx;
      }
      if (thisBounds.Second.X > corners.Second.X) {
        double dx = thisBounds.Second.X - corners.Second.X;
        thisBounds.Second.X = corners.Second.X;
        // The low side is clamped so the box never goes past the lower limit. The size shrinks
        // only when the box is wider than the limits.
        if (thisBounds.First.X - dx < corners.First.X) {
          thisBounds.First.X = corners.First.X;
        }
        else {
          thisBounds.First.X -= dx;
        }
      }
      if (thisBounds.First.Y < corners.First.Y) {
        double dy = corners.First.Y - thisBounds.First.Y;
        thisBounds.First.Y = corners.First.Y;
        thisBounds.Second.Y += dy;
      }
      if (thisBounds.Second.Y > corners.Second.Y) {
        double dy = thisBounds.Second.Y - corners.Second.Y;
        thisBounds.Second.Y = corners.Second.Y;
        if (thisBounds.First.Y - dy < corners.First.Y) {
          thisBounds.First.Y = corners.First.Y;
        }
        else {
          thisBounds.First.Y -= dy;
        }
      }
      if (thisBounds.First.Z < corners.First.Z) {
        double dz = corners.First.Z - thisBounds.First.Z;
        thisBounds.First.Z = corners.First.Z;
        thisBounds.Second.Z += dz;
      }
      if (thisBounds.Second.Z > corners.Second.Z) {
        double dz = thisBounds.Second.Z - corners.Second.Z;
        thisBounds.Second.Z = corners.Second.Z;
        if (thisBounds.First.Z - dz < corners.First.Z) {
          thisBounds.First.Z = corners.First.Z;
        }
        else {
          thisBounds.First.Z -= dz;
        }
      }
      if (thisBounds.Second.X - thisBounds.First.X != this.Size.X.Value) {
        this.Size.X.Value = thisBounds.Second.X - thisBounds.First.X;
      }
      if (thisBounds.Second.Y - thisBounds.First.Y != this.Size.Y.Value) {
        this.Size.Y.Value = thisBounds.Second.Y - thisBounds.First.Y;
      }
      if (thisBounds.Second.Z - thisBounds.First.Z != this.Size.Z.Value) {
        this.Size.Z.Value = thisBounds.Second.Z - thisBounds.First.Z;
      }
      // Radius and height are taken from the new size before the centre is set, so the cylinder's
      // own values match the clipped box.
      updateExtrusionFromSize(context);
      this.Transform.Translation.X.Value = thisBounds.First.X + this.Size.X.Value * 0.5;
      this.Transform.Translation.Y.Value = thisBounds.First.Y + this.Size.Y.Value * 0.5;
      this.Transform.Translation.Z.Value = thisBounds.First.Z + this.Size.Z.Value * 0.5;
    }

    /// <summary>Updates the CylinderRadius and Height based on the current
/// size.  Used when sizing cylinder to a smaller area.
/// </summary>
    protected virtual void updateExtrusionFromSize(ICommContext context) {
      switch (this.CylinderAxis) {
      case AxisDirection.X:
      case AxisDirection.NegativeX:
        // Height and radius divide the size by scale. This is the inverse of updateSize, which
        // multiplies by scale. Example: Y axis with scale Z 2 and size Z 3 gives radius 0.75.
        this.CylinderHeight.Value = this.Size.X.Value / this.Transform.Scale.X.Value;
        this.CylinderRadius.Value =
          this.Size.Y.Value / this.Transform.Scale.Y.Value * 0.5;
        break;
      case AxisDirection.Y:
      case AxisDirection.NegativeY:
        this.CylinderHeight.Value = this.Size.Y.Value / this.Transform.Scale.Y.Value;
        this.CylinderRadius.Value =
          this.Size.Z.Value / this.Transform.Scale.Z.Value * 0.5;
        break;
      case AxisDirection.Z:
      case AxisDirection.NegativeZ:
        this.CylinderHeight.Value = this.Size.Z.Value / this.Transform.Scale.Z.Value;
        this.CylinderRadius.Value =
          this.Size.X.Value / this.Transform.Scale.X.Value * 0.5;
        break;
      }
    }

    /// <summary>Update the engine with this geometry.
/// </summary>
    /// <param name="engine">Engine to register with.</param>
    protected override void updateEngine(IGraphicsEngine engine,
      ICommContext context) {
      // Nothing is sent to the engine while the geometry is inactive or being edited.
      if (this.IsGeometryActive && (!this.IsEditing)) {
        // The display offset moves only the rendered position. The stored translation is left
        // unchanged.
        CBTriple<double> trans = getDisplayOffset(context);
        CylinderObject cyl =
          new CylinderObject();
        cyl.Name = this.Name;
        cyl.Color.Set(this.Color.R.Value, this.Color.G.Value,
          this.Color.B.Value, this.Color.A.Value);
        cyl.Radius = this.CylinderRadius.Value;
        cyl.Length = this.CylinderHeight.Value;
        cyl.Translation.Set(this.Transform.Translation.X.Value + trans.First,
          this.Transform.Translation.Y.Value + trans.Second,
          this.Transform.Translation.Z.Value + trans.Third);
        cyl.Scale.Set(this.Transform.Scale.X.Value, this.Transform.Scale.Y.Value,
          this.Transform.Scale.Z.Value);
        cyl.Axis = GetGraphicsAxisDirection(this.CylinderAxis);
        // Don't align.
        cyl.TextFaces = AlignFaces.None;
        CreateObject(cyl);
      }
    }

    /// <summary>Gets the default property values.
/// </summary>
    /// <returns>Current values of all properties returned in a list</returns>
    protected override List<string> getClassDefaultPropertyNames() {
      List<string> baseList = base.getClassDefaultPropertyNames();
      baseList.Add("Cylinder Radius");
      baseList.Add("Cylinder Height");
      // CylinderAxis is a plain property, so it is listed by its member name, not by a child name
      // with spaces like the two DoubleComm entries.
      baseList.Add("CylinderAxis");
      return baseList;
    }

    /// <summary>Gets the default test property values.
/// </summary>
    /// <returns>Current values of all properties returned in a list</returns>
    protected override List<string> getClassDefaultTestPropertyNames() {
      List<string> baseList = base.getClassDefaultTestPropertyNames();
      baseList.Add("BlockType");
      baseList.Add("CylinderAxis");
      return baseList;
    }

    /// <summary>Update the size based on CylinderHeight.
/// </summary>
    protected virtual void updateSize(ICommContext context) {
      switch (CylinderAxis) {
        case AxisDirection.X:
        case AxisDirection.NegativeX:
        // Along the axis the size is height times scale. Across it the size is the diameter times
        // scale. Example: X axis, radius 0.5, height 1, scale 2 on every axis gives 2 × 2 × 2.
        Size.X.Value = CylinderHeight.Value * Transform.Scale.X.Value;
        Size.Y.Value = 2.0 * CylinderRadius.Value * Transform.Scale.Y.Value;
        Size.Z.Value = 2.0 * CylinderRadius.Value * Transform.Scale.Z.Value;
        break;
        case AxisDirection.Y:
        case AxisDirection.NegativeY:
        Size.X.Value = 2.0 * CylinderRadius.Value * Transform.Scale.X.Value;
        Size.Y.Value = CylinderHeight.Value * Transform.Scale.Y.Value;
        Size.Z.Value = 2.0 * CylinderRadius.Value * Transform.Scale.Z.Value;
        break;
        case AxisDirection.Z:
        case AxisDirection.NegativeZ:
        Size.X.Value = 2.0 * CylinderRadius.Value * Transform.Scale.X.Value;
        Size.Y.Value = 2.0 * CylinderRadius.Value * Transform.Scale.Y.Value;
        Size.Z.Value = CylinderHeight.Value * Transform.Scale.Z.Value;
        break;
      }
    }

    /// <summary>Axis along which the cylinder is aligned.
/// </summary>
    private AxisDirection m_axisDirection;
  }
}

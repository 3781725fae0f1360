using System;
using System.Collections.Generic;
using Welvoro.Graphics.Interfaces;

using Welvoro.Graphics.Base;
using System.ComponentModel;
using Welvoro.Comm.Graphics.Interfaces;

using Welvoro.Comm.Base;
using Welvoro.Comm.Context;

using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim.Singletons;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Singletons;

namespace Welvoro.CoolSim.Comms
{
  /// <summary>
  /// Most state lives in the base class's keyed store and is read through typed properties that
  /// cast this[key]; Flow, MakerName, ModelName, UsePlugFan and UseTurningVane are instead backed
  /// by plain fields and exposed through StateProperty attributes.
  /// </summary>
  public class PDU : RectangularBlockBase
  {
    /// <summary>
    /// Picks which stored vector gives the opening normals: Upflow and Downflow read FlowDirection,
    /// Frontflow reads FrontFlowDirection (see GetSupplyNormal). It also selects the translation
    /// formula for Z-facing supplies and the Y sign given to openings when the block is turned.
    /// </summary>
    public enum FlowType
    {
     Upflow = 0,
     Downflow = 1,
     Frontflow = 2
    }

    /// <summary>
    /// Consumed by RotatePDU: Clockwise turns 90 degrees about Y, Counterclockwise 270, and Flip,
    /// like any other value reaching the default case, 180.
    /// </summary>
    public enum RotateDirection
    {
      Clockwise = 0,
      Counterclockwise = 1,
      Flip = 2
    }

		public static readonly double TemperatureConstant = 11.11;

    protected string m_makerName;
    protected string m_modelName;

    /// <summary>
    /// Back UsePlugFan and UseTurningVane; neither is set in the constructor, so both start false.
    /// </summary>
    protected bool m_hasPlugFan;
    protected bool m_hasTurningVane;

    /// <summary>
    /// Not set in the constructor, so it starts at the enum's zero value, Upflow.
    /// </summary>
    protected FlowType m_flowType;

    /// <summary>
    /// When true, GetSupplyNormal and GetReturnNormal negate their result; the stored direction
    /// vectors themselves are left unchanged.
    /// </summary>
    public BoolComm ReversedFlow
    {
      get 
      { 
        return (BoolComm)this["Reversed Flow"]; 
      }
    }

		/// <summary>
		/// Changing Flow moves no opening by itself; the new normal takes effect at the next
		/// SetSupplyPosition, SetReturnPosition, rebuild or redistribution.
		/// </summary>
		[CategoryAttribute("PDU")]
		[DescriptionAttribute("The flow type.")]
		[StateProperty(FieldTypes.Text)]
    public virtual FlowType Flow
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

		[CategoryAttribute("PDU")]
		[DescriptionAttribute("The maker of this model.")]
		[StateProperty(FieldTypes.Text)]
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

		[CategoryAttribute("PDU")]
		[DescriptionAttribute("The model of this PDU.")]
		[StateProperty(FieldTypes.Text)]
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
    /// repair compares both opening counts with this value and redistributes whichever differs;
    /// UpdatePlugFans creates this many fans. It starts at 1.
    /// </summary>
    public IntegerComm NumberOfIO
    {
      get
      {
        return (IntegerComm)this["Number of IO"];
      }
    }

    /// <summary>
    /// Written by RefreshPDUValues from HeatLoad and DeltaT; the constructor gives it the
    /// VolumeFlowRate quantity.
    /// </summary>
    public DoubleComm FlowRate
    {
      get
      {
        return (DoubleComm)this["Flow Rate"];
      }
    }

    /// <summary>
    /// Starts at 11.06 with the RelativeTemperature quantity and is a factor of the divisor in
    /// RefreshPDUValues, so a zero here makes FlowRate non-finite.
    /// </summary>
    public DoubleComm DeltaT
    {
      get
      {
        return (DoubleComm)this["DeltaT"];
      }
    }
		
    /// <summary>
    /// updateEngine draws return and supply arrows only when this or CoilOn is true.
    /// </summary>
    public BoolComm FanOn
    {
      get
      {
        return (BoolComm)this["Fan On"];
      }
    }

    /// <summary>
    /// Starts true; besides enabling arrows it switches the supply arrow colour between the "PDU
    /// Supply Arrow" and "PDU Return Arrow" entries.
    /// </summary>
    public BoolComm CoilOn
    {
      get
      {
        return (BoolComm)this["Coil On"];
      }
    }

    /// <summary>
    /// Sets whether return planes are drawn filled; FillSupplies does the same for supply planes.
    /// </summary>
    public BoolComm FillReturns
    {
      get
      {
        return (BoolComm)this["Fill Returns"];
      }
    }

    public BoolComm FillSupplies
    {
      get
      {
        return (BoolComm)this["Fill Supplies"];
      }
    }

    /// <summary>
    /// While true, IsSupplyOk and IsReturnOk return true without any check, so repair never resets
    /// the direction vectors.
    /// </summary>
    public BoolComm FlowDirectionsLocked
    {
      get
      {
        return (BoolComm)this["Flow Directions Locked"];
      }
    }

    /// <summary>
    /// updateEngine and ValidatePlugFans pair fans with supplies by list position: fan k belongs to
    /// supply k.
    /// </summary>
    public PlugFanContainer PlugFans
    {
      get
      {
        return (PlugFanContainer)this["Plug Fans"];
      }
    }

    /// <summary>
    /// Children are cast to ReturnSupply throughout; each holds its face-relative layout in
    /// BoundaryOffset and Size and its centre relative to the block's centre in
    /// Transform.Translation.
    /// </summary>
    public SupplyReturnContainer Returns
    {
      get
      {
        return (SupplyReturnContainer)this["Returns"];
      }
    }

    public SupplyReturnContainer Supplies
    {
      get
      {
        return (SupplyReturnContainer)this["Supplies"];
      }
    }

    /// <summary>
    /// Starts at (0,1,0). For Upflow and Downflow the checks expect it vertical; for Frontflow
    /// rotateObject sets it equal to the turned FrontFlowDirection.
    /// </summary>
    public NormalVectorComm FlowDirection
    {
      get
      {
        return (NormalVectorComm)this["Flow Direction"];
      }
    }

    /// <summary>
    /// Starts at (0,0,-1); rotateObject turns its X and Z about the origin and keeps its Y.
    /// </summary>
    public NormalVectorComm FrontFlowDirection
    {
      get
      {
        return (NormalVectorComm)this["Front Flow Direction"];
      }
    }

    public NormalVectorComm UpFlowDirection
    {
      get
      {
        return (NormalVectorComm)this["Up Flow Direction"];
      }
    }

    /// <summary>
    /// Gap before the first opening and between openings in the AutoDistribute methods; it starts
    /// at zero, parsed from "0 in", so a default layout fills the face.
    /// </summary>
    public DoubleComm AutodistributeSpacing
    {
      get
      {
        return (DoubleComm)this["Autodistribute Spacing"];
      }
    }

		/// <summary>
		/// When true, updateEngine draws a cylinder per fan and no supply arrows; when false it
		/// removes every plug fan during drawing.
		/// </summary>
		[CategoryAttribute("PDU")]
    [DescriptionAttribute(".")]
    [StateProperty(FieldTypes.Boolean)]
    public virtual bool UsePlugFan
		{
			get 
      {
        return m_hasPlugFan; 
      }
			set 
      {
        m_hasPlugFan = value; 
      }
		}

    /// <summary>
    /// Numerator in RefreshPDUValues. Unlike the other keyed properties it also has a setter, which
    /// assigns the given object to the "Heat Load" key.
    /// </summary>
    public DoubleComm HeatLoad
    {
      get
      {
        return (DoubleComm)this["Heat Load"];

      }
      set
      {
        this["Heat Load"] = value;
      }
    }

    /// <summary>
    /// Stored under the key HighMeshDensityOnInletAndOutlet rather than the property's name, so
    /// string lookups must use that key.
    /// </summary>
    public BoolComm HighMeshDensity
    {
      get
      {
        return (BoolComm)this["HighMeshDensityOnInletAndOutlet"];
      }
    }

    public TurningVaneContainer TurningVanes
    {
      get
      {
        return (TurningVaneContainer)this["Turning Vanes"];
      }
    }

		/// <summary>
		/// When true, rotateObject turns each vane's out direction and updateEngine draws the
		/// vanes; when false updateEngine removes the first vane on each drawing pass.
		/// </summary>
		[CategoryAttribute("PDU")]
		[DescriptionAttribute(".")]
    [StateProperty(FieldTypes.Boolean)]
    public virtual bool UseTurningVane
		{
			get 
      {
        return m_hasTurningVane; 
      }
			set 
      {
        m_hasTurningVane = value; 
      }
		}

    /// <summary>
    /// Registers every keyed entry the typed properties cast, so a key string changed here must
    /// change in its property as well. Defaults: flow direction (0,1,0), front flow direction
    /// (0,0,-1), one opening per side, coil on, all other switches off, and empty opening, fan and
    /// vane containers.
    /// </summary>
    public PDU()
    {
      SmallIconResource = "PDU_Button_48x48.png";

      this.m_blockType = BlockTypes.InRoom;
      this.m_graphicsType = Graphics.Base.GraphicsObjectType.Box;
      this.m_availableBlockTypes = "InRoom";

      this.Add("HighMeshDensityOnInletAndOutlet", new BoolComm());

      DoubleComm cvr;
      DoubleComm cvt;
			cvr = new DoubleComm();
			cvr.Quantity = "VolumeFlowRate";
      this.Add("Flow Rate", cvr);

			cvt = new DoubleComm(11.06);
			cvt.Quantity = "RelativeTemperature";
      this.Add("DeltaT", cvt);

      DoubleComm hl = new DoubleComm();
      hl.Quantity = "Power";
      this.Add("Heat Load", hl);

      NormalVectorComm flowDir = new NormalVectorComm(0,1,0);
      this.Add("Flow Direction", flowDir);
			NormalVectorComm frontflowDir = new NormalVectorComm(0, 0, -1);
      this.Add("Front Flow Direction", frontflowDir);
			NormalVectorComm FFlowDir = new NormalVectorComm(0, 1, -1);
      this.Add("Up Flow Direction", FFlowDir);

      DoubleComm autoDistSpacing = new DoubleComm();
      autoDistSpacing.Quantity = "Length";
      autoDistSpacing.ValueFromString("0 in");
      this.Add("Autodistribute Spacing", autoDistSpacing);

      this.Add("Turning Vanes", new TurningVaneContainer());
      this.Add("Plug Fans", new PlugFanContainer());
      this.Add("Returns", new SupplyReturnContainer());
      this.Add("Supplies", new SupplyReturnContainer());

      BoolComm b = new BoolComm(false);
      this.Add("Flow Directions Locked", b);

      b = new BoolComm(false);
      this.Add("Fan On", b);

      b = new BoolComm(true);
      this.Add("Coil On", b);

      b = new BoolComm(false);
      this.Add("Fill Returns", b);

      b = new BoolComm(false);
      this.Add("Fill Supplies", b);

      b = new BoolComm(false);
      this.Add("Reversed Flow", b);

      IntegerComm numIO = new IntegerComm(1);
      this.Add("Number of IO", numIO);
    }

    /// <summary>
    /// Copies the vector selected by Flow into a new triple and negates it when ReversedFlow is
    /// set: Frontflow with FrontFlowDirection (0,0,-1) and ReversedFlow on gives (0,0,1). The
    /// vectors are used as stored, with no normalising, so placement only succeeds when one
    /// component is within tolerance of plus or minus one.
    /// </summary>
    [LaunchableMethod("PDU Supply")]
    public virtual CBTriple<double> GetSupplyNormal(ICommContext context)
    {
      CBTriple<double> n = new CBTriple<double>();

      if (this.Flow == FlowType.Downflow)
      {
        n.First = this.FlowDirection.X.Value;
        n.Second = this.FlowDirection.Y.Value;
        n.Third = this.FlowDirection.Z.Value;
      }
      else if (this.Flow == FlowType.Upflow)
      {
        n.First = this.FlowDirection.X.Value;
        n.Second = this.FlowDirection.Y.Value;
        n.Third = this.FlowDirection.Z.Value;
      }
      else
      {
        n.First = this.FrontFlowDirection.X.Value;
        n.Second = this.FrontFlowDirection.Y.Value;
        n.Third = this.FrontFlowDirection.Z.Value;
      }

      if (this.ReversedFlow.Value)
      {
        n.First = n.First * -1;
        n.Second = n.Second * -1;
        n.Third = n.Third * -1;
      }

      return n;
    }

    /// <summary>
    /// Negates the same vector GetSupplyNormal uses and applies the same ReversedFlow flip, so the
    /// result is the exact opposite of the supply normal. Upflow with FlowDirection (0,1,0) gives
    /// (0,-1,0), which SetReturnPosition places on the bottom face.
    /// </summary>
    [LaunchableMethod("PDU Return")]
    public virtual CBTriple<double> GetReturnNormal(ICommContext context)
    {
      CBTriple<double> n = new CBTriple<double>();
      if (this.Flow == FlowType.Downflow)
      {
        n.First = 0 - this.FlowDirection.X.Value;
        n.Second = 0 - this.FlowDirection.Y.Value;
        n.Third = 0 - this.FlowDirection.Z.Value;
      }
      else if (this.Flow == FlowType.Upflow)
      {
        n.First = 0 - this.FlowDirection.X.Value;
        n.Second = 0 - this.FlowDirection.Y.Value;
        n.Third = 0 - this.FlowDirection.Z.Value;
      }
      else
      {
        n.First = 0 - this.FrontFlowDirection.X.Value;
        n.Second = 0 - this.FrontFlowDirection.Y.Value;
        n.Third = 0 - this.FrontFlowDirection.Z.Value;
      }

      if (this.ReversedFlow.Value)
      {
        n.First = n.First * -1;
        n.Second = n.Second * -1;
        n.Third = n.Third * -1;
      }

      return n;
    }

    /// <summary>
    /// Reads return returnIndex back as [first offset, second offset, first size, second size] on
    /// the face plane: Y and Z for an X normal, X and Z for a Y normal, X and Y for a Z normal. The
    /// list is empty when the index is past the end, when the return has no size, or when no normal
    /// component is close to plus or minus one; RebuildReturns and rotateObject treat an empty list
    /// as having no position.
    /// </summary>
    [LaunchableMethod("PDU Return")]
    public virtual List<double> GetReturnPosition(int returnIndex, ICommContext context)
    {
      List<double> result = new List<double>();
      if (returnIndex < this.Returns.Count)
      {
        ReturnSupply ret = (ReturnSupply)this.Returns[returnIndex];
        if (ret.HasSize(context))
        {
          CBTriple<double> n = GetReturnNormal(context);
          try
          {
            double rX = ret.Size.X.Value;
            double rY = ret.Size.Y.Value;
            double rZ = ret.Size.Z.Value;

            double rXo = ret.BoundaryOffset.X.Value;
            double rYo = ret.BoundaryOffset.Y.Value;
            double rZo = ret.BoundaryOffset.Z.Value;

            //These should already be normalized, so check against 1.
            double nX = n.First;
            double nY = n.Second;
            double nZ = n.Third;

            // Testing the absolute value accepts both signs, so a normal pointing either way along
            // an axis yields the same layout order.
            bool xAxis = NumericUtilities.CompareIsClose(Math.Abs(nX), 1);
            bool yAxis = NumericUtilities.CompareIsClose(Math.Abs(nY), 1);
            bool zAxis = NumericUtilities.CompareIsClose(Math.Abs(nZ), 1);


            if (xAxis)
            {
              result.Add(rYo);
              result.Add(rZo);
              result.Add(rY);
              result.Add(rZ);
            }
            else if (yAxis)
            {
              result.Add(rXo);
              result.Add(rZo);
              result.Add(rX);
              result.Add(rZ);
            }
            else if (zAxis)
            {
              result.Add(rXo);
              result.Add(rYo);
              result.Add(rX);
              result.Add(rY);
            }
          }
          catch (Exception)
          {
            // A failure while reading is logged as an error naming the block and its flow
            // settings, and the list built so far is still returned.
            context.CurrentApplication.GetMessageLibrary().AddError("Failed to build returns.", String.Format("Name = {3}, Flow = {0}, Flow_1 = {1}, Flow_2 = {2} ", new object[] { Flow.ToString(), FlowDirection.ToString(), FrontFlowDirection.ToString(), Name }), context);
          }
        }
      }
      return result;
    }

    /// <summary>
    /// Shorthand with no unit overrides and a zero angle, so every value keeps its current
    /// preferred units.
    /// </summary>
    [LaunchableMethod("PDU Return")]
    public virtual void SetReturnPosition(int returnIndex, double x, double z, double sx, double sz, ICommContext context)
    {
      SetReturnPosition(returnIndex, x, "", z, "", sx, "", sz, "", 0.0, context);
    }

    /// <summary>
    /// Places return returnIndex on the face its normal points out of: x and z are offsets from
    /// that face's low corner along its two in-plane axes and sx, sz the opening's extents. The
    /// return's Normal is overwritten with GetReturnNormal on every call, which is how a direction
    /// change reaches an existing return.
    /// </summary>
    [LaunchableMethod("PDU Return")]
    public virtual void SetReturnPosition(int returnIndex, double x, string ux, double z, string uz, 
      double sx, string usx, double sz, string usz, double angle, ICommContext context)
    {

      // Every missing slot up to the index is filled, keeping Returns contiguous: with one return
      // and index 3, three defaults are appended.
      while (this.Returns.Count <= returnIndex)
      {
        this.Returns.AddDefaultObject(context);
      }

      var ret = (ReturnSupply)this.Returns[returnIndex];
      var n = GetReturnNormal(context);
      ret.Normal.X.Value = n.First;
      ret.Normal.Y.Value = n.Second;
      ret.Normal.Z.Value = n.Third;

      // Overwritten on each call, so the Description shows the last placement request and the
      // normal it used.
      ret.Description = String.Format("SetRetPos: x={0}, z={1}, sx={2}, sz={3}, nr={4}", x, z, sx, sz, ret.Normal.ShortString);

      // Block sizes are read at call time, so placing after a resize uses the new face dimensions.
      double sX = this.Size.X.Value;
      double sY = this.Size.Y.Value;
      double sZ = this.Size.Z.Value;

      //These should already be normalized, so check against 1.
      double nX = n.First;
      double nY = n.Second;
      double nZ = n.Third;

      // The absolute tests pick the face plane; the signed tests below pick which of the two
      // opposite faces on that axis.
      bool xAxis = NumericUtilities.CompareIsClose(Math.Abs(nX), 1);
      bool yAxis = NumericUtilities.CompareIsClose(Math.Abs(nY), 1);
      bool zAxis = NumericUtilities.CompareIsClose(Math.Abs(nZ), 1);

      bool xNeg = NumericUtilities.CompareIsClose(nX, -1);
      bool yNeg = NumericUtilities.CompareIsClose(nY, -1);
      bool zNeg = NumericUtilities.CompareIsClose(nZ, -1);

      // An X normal puts the opening on a side face: its X size and X offset are zero, x and z map
      // to Y and Z, and the X centre lies at plus or minus half the block's X size.
      if (xAxis)
      {
        ret.Size.X.Value = 0;
        ret.Size.Y.Value = sx;
        if (!String.IsNullOrEmpty(usx)) { ret.Size.Y.PreferredUnits = usx; }
        ret.Size.Z.Value = sz;
        if (!String.IsNullOrEmpty(usz)) { ret.Size.Z.PreferredUnits = usz; }

        ret.BoundaryOffset.X.Value = 0;
        ret.BoundaryOffset.Y.Value = x;
        if (!String.IsNullOrEmpty(ux)) { ret.BoundaryOffset.Y.PreferredUnits = ux; }
        ret.BoundaryOffset.Z.Value = z;
        if (!String.IsNullOrEmpty(uz)) { ret.BoundaryOffset.Z.PreferredUnits = uz; }

        // Each in-plane centre is minus half the block size plus half the opening size plus the
        // offset: block Y size 2.0, sx 0.4 and x 0.2 give -1.0 + 0.2 + 0.2 = -0.6. Both arms of
        // the Y and Z conditionals compute the same value, so only the X coordinate depends on the
        // sign.
        ret.Transform.Translation.X.Value = xNeg ? (0 - sX) * 0.5 : sX * 0.5;
        ret.Transform.Translation.Y.Value = xNeg ? (0 - sY) * 0.5 + sx * 0.5 + x : (0 - sY) * 0.5 + sx * 0.5 + x;
        ret.Transform.Translation.Z.Value = xNeg ? (0 - sZ) * 0.5 + sz * 0.5 + z : (0 - sZ) * 0.5 + sz * 0.5 + z;
      }
      else if (yAxis)
      {
        ret.Size.X.Value = sx;
        if (!String.IsNullOrEmpty(usx)) { ret.Size.X.PreferredUnits = usx; }
        ret.Size.Y.Value = 0;
        ret.Size.Z.Value = sz;
        if (!String.IsNullOrEmpty(usz)) { ret.Size.Z.PreferredUnits = usz; }

        ret.BoundaryOffset.X.Value = x;
        if (!String.IsNullOrEmpty(ux)) { ret.BoundaryOffset.X.PreferredUnits = ux; }
        ret.BoundaryOffset.Y.Value = 0;
        ret.BoundaryOffset.Z.Value = z;
        if (!String.IsNullOrEmpty(uz)) { ret.BoundaryOffset.Z.PreferredUnits = uz; }

        // A Y normal puts the opening on the top or bottom: x and z map to X and Z, and the Y
        // centre is +sY/2, or -sY/2 when the normal points down.
        ret.Transform.Translation.X.Value = (0 - sX) * 0.5 + sx * 0.5 + x;
        ret.Transform.Translation.Y.Value = yNeg ? (0 - sY) * 0.5 : sY * 0.5;
        ret.Transform.Translation.Z.Value = (0 - sZ) * 0.5 + sz * 0.5 + z;
      }
      else if (zAxis)
      {
        ret.Size.X.Value = sx;
        if (!String.IsNullOrEmpty(usx)) { ret.Size.X.PreferredUnits = usx; }
        ret.Size.Y.Value = sz;
        if (!String.IsNullOrEmpty(usz)) { ret.Size.Y.PreferredUnits = usz; }
        ret.Size.Z.Value = 0;
        ret.BoundaryOffset.X.Value = x;
        if (!String.IsNullOrEmpty(ux)) { ret.BoundaryOffset.X.PreferredUnits = ux; }
        ret.BoundaryOffset.Y.Value = z;
        if (!String.IsNullOrEmpty(uz)) { ret.BoundaryOffset.Y.PreferredUnits = uz; }
        ret.BoundaryOffset.Z.Value = 0;

        // A Z normal maps x to X and z to Y; only the Z coordinate depends on the sign, sitting at
        // plus or minus half the block's Z size.
        ret.Transform.Translation.X.Value = zNeg ? (0 - sX) * 0.5 + sx * 0.5 + x : (0 - sX) * 0.5 + sx * 0.5 + x;
        ret.Transform.Translation.Y.Value = zNeg ? (0 - sY) * 0.5 + sz * 0.5 + z : (0 - sY) * 0.5 + sz * 0.5 + z;
        ret.Transform.Translation.Z.Value = zNeg ? (0 - sZ) * 0.5 : sZ * 0.5;
      }
      else
      {
        // A diagonal or zero normal matches no branch: Normal and Description are already updated,
        // the error is logged, and size, offsets and translation keep their earlier values.
        context.CurrentApplication.GetMessageLibrary().AddError("Invalid normal for PDU Return", String.Format("Name = {3}, Flow = {0}, Flow_1 = {1}, Flow_2 = {2} ", new object[] { Flow.ToString(), FlowDirection.ToString(), FrontFlowDirection.ToString(), Name }), context);
      }
    }

    /// <summary>
    /// Only acts while geometry is active and a block type is set, and calls base.repair at the end
    /// of every call. The order of steps matters: lift the block off the floor, make opening counts
    /// match NumberOfIO, check the directions against Flow, then either force a redistribution or
    /// rebuild each opening against the current face size. The data map is shared with the caller
    /// and carries the force flags.
    /// </summary>
    protected override void repair(Dictionary<string, object> data, ICommContext context)
    {
      if (IsGeometryActive && this.BlockType != BlockTypes.NotSpecified)
      {
        // The room comes from the nearest CoolSimDoc ancestor, or otherwise from the geometry
        // parent looked up by id when that is a Room; with neither, the floor lift is skipped.
        var room = GetNextCommParentByType("CoolSimDoc");
        Room r = null;
        if (room is CoolSimDoc)
        {
          r = ((CoolSimDoc)room).GetRoom();
        }
        else
        {
          if (!String.IsNullOrEmpty(GeometryParent))
          {
            var geometry = SearchManager.Instance.GetGuidById<IGeometryComm>(GeometryParent, context);
            if (geometry != null && geometry is Room)
            {
              r = (Room)geometry;
            }
          }
        }

        if (r != null)
        {
          if (!r.RaisedFloor)
          {
            // Exact equality means the block's base sits at Y = 0; without a raised floor, Upflow
            // and Downflow blocks there are raised by 0.1524 in the block's length units. Once
            // moved, the equality no longer holds, so a later repair does not lift the block
            // again.
            if (Transform.Translation.Y.Value == (Size.Y.Value / 2) && this.Flow != FlowType.Frontflow)
            {
              Transform.Translation.Y.Value = (Size.Y.Value * 0.5) + 0.1524;
            }
          }
        }

        // A count mismatch discards the existing layout and lays out NumberOfIO openings in a row:
        // two returns with NumberOfIO 3 become three evenly spaced ones.
        if (this.Returns.Count != NumberOfIO.Value)
        {
          AutoDistributeReturns(NumberOfIO.Value, context);
        }

        if (this.Supplies.Count != NumberOfIO.Value)
        {
          AutoDistributeSupplies(NumberOfIO.Value, context);
        }

        // The checks run after any redistribution; each result also decides below which reset
        // method runs.
        bool returnSafety = IsReturnOk(context);
        bool supplySafety = IsSupplyOk(context);
        if (!returnSafety || !supplySafety)
        {
          // When both checks fail, all opening positions and FlowDirection are captured before
          // anything else, so the layout can be replayed or the vector restored after the checks
          // are repeated.
          if (!returnSafety && !supplySafety)
          {
            List<List<double>> posSupplies = new List<List<double>>();
            List<List<double>> posReturns = new List<List<double>>();

            foreach (ReturnSupply ret in this.Returns)
            {
              posReturns.Add(GetReturnPosition(ret.GetIndexInParent(), context));
            }

            foreach (ReturnSupply sup in this.Supplies)
            {
              posSupplies.Add(GetSupplyPosition(sup.GetIndexInParent(), context));
            }

            double dX = this.FlowDirection.X.Value;
            double dY = this.FlowDirection.Y.Value;
            double dZ = this.FlowDirection.Z.Value;

            // The checks are taken again on the current vectors; if both now pass, both failures
            // are cleared so neither reset runs.
            bool newRetSafety = IsReturnOk(context);
            bool newSupSafety = IsSupplyOk(context);

            if (newRetSafety && newSupSafety)
            {
              returnSafety = supplySafety = true;

              // For Upflow the captured layout is replayed index by index into emptied containers;
              // for the other flow types the force flags are set so the redistribution further
              // down runs instead.
              if (this.Flow == FlowType.Upflow)
              {
                this.Supplies.ClearAll();
                this.Returns.ClearAll();

                //Rebuild supplies.
                for (int i = 0; i < posSupplies.Count; i++)
                {
                  var sup = posSupplies[i];
                  SetSupplyPosition(i, sup[0], sup[1], sup[2], sup[3], context);
                }

                //Rebuild returns.
                for (int i = 0; i < posReturns.Count; i++)
                {
                  var ret = posReturns[i];
                  SetReturnPosition(i, ret[0], ret[1], ret[2], ret[3], context);
                }
              }
              else
              {
                data["ForceRebuildSupplies"] = true;
                data["ForceRebuildReturns"] = true;
              }
            }
            else
            {
              // Otherwise the captured FlowDirection components are written back.
              this.FlowDirection.X.Value = dX;
              this.FlowDirection.Y.Value = dY;
              this.FlowDirection.Z.Value = dZ;
            }
          }
          // A failed return check resets through ResetReturnDirectionFromType and a failed supply
          // check through ResetSupplyDirectionFromType; both run when both fail.
          if (!returnSafety)
          {
            ResetReturnDirectionFromType(context);
          }

          if (!supplySafety)
          {
            ResetSupplyDirectionFromType(context);
          }

        }

        //Fix when size is reloaded from save incorrectly.
        if (data.ContainsKey("ForceRebuildSupplies") && (bool)data["ForceRebuildSupplies"])
        {
          // A true flag, set above or passed in by the caller, redistributes keeping the current
          // count with a minimum of one; otherwise the rebuild method clamps each opening to the
          // face. A flag stored as anything other than a bool throws on the cast.
          AutoDistributeSupplies(Math.Max(Supplies.Count, 1), context);
        }
        else
        {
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
      // Runs for every call, including when geometry is inactive or the block type is not
      // specified.
      base.repair(data, context);
    }

    /// <summary>
    /// Re-applies each return's stored layout against the current face size and return normal,
    /// shrinking extents that overrun the face, then re-derives its translation from its boundary
    /// offsets; returns that give no position are removed. The pass is refused with an error when
    /// the face has a zero dimension, such as Size.X 0 under a vertical normal, whose face is X by
    /// Z.
    /// </summary>
    [LaunchableMethod("PDU Return")]
    public virtual void RebuildReturns(ICommContext context)
    {
      var sizePair = GetAvailableReturnSize(context);
      if (sizePair.First == 0 || sizePair.Second == 0)
      {
        context.CurrentApplication.GetMessageLibrary().AddError("Failed to build returns.", String.Format("Name = {3}, Flow = {0}, Flow_1 = {1}, Flow_2 = {2} ", new object[] { Flow.ToString(), FlowDirection.ToString(), FrontFlowDirection.ToString(), Name }), context);
        return;
      }

      // In debug mode layouts are neither clamped nor re-applied; only translations are refreshed
      // and position-less returns still removed.
      bool isDebugMode = context.CurrentApplication.IsRunningInDebugMode(context);

      // Walking from the last index down lets RemoveFromParent drop an entry without shifting the
      // indices still to be visited.
      for (int i = this.Returns.Count - 1; i >= 0; i--)
      {
        var ret = GetReturnPosition(i, context);
        if (ret.Count > 0)
        {
          if (!isDebugMode)
          {
            var retPos = new List<double>(ret);
            // Each axis is clamped on its own: on a 1.2 by 0.8 face, a return at [0.2, 0.1, 1.2,
            // 0.5] overruns in the first axis (0.2 + 1.2 > 1.2) and its size becomes 1.0, while
            // 0.1 + 0.5 fits and 0.5 stays.
            if ((ret[0] + ret[2] > sizePair.First) || (ret[1] + ret[3] > sizePair.Second))
            {
              //Reset size
              if (ret[0] + ret[2] > sizePair.First)
              {
                retPos[2] = sizePair.First - ret[0];
              }

              if (ret[1] + ret[3] > sizePair.Second)
              {
                retPos[3] = sizePair.Second - ret[1];
              }

              SetReturnPosition(i, retPos[0], retPos[1], retPos[2], retPos[3], context);
            }
            else
            {
              // Re-applying an unchanged layout still refreshes the return's normal from the
              // current flow settings.
              SetReturnPosition(i, ret[0], ret[1], ret[2], ret[3], context);
            }
          }

          ((ReturnSupply)Returns[i]).UpdateTranslationFromBoundaryOffsets(context);
        }
        else
        {
          //Remove.
          Returns[i].RemoveFromParent();
        }
      }
    }

    /// <summary>
    /// Same pass as RebuildReturns for supplies, but with no zero-size check before the loop.
    /// </summary>
    [LaunchableMethod("PDU Supply")]
    public virtual void RebuildSupplies(ICommContext context)
    {
      bool isDebugMode = context.CurrentApplication.IsRunningInDebugMode(context);

      var sizePair = GetAvailableSupplySize(context);

      for (int i = this.Supplies.Count - 1; i >= 0; i--)
      {
        var supply = GetSupplyPosition(i, context);

        if (supply.Count > 0)
        {
          if (!isDebugMode)
          {
            var supPos = new List<double>(supply);
            if ((supply[0] + supply[2] > sizePair.First) || (supply[1] + supply[3] > sizePair.Second))
            {
              //Reset size
              if (supply[0] + supply[2] > sizePair.First)
              {
                supPos[2] = sizePair.First - supply[0];
              }

              if (supply[1] + supply[3] > sizePair.Second)
              {
                supPos[3] = sizePair.Second - supply[1];
              }

              SetSupplyPosition(i, supPos[0], supPos[1], supPos[2], supPos[3], context);
            }
            else
            {
              // With nothing overrunning, supPos is an unchanged copy, so the stored layout is
              // re-applied with the current supply normal.
              SetSupplyPosition(i, supPos[0], supPos[1], supPos[2], supPos[3], context);
            }
          }
          ((ReturnSupply)Supplies[i]).UpdateTranslationFromBoundaryOffsets(context);
        }
        else
        {
          //Remove.
          Supplies[i].RemoveFromParent();
        }
      }
    }

    /// <summary>
    /// Negates FlowDirection in place; openings keep their normals and translations until they are
    /// placed again.
    /// </summary>
    public virtual void ReverseFlowDirection(ICommContext context)
    {
      FlowDirection.X.Value = FlowDirection.X.Value * -1;
      FlowDirection.Y.Value = FlowDirection.Y.Value * -1;
      FlowDirection.Z.Value = FlowDirection.Z.Value * -1;
    }

    /// <summary>
    /// Negates FrontFlowDirection in place, with the same effect on openings as
    /// ReverseFlowDirection.
    /// </summary>
    public virtual void ReverseFrontFlowDirection(ICommContext context)
    {
      FrontFlowDirection.X.Value = FrontFlowDirection.X.Value * -1;
      FrontFlowDirection.Y.Value = FrontFlowDirection.Y.Value * -1;
      FrontFlowDirection.Z.Value = FrontFlowDirection.Z.Value * -1;
    }

    /// <summary>
    /// Negates FlowDirection only for Upflow and Downflow, always negates FrontFlowDirection, then
    /// flips each ReturnSupply child's normal in both containers and recomputes its translation
    /// from its boundary offsets, so openings follow without being placed again.
    /// </summary>
    public virtual void ReverseFlows(ICommContext context)
    {
      if (this.Flow == FlowType.Downflow)
      {
        FlowDirection.X.Value = FlowDirection.X.Value * -1;
        FlowDirection.Y.Value = FlowDirection.Y.Value * -1;
        FlowDirection.Z.Value = FlowDirection.Z.Value * -1;

      }
			else if (this.Flow == FlowType.Upflow)
			{
        FlowDirection.X.Value = FlowDirection.X.Value * -1;
        FlowDirection.Y.Value = FlowDirection.Y.Value * -1;
        FlowDirection.Z.Value = FlowDirection.Z.Value * -1;

			}

      FrontFlowDirection.X.Value = FrontFlowDirection.X.Value * -1;
      FrontFlowDirection.Y.Value = FrontFlowDirection.Y.Value * -1;
      FrontFlowDirection.Z.Value = FrontFlowDirection.Z.Value * -1;

      var rets = this.Returns.GetCommChildren<ReturnSupply>(false);
      var sups = this.Supplies.GetCommChildren<ReturnSupply>(false);

      foreach (ReturnSupply r in rets)
      {
        r.Normal.X.Value = r.Normal.X.Value * -1;
        r.Normal.Y.Value = r.Normal.Y.Value * -1;
        r.Normal.Z.Value = r.Normal.Z.Value * -1;
        r.UpdateTranslationFromBoundaryOffsets(context);
      }

      foreach (ReturnSupply s in sups)
      {
        s.Normal.X.Value = s.Normal.X.Value * -1;
        s.Normal.Y.Value = s.Normal.Y.Value * -1;
        s.Normal.Z.Value = s.Normal.Z.Value * -1;
        s.UpdateTranslationFromBoundaryOffsets(context);
      }
    }

    /// <summary>
    /// Turns the block about the vertical axis (0,1,0) in quarter steps through rotateObject.
    /// </summary>
    [LaunchableMethod("PDU")]
    public virtual void RotatePDU(RotateDirection dir, ICommContext context)
    {
      CBTriple<double> rVec = new CBTriple<double>();
      rVec.First = 0;
      rVec.Second = 1;
      rVec.Third = 0;
      switch(dir)
      {
        case RotateDirection.Clockwise:
          rotateObject(rVec, 90, context);
          break;
        case RotateDirection.Counterclockwise:
          rotateObject(rVec, 270, context);
          break;
        default:
          rotateObject(rVec, 180, context);
          break;
      }
    }

    /// <summary>
    /// Turns the XZ footprint about its own centre, turns FrontFlowDirection by the same angle and
    /// re-places every opening on the turned block. Face sizes and positions are all read before
    /// anything changes, because SetSupplyPosition and SetReturnPosition read the new normal and
    /// size; every remap below is written against the pre-rotation face. Vanes follow only when
    /// UseTurningVane is set.
    /// </summary>
    protected override void rotateObject(CBTriple<double> rotVec, double angle, ICommContext context)
    {
      // The early return needs every condition to hold: an angle other than 90, 180 or 270
      // together with an X not 0, a Y not 1 and a Z not 0. Any other combination continues.
      if (angle != 90 && angle != 180 && angle != 270 && rotVec.First != 0 && rotVec.Second != 1 && rotVec.Third != 0)
      {
        return;
      }
      // pos and supPos are the pre-rotation return and supply face sizes used below to mirror
      // offsets.
      var pos = GetAvailableReturnSize(context);
      var supPos = GetAvailableSupplySize(context);
      List<List<double>> supPositions = new List<List<double>>();
      for (int i = 0; i < Supplies.Count; i++ )
      {
        supPositions.Add(GetSupplyPosition(i, context));
      }

      List<List<double>> retPositions = new List<List<double>>();
      for (int i = 0; i < Returns.Count; i++)
      {
        retPositions.Add(GetReturnPosition(i, context));
      }

      var referenceSup = new DoubleTriple();
      if (Supplies.Count > 0)
      {
        referenceSup.X = ((ReturnSupply)Supplies[0]).Normal.X.Value;
        referenceSup.Y = ((ReturnSupply)Supplies[0]).Normal.Y.Value;
        referenceSup.Z = ((ReturnSupply)Supplies[0]).Normal.Z.Value;
      }

      var referenceRet = new DoubleTriple();
      if (Returns.Count > 0)
      {
        referenceRet.X = ((ReturnSupply)Returns[0]).Normal.X.Value;
        referenceRet.Y = ((ReturnSupply)Returns[0]).Normal.Y.Value;
        referenceRet.Z = ((ReturnSupply)Returns[0]).Normal.Z.Value;
      }

      var bounds = GetBounds(context);
      // center holds half the footprint's X and Z extents; adding it to the minimum corner gives
      // the midpoint that the corners turn about. Bounds X 0 to 2 and Z 0 to 1 give center (1,
      // 0.5) and the same pivot (1, 0.5).
      CBPair<double, double> center = new CBPair<double, double>((bounds.Second.X - bounds.First.X) * 0.5, (bounds.Second.Z - bounds.First.Z) * 0.5);

      CBPair<double, double> normalCenter = new CBPair<double,double>(bounds.First.X + center.First, bounds.First.Z + center.Second);
      
      //Now, rotate corners.
      var cornerList = new List<CBPair<double, double>>();
      cornerList.Add(NumericUtilities.RotatePair(normalCenter, new CBPair<double, double>(bounds.First.X, bounds.First.Z), angle));
      cornerList.Add(NumericUtilities.RotatePair(normalCenter, new CBPair<double, double>(bounds.Second.X, bounds.First.Z), angle));
      cornerList.Add(NumericUtilities.RotatePair(normalCenter, new CBPair<double, double>(bounds.Second.X, bounds.Second.Z), angle));
      cornerList.Add(NumericUtilities.RotatePair(normalCenter, new CBPair<double, double>(bounds.First.X, bounds.Second.Z), angle));

      // From the first corner, a later corner replaces min when either coordinate is smaller and
      // otherwise replaces max when either is larger; Size.X and Size.Z become the differences
      // between the chosen min and max.
      var min = new CBPair<double, double>(cornerList[0].First, cornerList[0].Second);
      var max = new CBPair<double, double>(cornerList[0].First, cornerList[0].Second);
      foreach (var cor in cornerList)
      {
        if (cor.First < min.First || cor.Second < min.Second)
        {
          min = cor;
        }
        else if (cor.First > max.First || cor.Second > max.Second)
        {
          max = cor;
        }
      }
      var Nx = FrontFlowDirection.X.Value;
      var Ny = FrontFlowDirection.Y.Value;
      var Nz = FrontFlowDirection.Z.Value;

      // The front direction turns about the origin in XZ with its Y kept; no turn about Y changes
      // Size.Y.
      var newFN = NumericUtilities.RotatePair(new CBPair<double, double>(0, 0), new CBPair<double, double>(Nx, Nz), angle);
      this.FrontFlowDirection.X.Value = newFN.First;
      this.FrontFlowDirection.Y.Value = Ny;
      this.FrontFlowDirection.Z.Value = newFN.Second;
      this.Size.X.Value = max.First - min.First;
      this.Size.Z.Value = max.Second - min.Second;

      // FlowDirection is set to the turned front direction, and each opening's remap is chosen by
      // comparing its own normal, still the pre-rotation one, with that new direction.
      if (this.Flow == FlowType.Frontflow)
      {
        this.FlowDirection.X.Value = newFN.First;
        this.FlowDirection.Y.Value = Ny;
        this.FlowDirection.Z.Value = newFN.Second;

        for (int i = 0; i < this.Supplies.Count; i++)
        {
          var s = supPositions[i];
          // An opening without a size has no position to move (GetSupplyPosition/GetReturnPosition give none).
          if (s.Count < 4)
            continue;
          var sup = ((ReturnSupply)Supplies[i]);
          // These four pairings of an X or Z normal with the new flow along the other horizontal
          // axis swap the two offsets and the two sizes.
          if (
            (
              (GeometryComm.compareIsClose(sup.Normal.X.Value, 1)
                && GeometryComm.compareIsClose(this.FlowDirection.Z.Value, -1)
              )
              || (GeometryComm.compareIsClose(sup.Normal.Z.Value, 1)
                && GeometryComm.compareIsClose(this.FlowDirection.X.Value, -1)
              )
              || (GeometryComm.compareIsClose(sup.Normal.X.Value, -1)
                && GeometryComm.compareIsClose(this.FlowDirection.Z.Value, 1)
              )
              || (GeometryComm.compareIsClose(sup.Normal.Z.Value, -1)
                && GeometryComm.compareIsClose(this.FlowDirection.X.Value, 1)
              )
            )
            
          )
          {
            SetSupplyPosition(i, s[1], s[0], s[3], s[2], context);
          }
          else if (
            (
              (GeometryComm.compareIsClose(sup.Normal.X.Value, 1)
                && GeometryComm.compareIsClose(this.FlowDirection.X.Value, -1)
              )
              || (GeometryComm.compareIsClose(sup.Normal.Z.Value, 1)
                && GeometryComm.compareIsClose(this.FlowDirection.Z.Value, -1)
              )
              || (GeometryComm.compareIsClose(sup.Normal.X.Value, -1)
                && GeometryComm.compareIsClose(this.FlowDirection.X.Value, 1)
              )
              || (GeometryComm.compareIsClose(sup.Normal.Z.Value, -1)
                && GeometryComm.compareIsClose(this.FlowDirection.Z.Value, 1)
              )
            )

          )
          {
            // A normal opposite the new flow on the same axis mirrors the first offset across the
            // pre-rotation face width: width 1.0, offset 0.1 and size 0.3 give 1.0 - 0.4 = 0.6.
            s[0] = supPos.First - (s[0] + s[2]);
            SetSupplyPosition(i, s[0], s[1], s[2], s[3], context);
          }
          else
          {
            // Any other pairing mirrors the second offset across the face height and then swaps
            // offsets and sizes: height 0.8, offset 0.2 and size 0.3 give 0.3 before the swap.
            s[1] = supPos.Second - (s[1] + s[3]);
            SetSupplyPosition(i, s[1], s[0], s[3], s[2], context);
          }
        }

        // Returns go through the same three cases, mirroring against pos, the pre-rotation return
        // face size.
        for (int i = 0; i < this.Returns.Count; i++)
        {
          var r = retPositions[i];
          if (r.Count < 4)
            continue;
          var ret = ((ReturnSupply)Returns[i]);
          if (
            (
              (GeometryComm.compareIsClose(ret.Normal.X.Value, 1)
                && GeometryComm.compareIsClose(this.FlowDirection.Z.Value, -1)
              )
              || (GeometryComm.compareIsClose(ret.Normal.Z.Value, 1)
                && GeometryComm.compareIsClose(this.FlowDirection.X.Value, -1)
              )
              || (GeometryComm.compareIsClose(ret.Normal.X.Value, -1)
                && GeometryComm.compareIsClose(this.FlowDirection.Z.Value, 1)
              )
              || (GeometryComm.compareIsClose(ret.Normal.Z.Value, -1)
                && GeometryComm.compareIsClose(this.FlowDirection.X.Value, 1)
              )
            )

          )
          {
            SetReturnPosition(i, r[1], r[0], r[3], r[2], context);
          }
          else if (
            (
             (GeometryComm.compareIsClose(ret.Normal.X.Value, 1)
                && GeometryComm.compareIsClose(this.FlowDirection.X.Value, -1)
              )
              || (GeometryComm.compareIsClose(ret.Normal.Z.Value, 1)
                && GeometryComm.compareIsClose(this.FlowDirection.Z.Value, -1)
              )
              || (GeometryComm.compareIsClose(ret.Normal.X.Value, -1)
                && GeometryComm.compareIsClose(this.FlowDirection.X.Value, 1)
              )
              || (GeometryComm.compareIsClose(ret.Normal.Z.Value, -1)
                && GeometryComm.compareIsClose(this.FlowDirection.Z.Value, 1)
              )
            )
          )
          {
            r[0] = pos.First - (r[0] + r[2]);
            SetReturnPosition(i, r[0], r[1], r[2], r[3], context);
          }
          else
          {
            r[1] = pos.Second - (r[1] + r[3]);
            SetReturnPosition(i, r[1], r[0], r[3], r[2], context);
          }
        }
      }
      else
      {
        // Upflow and Downflow keep openings on the top and bottom: each normal is forced onto the
        // Y axis before re-placement, and [x, z, sx, sz] are remapped in the top view.
        CBPair<double, double> newSizePair = new CBPair<double, double>(0, 0);
        for (int i = 0; i < this.Supplies.Count; i++)
        {
          var p = supPositions[i];
          if (p.Count < 4)
            continue;
          var sup = ((ReturnSupply)Supplies[i]);
          sup.Normal.X.Value = 0;
          sup.Normal.Z.Value = 0;
          // Downflow supplies point down (-1) and Upflow supplies up (+1); returns get the
          // opposite sign below.
          sup.Normal.Y.Value = (this.Flow == FlowType.Downflow) ? -1 : 1;
          var sup_newPos_x = p[0];
          var sup_newPos_y = p[1];

          var sup_newPos_sx = p[2];
          var sup_newPos_sz = p[3];

          // A 180 turn mirrors both offsets: on a 1.2 by 0.8 face, [0.1, 0.2, 0.4, 0.3] becomes x
          // = 1.2 - 0.5 = 0.7 and z = 0.8 - 0.5 = 0.3, sizes unchanged.
          if (angle == 180)
          {
            sup_newPos_x = supPos.First - (p[0] + p[2]);
            sup_newPos_y = supPos.Second - (p[1] + p[3]);
          }
          else if (angle == 90)
          {
            // A 90 turn takes x from the mirrored z and z from the old x and swaps sizes: the same
            // opening becomes [0.8 - 0.5, 0.1, 0.3, 0.4] = [0.3, 0.1, 0.3, 0.4].
            sup_newPos_x = supPos.Second - (p[1] + p[3]);
            sup_newPos_y = p[0];

            sup_newPos_sx = p[3];
            sup_newPos_sz = p[2];
          }
          else if (angle == 270)
          {
            // A 270 turn takes x from the old z and z from the mirrored x and swaps sizes: [0.2,
            // 1.2 - 0.5, 0.3, 0.4] = [0.2, 0.7, 0.3, 0.4].
            sup_newPos_x = p[1];
            sup_newPos_y = supPos.First - (p[0] + p[2]);

            sup_newPos_sx = p[3];
            sup_newPos_sz = p[2];
          }
          // Any other angle that passed the guard re-places the opening with its old layout.
          SetSupplyPosition(i, sup_newPos_x, sup_newPos_y, sup_newPos_sx, sup_newPos_sz, context);
        }

        newSizePair = new CBPair<double, double>(0, 0);
        for (int i = 0; i < this.Returns.Count; i++)
        {
          var p = retPositions[i];
          if (p.Count < 4)
            continue;
          var ret = ((ReturnSupply)Returns[i]);
          ret.Normal.X.Value = 0;
          ret.Normal.Z.Value = 0;
          // Returns take the Y sign opposite to the supplies of the same flow type.
          ret.Normal.Y.Value = (this.Flow == FlowType.Downflow) ? 1 : -1;
          var ret_newPos_x = p[0];
          var ret_newPos_y = p[1];

          var ret_newPos_sx = p[2];
          var ret_newPos_sz = p[3];
          if (angle == 180)
          {
            ret_newPos_x = pos.First - (p[0] + p[2]);
            ret_newPos_y = pos.Second - (p[1] + p[3]);
          }
          else if (angle == 90)
          {
            // For returns, a 90 turn mirrors as for supplies.
            ret_newPos_x = pos.Second - (p[1] + p[3]);
            ret_newPos_y = p[0];

            ret_newPos_sx = p[3];
            ret_newPos_sz = p[2];
          }
          else if (angle == 270)
          {
            ret_newPos_x = p[1];
            ret_newPos_y = pos.First - (p[0] + p[2]);

            ret_newPos_sx = p[3];
            ret_newPos_sz = p[2];
          }

          SetReturnPosition(i, ret_newPos_x, ret_newPos_y, ret_newPos_sx, ret_newPos_sz, context);
        }
      }

      // With vanes switched off, the rotation ends here.
      if (!UseTurningVane)
      {
        return;
      }

      // Only the X and Z of each vane's OutDirection are turned, about the origin; its position,
      // size, InDirection and OutDirection Y are left as they are.
      foreach (TurningVane vane in this.TurningVanes)
      {
        var outDirX = vane.OutDirection.X.Value;

        var outDirZ = vane.OutDirection.Z.Value;

        var newOD = NumericUtilities.RotatePair(new CBPair<double, double>(0, 0), new CBPair<double, double>(outDirX, outDirZ), angle);
        vane.OutDirection.X.Value = newOD.First;
        vane.OutDirection.Z.Value = newOD.Second;
      }
    }

    /// <summary>
    /// Puts one vector back on its axis default according to Flow: Downflow sets FrontFlowDirection
    /// to (0,-1,0), Frontflow sets FlowDirection to (0,0,1), and Upflow or any other value sets
    /// FlowDirection to (0,1,0). Openings are not moved.
    /// </summary>
    [LaunchableMethod("PDU Repair")]
    public virtual void ResetSupplyDirectionFromType(ICommContext context)
    {
      if (this.Flow == FlowType.Downflow)
      {
        FrontFlowDirection.X.Value = 0;
        FrontFlowDirection.Y.Value = -1;
        FrontFlowDirection.Z.Value = 0;
      }
      else if (this.Flow == FlowType.Frontflow)
      {
        FlowDirection.X.Value = 0;
        FlowDirection.Y.Value = 0;
        FlowDirection.Z.Value = 1;
      }
      else
      {
        FlowDirection.X.Value = 0;
        FlowDirection.Y.Value = 1;
        FlowDirection.Z.Value = 0;
      }
    }

    /// <summary>
    /// Downflow sets FlowDirection to (0,-1,0), Frontflow sets FrontFlowDirection to (0,0,-1), and
    /// Upflow or any other value sets FlowDirection to (0,1,0). repair calls this when IsReturnOk
    /// fails; openings are not moved.
    /// </summary>
    [LaunchableMethod("PDU Repair")]
    public virtual void ResetReturnDirectionFromType(ICommContext context)
    {
      if (this.Flow == FlowType.Downflow)
      {
        FlowDirection.X.Value = 0;
        FlowDirection.Y.Value = -1;
        FlowDirection.Z.Value = 0;
      }
			else if (this.Flow == FlowType.Frontflow)
			{
        FrontFlowDirection.X.Value = 0;
        FrontFlowDirection.Y.Value = 0;
        FrontFlowDirection.Z.Value = -1;
			}
      else
      {
        FlowDirection.X.Value = 0;
        FlowDirection.Y.Value = 1;
        FlowDirection.Z.Value = 0;
      }
    }

    /// <summary>
    /// Checks if supply are at PDU flow.
    /// </summary>
    /// <param name="context"></param>
    /// <returns></returns>
    [LaunchableMethod("PDU Flow")]
    public virtual bool IsSupplyOk(ICommContext context)
    {
      bool result = true;
      // For Upflow and Downflow, FlowDirection must be vertical with either sign; for Frontflow it
      // must be horizontal and match FrontFlowDirection in the magnitude of X or of Z.
      // FlowDirection (1,0,0) with FrontFlowDirection (0,0,1) fails, since 1 differs from 0 and 0
      // from 1.
      if (!FlowDirectionsLocked.Value)
      {
        if (this.Flow == FlowType.Downflow)
        {
          result = GeometryComm.compareIsClose(FlowDirection.X.Value, 0) && GeometryComm.compareIsClose(Math.Abs(FlowDirection.Y.Value), 1) && GeometryComm.compareIsClose(FlowDirection.Z.Value, 0);
        }
				else if (this.Flow == FlowType.Upflow)
				{
          result = GeometryComm.compareIsClose(FlowDirection.X.Value, 0)
          && GeometryComm.compareIsClose(Math.Abs(FlowDirection.Y.Value), 1)
          && GeometryComm.compareIsClose(FlowDirection.Z.Value, 0);
        }
				else if (this.Flow == FlowType.Frontflow)
				{
          result = GeometryComm.compareIsClose(Math.Abs(FlowDirection.X.Value), Math.Abs(FrontFlowDirection.X.Value)) || GeometryComm.compareIsClose(Math.Abs(FlowDirection.Z.Value), Math.Abs(FrontFlowDirection.Z.Value));
          result = result && GeometryComm.compareIsClose(FlowDirection.Y.Value, 0);
				}

      }

      return result;
    }

    /// <summary>
    /// Same checks as IsSupplyOk except that Frontflow compares X or Z with their signs.
    /// FlowDirection (0,0,1) with FrontFlowDirection (0,0,-1) still passes, because both X
    /// components are 0.
    /// </summary>
    [LaunchableMethod("PDU Flow")]
    public virtual bool IsReturnOk(ICommContext context)
    {
      bool result = true;
      if (!FlowDirectionsLocked.Value)
      {
        if (this.Flow == FlowType.Downflow)
        {
          result = GeometryComm.compareIsClose(FlowDirection.X.Value, 0) && GeometryComm.compareIsClose(Math.Abs(FlowDirection.Y.Value), 1) && GeometryComm.compareIsClose(FlowDirection.Z.Value, 0);
        }
				else if (this.Flow == FlowType.Upflow)
				{
					result = GeometryComm.compareIsClose(FlowDirection.X.Value, 0) && GeometryComm.compareIsClose(Math.Abs(FlowDirection.Y.Value), 1) && GeometryComm.compareIsClose(FlowDirection.Z.Value, 0);
				}
				else if (this.Flow == FlowType.Frontflow)
				{
          result = GeometryComm.compareIsClose(FlowDirection.X.Value, FrontFlowDirection.X.Value) || GeometryComm.compareIsClose(FlowDirection.Z.Value, FrontFlowDirection.Z.Value);
          result = result && GeometryComm.compareIsClose(FlowDirection.Y.Value, 0);
				}
			}

      return result;
    }

    /// <summary>
    /// Discards every supply and lays out numSupplies equal supplies in one row along the longer
    /// side of the supply face. A count of zero or less, such as the -1 passed by updateEngine,
    /// gives one supply.
    /// </summary>
    [LaunchableMethod("PDU Supply")]
    public virtual void AutoDistributeSupplies(int numSupplies, ICommContext context)
    {
      this.Supplies.ClearAll();

      if (numSupplies <= 0)
      {
        numSupplies = 1;
      }

      var sizePair = GetAvailableSupplySize(context);

      // With spacing s the row starts at (s, s) with a gap of s between supplies and a margin of s
      // at the far end; across the row each supply runs from s to the edge.
      var spacing = AutodistributeSpacing.Value;
      var spacingPair = new CBPair<double, double>(sizePair.First - spacing, sizePair.Second - spacing);
      double sX = spacing;
      double sZ = spacing;

      //Start at top left.
      var isXMajor = sizePair.First > sizePair.Second;

      // Ties, such as a square face, count as not X-major, so the row runs along the second axis.
      // Face 1.2 by 0.6, spacing 0.05, two supplies: spacingPair (1.15, 0.55) loses 0.1 along X to
      // 1.05, each supply is 0.525 by 0.55, the step is 0.575, and they start at x = 0.05 and
      // 0.625, the second ending at 1.15.
      spacingPair.First = spacingPair.First - (spacing * ((isXMajor) ? numSupplies : 0));
      spacingPair.Second = spacingPair.Second - (spacing * ((isXMajor) ? 0 : numSupplies));

      var increX = (isXMajor) ? spacingPair.First / numSupplies : 0.0;
      var increZ = (isXMajor) ? 0.0 : spacingPair.Second / numSupplies;

      CBPair<double, double> divPair = new CBPair<double, double>(increX + ((isXMajor)? spacing : 0), increZ + ((isXMajor) ? 0 : spacing));

      // On the other axis the increment is zero, so the size falls back to the whole remaining
      // length of that axis.
      var sSizePair = new CBPair<double, double>((increX == 0) ? spacingPair.First : increX, (increZ == 0) ? spacingPair.Second : increZ);

      // A near-zero supply size is only warned about; the supplies are still created.
      if (GeometryComm.compareIsClose(0, sSizePair.First) || GeometryComm.compareIsClose(0, sSizePair.Second))
      {
        context.CurrentApplication.GetMessageLibrary().AddWarning("Failed to get supply available size.", String.Format("Name = {3}, Flow = {0}, Flow_1 = {1}, Flow_2 = {2} ", new object[] { Flow.ToString(), FlowDirection.ToString(), FrontFlowDirection.ToString(), Name }), context);
      }
      for (int i = 0; i < numSupplies; i++)
      {
        SetSupplyPosition(i, sX, sZ, sSizePair.First, sSizePair.Second, context);
        sX += divPair.First;
        sZ += divPair.Second;
        // Each supply's translation is refreshed from its boundary offsets right after it is
        // placed.
        UpdateSupplyTranslation(i, context);
      }
    }

    /// <summary>
    /// Returns the two block sizes spanning the face the supply normal points out of: (Y, Z) for an
    /// X normal, (X, Z) for a Y normal, (X, Y) for a Z normal, and (0, 0) otherwise. Before that it
    /// clears the Quantity of every supply's Normal and of its components.
    /// </summary>
    [LaunchableMethod("PDU Supply")]
    public virtual CBPair<double, double> GetAvailableSupplySize(ICommContext context)
    {
      foreach (ReturnSupply sup in Supplies)
      {
        sup.Normal.Quantity = "";
        sup.Normal.X.Quantity = "";
        sup.Normal.Y.Quantity = "";
        sup.Normal.Z.Quantity = "";
      }

      var sizeAxis = GetSupplyNormal(context);
      double nx = sizeAxis.First;
      double ny = sizeAxis.Second;
      double nz = sizeAxis.Third;

      if (GeometryComm.compareIsClose(Math.Abs(nx), 1))
      {
        return new CBPair<double, double>(this.Size.Y.Value, this.Size.Z.Value);
      }
      else if (GeometryComm.compareIsClose(Math.Abs(ny), 1))
      {
        return new CBPair<double, double>(this.Size.X.Value, this.Size.Z.Value);
      }
      else if (GeometryComm.compareIsClose(Math.Abs(nz), 1))
      {
        return new CBPair<double, double>(this.Size.X.Value, this.Size.Y.Value);
      }

      return new CBPair<double, double>(0, 0);
    }

    /// <summary>
    /// Builds the drawable scene: a box, a plane per axis-aligned return and supply with optional
    /// arrows, a box and arrow per turning vane, and a cylinder per plug fan paired with a supply,
    /// then passes the box to CreateObject. Drawing also changes the model: it creates a default
    /// return and supply when none exist and removes vanes or plug fans whose feature is switched
    /// off.
    /// </summary>
    protected override void updateEngine(IGraphicsEngine engine, ICommContext context)
    {
      // No scene is built while geometry is inactive or being edited.
      if (!IsGeometryActive || IsEditing)
      {
        return;
      }

      // Only the box is shifted by the display offset; child objects are positioned from each
      // opening's or vane's own translation.
      var oVec = getDisplayOffset(context);

      // Sizes shared by return, supply and vane arrows; supply arrows use twice this rod radius.
      var arrowRodSupply = 0.005;
      var arrowTipSupply = 0.026;
      var arrowLengthSupply = 0.35;
      var arrowRatio = 0.55;

      BoxObject oPDU = new BoxObject();
      oPDU.Name = this.Name;
      oPDU.Color = new Color(
          Color.R.Value,
          Color.G.Value,
          Color.B.Value,
          Color.A.Value);

      oPDU.Size.Set(
        Size.X.Value,
        Size.Y.Value,
        Size.Z.Value);

      oPDU.Translation.Set(
        Transform.Translation.X.Value + oVec.First,
        Transform.Translation.Y.Value + oVec.Second,
        Transform.Translation.Z.Value + oVec.Third);

      oPDU.TextFaces = Graphics.Base.AlignFaces.Left | Graphics.Base.AlignFaces.Right;

      // Planes and fan cylinders are pushed 0.001 along the opening normal so they sit just off
      // the box face instead of on it.
      var oSupIO = 0.001;

      // Openings and their arrows are drawn only while CoolSimDoc.isLoadedModel is false.
      if (!CoolSimDoc.isLoadedModel)
      {
        var rets = Returns;
        var tempSups = Supplies;
        //Bring up the size if there are no supplies or returns.
        if (Returns.Count == 0)
        {
          AutoDistributeReturns(-1, context);
        }

        if (Supplies.Count == 0)
        {
          AutoDistributeSupplies(-1, context);
        }

        // Return planes are named " Return" but take the "PDU Supply" colours; the supply loop
        // below takes the "PDU Return" colours. Both copy the block's alpha.
        foreach (ReturnSupply sup in rets)
        {
          var oSup = new PlaneObject();

          // The plane's two sizes come from the in-plane axes of the normal; an opening with no
          // axis-aligned normal is skipped entirely.
          if (GeometryComm.compareIsClose(Math.Abs(sup.Normal.X.Value), 1))
          {
            oSup.SizeX = Convert.ToSingle(sup.Size.Y.Value);
            oSup.SizeZ = Convert.ToSingle(sup.Size.Z.Value);
          }
          else if (GeometryComm.compareIsClose(Math.Abs(sup.Normal.Y.Value), 1))
          {
            oSup.SizeX = Convert.ToSingle(sup.Size.X.Value);
            oSup.SizeZ = Convert.ToSingle(sup.Size.Z.Value);
          }
          else if (GeometryComm.compareIsClose(Math.Abs(sup.Normal.Z.Value), 1))
          {
            oSup.SizeX = Convert.ToSingle(sup.Size.X.Value);
            oSup.SizeZ = Convert.ToSingle(sup.Size.Y.Value);
          }
          else
          {
            continue;
          }

          oSup.Name = oPDU.Name + " Return";

          var supColor = CoolSimColors.Instance["PDU Supply"];
          supColor.A.Value = Color.A.Value;
          oSup.Color.Set(
              supColor.R.Value,
              supColor.G.Value,
              supColor.B.Value,
              supColor.A.Value);

          supColor = CoolSimColors.Instance["PDU Supply Outline"];
          supColor.A.Value = Color.A.Value;
          oSup.LineColor.Set(
              supColor.R.Value,
              supColor.G.Value,
              supColor.B.Value,
              supColor.A.Value);

          oSup.Filled = FillReturns.Value;

          oSup.Normal.Set(
           sup.Normal.X.Value,
           sup.Normal.Y.Value,
           sup.Normal.Z.Value);

          oSup.Translation.Set(
            sup.Transform.Translation.X.Value + oSupIO * sup.Normal.X.Value,
            sup.Transform.Translation.Y.Value + oSupIO * sup.Normal.Y.Value,
            sup.Transform.Translation.Z.Value + oSupIO * sup.Normal.Z.Value);

          oPDU.AddChild(oSup);
          // The length must equal 1 exactly, not within tolerance. The arrow is placed one arrow
          // length out along the normal and pointed along the negated normal, back toward the
          // face.
          if (FanOn.Value || CoilOn.Value)
          {
            if (sup.Normal.Length == 1)
            {
              ArrowObject arrow = new ArrowObject();

              arrow.Name = oPDU.Name + " ReturnArrow";
              arrow.TipRadius = arrowTipSupply;
              arrow.Radius = arrowRodSupply;
              arrow.Length = arrowLengthSupply;
              arrow.TipToTailRatio = arrowRatio;

              supColor = CoolSimColors.Instance["PDU Supply Arrow"];
              supColor.A.Value = Color.A.Value;
              arrow.Color.Set(
                  supColor.R.Value,
                  supColor.G.Value,
                  supColor.B.Value,
                  supColor.A.Value);

              var tVec = new Vec3<double>((0 - sup.Normal.X.Value), (0 - sup.Normal.Y.Value), (0 - sup.Normal.Z.Value));
              arrow.Axis = Util.Vec3ToAxisEnum(tVec);
              arrow.Translation.Set(
                  oSup.Translation.X + (arrow.Length * sup.Normal.X.Value),
                  oSup.Translation.Y + (arrow.Length * sup.Normal.Y.Value),
                  oSup.Translation.Z + (arrow.Length * sup.Normal.Z.Value));

              oPDU.AddChild(arrow);
            }
          }
        }

    // Supply planes follow the same sizing and offset rules as the returns above.
    foreach (ReturnSupply sup in tempSups)
    {
      var oSup = new PlaneObject();

      if (GeometryComm.compareIsClose(Math.Abs(sup.Normal.X.Value), 1))
      {
        oSup.SizeX = Convert.ToSingle(sup.Size.Y.Value);
        oSup.SizeZ = Convert.ToSingle(sup.Size.Z.Value);
      }
      else if (GeometryComm.compareIsClose(Math.Abs(sup.Normal.Y.Value), 1))
      {
        oSup.SizeX = Convert.ToSingle(sup.Size.X.Value);
        oSup.SizeZ = Convert.ToSingle(sup.Size.Z.Value);
      }
      else if (GeometryComm.compareIsClose(Math.Abs(sup.Normal.Z.Value), 1))
      {
        oSup.SizeX = Convert.ToSingle(sup.Size.X.Value);
        oSup.SizeZ = Convert.ToSingle(sup.Size.Y.Value);
      }
      else
      {
        continue;
      }

      oSup.Name = oPDU.Name + " Supply";

      var retColor = CoolSimColors.Instance["PDU Return"];
      retColor.A.Value = Color.A.Value;
      oSup.Color.Set(
          retColor.R.Value,
          retColor.G.Value,
          retColor.B.Value,
          retColor.A.Value);

      retColor = CoolSimColors.Instance["PDU Return Outline"];
      retColor.A.Value = Color.A.Value;
      oSup.LineColor.Set(
          retColor.R.Value,
          retColor.G.Value,
          retColor.B.Value,
          retColor.A.Value);

      oSup.Filled = FillSupplies.Value;

      oSup.Normal.Set(
       sup.Normal.X.Value,
       sup.Normal.Y.Value,
       sup.Normal.Z.Value);

      oSup.Translation.Set(
        sup.Transform.Translation.X.Value + oSupIO * sup.Normal.X.Value,
        sup.Transform.Translation.Y.Value + oSupIO * sup.Normal.Y.Value,
        sup.Transform.Translation.Z.Value + oSupIO * sup.Normal.Z.Value);

      oPDU.AddChild(oSup);
      // Supply arrows are drawn only without plug fans; they point along the normal from the
      // plane's centre.
      if (!UsePlugFan)
      {
      if (FanOn.Value || CoilOn.Value)
      {
        if (sup.Normal.Length == 1)
        {
          ArrowObject arrow = new ArrowObject();

          arrow.Name = oPDU.Name + " SupplyArrow";
          arrow.TipRadius = arrowTipSupply;
          arrow.Radius = arrowRodSupply * 2;
          arrow.Length = arrowLengthSupply;
          arrow.TipToTailRatio = arrowRatio;

          // With the coil on the arrow takes the "PDU Return Arrow" colour, otherwise "PDU Supply
          // Arrow".
          if (!CoilOn.Value)
          {
            retColor = CoolSimColors.Instance["PDU Supply Arrow"];
          }
          else
          {
            retColor = CoolSimColors.Instance["PDU Return Arrow"];
          }
          retColor.A.Value = Color.A.Value;
          arrow.Color.Set(
              retColor.R.Value,
              retColor.G.Value,
              retColor.B.Value,
              retColor.A.Value);

          var tVec = new Vec3<double>((sup.Normal.X.Value), (sup.Normal.Y.Value), (sup.Normal.Z.Value));
          arrow.Axis = Util.Vec3ToAxisEnum(tVec);
          arrow.Translation.Set(
              oSup.Translation.X,
              oSup.Translation.Y,
              oSup.Translation.Z);

          oPDU.AddChild(arrow);
        }
      }
      }
    }
      }

      if (this.UseTurningVane)
      {
				foreach (TurningVane vane in TurningVanes)
				{
					BoxObject vaneObj = new BoxObject();
					vaneObj.Name = oPDU.Name + " Turning Vane";

          vane.Color.A.Value = Color.A.Value;
					vaneObj.Color.Set(
						vane.Color.R.Value,
						vane.Color.G.Value,
						vane.Color.B.Value,
						vane.Color.A.Value);

					vaneObj.Size.Set(
						vane.Size.X.Value,
						vane.Size.Y.Value,
						vane.Size.Z.Value);

					vaneObj.Translation.Set(
						vane.Transform.Translation.X.Value,
						vane.Transform.Translation.Y.Value,
						vane.Transform.Translation.Z.Value);

					// Each direction hides at most one face, from the first component within
					// tolerance of plus or minus one: InDirection X+1 hides Left, X-1 Right, Y+1
					// Top, Y-1 Bottom, Z+1 Back, Z-1 Front; OutDirection hides the opposite face
					// for each of those.
					AlignFaces hiddenFaces = 0;
					if (GeometryComm.compareIsClose(vane.InDirection.X.Value, 1))
					{
						hiddenFaces = hiddenFaces | AlignFaces.Left;
					}
					else if (GeometryComm.compareIsClose(vane.InDirection.X.Value, -1))
					{
						hiddenFaces = hiddenFaces | AlignFaces.Right;
					}
					else if (GeometryComm.compareIsClose(vane.InDirection.Y.Value, 1))
					{
						hiddenFaces = hiddenFaces | AlignFaces.Top;
					}
					else if (GeometryComm.compareIsClose(vane.InDirection.Y.Value, -1))
					{
						hiddenFaces = hiddenFaces | AlignFaces.Bottom;
					}
					else if (GeometryComm.compareIsClose(vane.InDirection.Z.Value, 1))
					{
						hiddenFaces = hiddenFaces | AlignFaces.Back;
					}
					else if (GeometryComm.compareIsClose(vane.InDirection.Z.Value, -1))
					{
						hiddenFaces = hiddenFaces | AlignFaces.Front;
					}

					if (GeometryComm.compareIsClose(vane.OutDirection.X.Value, 1))
					{
						hiddenFaces = hiddenFaces | AlignFaces.Right;
					}
					else if (GeometryComm.compareIsClose(vane.OutDirection.X.Value, -1))
					{
						hiddenFaces = hiddenFaces | AlignFaces.Left;
					}
					else if (GeometryComm.compareIsClose(vane.OutDirection.Y.Value, 1))
					{
						hiddenFaces = hiddenFaces | AlignFaces.Bottom;
					}
					else if (GeometryComm.compareIsClose(vane.OutDirection.Y.Value, -1))
					{
						hiddenFaces = hiddenFaces | AlignFaces.Top;
					}
					else if (GeometryComm.compareIsClose(vane.OutDirection.Z.Value, 1))
					{
						hiddenFaces = hiddenFaces | AlignFaces.Front;
					}
					else if (GeometryComm.compareIsClose(vane.OutDirection.Z.Value, -1))
					{
						hiddenFaces = hiddenFaces | AlignFaces.Back;
					}

					vaneObj.HiddenFaces = hiddenFaces;

					oPDU.AddChild(vaneObj);

					ArrowObject vaneArrow = new ArrowObject();

					vaneArrow.Name = oPDU.Name + " VaneArrow";
					vaneArrow.TipRadius = arrowTipSupply;
					vaneArrow.Radius = arrowRodSupply;
					vaneArrow.Length = arrowLengthSupply;
					vaneArrow.TipToTailRatio = arrowRatio;

					var arrCol = CoolSimColors.Instance["CRAC Turning Vane Arrow"];
					arrCol.A.Value = Color.A.Value;
					vaneArrow.Color.Set(
							arrCol.R.Value,
							arrCol.G.Value,
							arrCol.B.Value,
							arrCol.A.Value);

					// The arrow sits half the vane's size out along OutDirection from its centre:
					// a vane 0.4 wide in X with OutDirection (1,0,0) gets its arrow 0.2 past its
					// centre in X.
					var tVec = new Vec3<double>(vane.OutDirection.X.Value, vane.OutDirection.Y.Value, vane.OutDirection.Z.Value);
					vaneArrow.Axis = Util.Vec3ToAxisEnum(tVec);
					vaneArrow.Translation.Set(
							vane.Transform.Translation.X.Value + (0.5 * vane.Size.X.Value * vane.OutDirection.X.Value),
							vane.Transform.Translation.Y.Value + (0.5 * vane.Size.Y.Value * vane.OutDirection.Y.Value),
							vane.Transform.Translation.Z.Value + (0.5 * vane.Size.Z.Value * vane.OutDirection.Z.Value));

					oPDU.AddChild(vaneArrow);
        }
      }
			else
			{
				//Should not be needed.
				if (this.TurningVanes.Count > 0)
				{
					// With vanes switched off, at most one vane is removed per drawing pass.
					this.TurningVanes[0].RemoveFromParent();
				}
			}

      if (this.UsePlugFan)
      {
        // Fan k is drawn on supply k; fans beyond the last supply are not drawn.
        int supInd = 0;
        foreach (PlugFan p in PlugFans)
        {
          //We have fans and supplies.
          //Theoretically, there should be one supply per fan.
          if (supInd >= Supplies.Count)
          {
            break;
          }

          CylinderObject pObj = new CylinderObject();
          pObj.Name = oPDU.Name + " Plug Fan" + (supInd + 1).ToString();
          Color.A.Value = Color.A.Value;
          pObj.Color.Set(
              Color.R.Value,
              Color.G.Value,
              Color.B.Value,
              Color.A.Value);

          pObj.Radius = p.CylinderRadius.Value;
          pObj.Length = p.CylinderHeight.Value;

          var s = (ReturnSupply)Supplies[supInd];
          // The cylinder starts at the supply's offset centre and is lowered by half its height in
          // Y whatever the supply's normal is.
          pObj.Translation.Set(
            s.Transform.Translation.X.Value + oSupIO * s.Normal.X.Value,
            s.Transform.Translation.Y.Value + oSupIO * s.Normal.Y.Value - (p.CylinderHeight.Value * 0.5),
            s.Transform.Translation.Z.Value + oSupIO * s.Normal.Z.Value);
          pObj.Scale.Set(
            p.Transform.Scale.X.Value,
            p.Transform.Scale.Y.Value,
            p.Transform.Scale.Z.Value);

          pObj.Axis = GeometryComm.GetGraphicsAxisDirection(p.CylinderAxis);
          pObj.TextFaces = Graphics.Base.AlignFaces.Left | Graphics.Base.AlignFaces.Right;
          oPDU.AddChild(pObj);

          supInd++;
        }
      }
      else
      {
        //Should not be needed.
        if (this.PlugFans.Count > 0)
        {
          // Every plug fan is removed while the feature is switched off.
          foreach (PlugFan fan in PlugFans)
          {
            fan.RemoveFromParent();
          }
        }
      }
      this.CreateObject(oPDU, false);
    }

    protected override string getBaseName()
    {
      return "HDU";
    }

    /// <summary>
    /// Mixes property names (MakerName, ModelName) with constructor keys (Flow Rate, Heat Load),
    /// each spelled as in its source.
    /// </summary>
    protected override List<string> getListableFields()
    {
      var result = new List<string>();

      result.Add("GUID");
      result.Add("MakerName");
      result.Add("ModelName");
      result.Add("Flow Rate");
      result.Add("Heat Load");

      return result;
    }

    /// <summary>
    /// Grows or trims Returns to numReturns while keeping the survivors' layouts: new entries come
    /// from AddDefaultObject without the normal setup SetReturnPosition performs, and trimming
    /// removes from the end.
    /// </summary>
    [LaunchableMethod("PDU Return")]
    public virtual void AutoUpdateReturns(int numReturns, ICommContext context)
    {
      if (numReturns > Returns.Count)
      {
        while (numReturns > Returns.Count)
        {
          this.Returns.AddDefaultObject(context);
        }
      }
      else if (numReturns < Returns.Count)
      {
        while (numReturns < Returns.Count)
        {
          Returns.Remove(Returns[Returns.Count - 1]);
        }
      }
    }

    /// <summary>
    /// Supply counterpart of AutoUpdateReturns: trims from the end or appends defaults from
    /// AddDefaultObject, leaving kept supplies untouched.
    /// </summary>
    [LaunchableMethod("PDU Return")]
    public virtual void AutoUpdateSupplies(int numSupplies, ICommContext context)
    {
      if (numSupplies < Supplies.Count)
      {
        while (numSupplies < Supplies.Count)
        {
          Supplies.Remove(Supplies[Supplies.Count - 1]);
        }
      }
      else if (numSupplies > Supplies.Count)
      {
        while (numSupplies > Supplies.Count)
        {
          this.Supplies.AddDefaultObject(context);
        }
      }
    }

    /// <summary>
    /// Same face-size lookup as GetAvailableSupplySize, driven by GetReturnNormal; since that is
    /// the negated supply normal here, both give the same pair. Clears the Quantity of each
    /// return's Normal and its components first.
    /// </summary>
    [LaunchableMethod("PDU Return")]
    public virtual CBPair<double, double> GetAvailableReturnSize(ICommContext context)
    {
      foreach (ReturnSupply ret in Returns)
      {
        ret.Normal.Quantity = "";
        ret.Normal.X.Quantity = "";
        ret.Normal.Y.Quantity = "";
        ret.Normal.Z.Quantity = "";
      }

      TripletComm sizeAxis = null;

      sizeAxis = new TripletComm();
      var normal = GetReturnNormal(context);
      sizeAxis.X.Value = normal.First;
      sizeAxis.Y.Value = normal.Second;
      sizeAxis.Z.Value = normal.Third;


      if (GeometryComm.compareIsClose(Math.Abs(sizeAxis.X.Value), 1))
      {
        return new CBPair<double, double>(this.Size.Y.Value, this.Size.Z.Value);
      }
      else if (GeometryComm.compareIsClose(Math.Abs(sizeAxis.Y.Value), 1))
      {
        return new CBPair<double, double>(this.Size.X.Value, this.Size.Z.Value);
      }
      else if (GeometryComm.compareIsClose(Math.Abs(sizeAxis.Z.Value), 1))
      {
        return new CBPair<double, double>(this.Size.X.Value, this.Size.Y.Value);
      }

      return new CBPair<double, double>(0, 0);
    }

    /// <summary>
    /// Same row layout as AutoDistributeSupplies, on the return face, but with no warning when the
    /// computed size is near zero.
    /// </summary>
    [LaunchableMethod("PDU Return")]
    public virtual void AutoDistributeReturns(int numReturns, ICommContext context)
    {
      this.Returns.ClearAll();

      if (numReturns <= 0)
      {
        numReturns = 1;
      }

      var sizePair = GetAvailableReturnSize(context);

      var spacing = AutodistributeSpacing.Value;
      var spacingPair = new CBPair<double, double>(sizePair.First - spacing, sizePair.Second - spacing);
      double sX = spacing;
      double sZ = spacing;

      var isXMajor = sizePair.First > sizePair.Second;

      spacingPair.First = spacingPair.First - (spacing * ((isXMajor) ? numReturns : 0));
      spacingPair.Second = spacingPair.Second - (spacing * ((isXMajor) ? 0 : numReturns));

      var increX = (isXMajor) ? spacingPair.First / numReturns : 0.0;
      var increZ = (isXMajor) ? 0.0 : spacingPair.Second / numReturns;

      CBPair<double, double> divPair = new CBPair<double, double>(increX + ((isXMajor) ? spacing : 0), increZ + ((isXMajor) ? 0 : spacing));

      var sSizePair = new CBPair<double, double>((increX == 0) ? spacingPair.First : increX, (increZ == 0) ? spacingPair.Second : increZ);

      for (int i = 0; i < numReturns; i++)
      {
        SetReturnPosition(i, sX, sZ, sSizePair.First, sSizePair.Second, context);
        sX += divPair.First;
        sZ += divPair.Second;
        UpdateReturnTranslation(i, context);
      }
    }

    /// <summary>
    /// Field names offered for filtering this type.
    /// </summary>
    protected override List<string> getFilterFields()
    {
      List<string> outeritems = new List<string>();
      outeritems.Add("Type");
      outeritems.Add("MakerName");
      outeritems.Add("Flow Rate");
      return outeritems;
    }

    protected override List<string> getWhereByFields()
    {
      var items = new List<string>();
      items.Add("Type");
      items.Add("MakerName");
      return items;
    }

    /// <summary>
    /// Appends to the base class's list rather than replacing it.
    /// </summary>
    protected override List<string> getWhereByColumnFields()
    {
      List<string> outeritems = base.getWhereByColumnFields();
      outeritems.Add("MakerName");
      outeritems.Add("ModelName");
      outeritems.Add("Size.X");
      outeritems.Add("Size.Z");
      outeritems.Add("Flow Rate");
      outeritems.Add("Heat Load");
      return outeritems;
    }

    /// <summary>
    /// Recomputes one supply's translation from its boundary offsets; callers place the supply
    /// first so the index exists.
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
    /// Supply counterpart of GetReturnPosition: same [offset, offset, size, size] layout from the
    /// supply normal, except that a failure while reading is swallowed without logging and gives an
    /// empty list.
    /// </summary>
    [LaunchableMethod("PDU Supply")]
    public virtual List<double> GetSupplyPosition(int supply, ICommContext context)
    {
      List<double> result = new List<double>();
      if (supply < Supplies.Count)
      {
        ReturnSupply sup = (ReturnSupply)Supplies[supply];
        //If UpdateTranslationFromBoundaryOffsets is called and a PDU has supply size but not boundary offsets,
        //this will throw an exception. Just check that it has size (which is only set 
        //via reference in supplies via code). If has size, then it has boundary offsets.
        if (sup.HasSize(context))
        {
          var sNormal = GetSupplyNormal(context);
          try
          {
            double sXo = sup.BoundaryOffset.X.Value;
            double sYo = sup.BoundaryOffset.Y.Value;
            double sZo = sup.BoundaryOffset.Z.Value;

            double sX = sup.Size.X.Value;
            double sY = sup.Size.Y.Value;
            double sZ = sup.Size.Z.Value;

            double nX = sNormal.First;
            double nY = sNormal.Second;
            double nZ = sNormal.Third;

            bool xAxis = NumericUtilities.CompareIsClose(Math.Abs(nX), 1);
            bool yAxis = NumericUtilities.CompareIsClose(Math.Abs(nY), 1);
            bool zAxis = NumericUtilities.CompareIsClose(Math.Abs(nZ), 1);

            if (xAxis)
            {
              result.Add(sYo);
              result.Add(sZo);
              result.Add(sY);
              result.Add(sZ);
            }
            else if (yAxis)
            {
              result.Add(sXo);
              result.Add(sZo);
              result.Add(sX);
              result.Add(sZ);
            }
            else if (zAxis)
            {
              result.Add(sXo);
              result.Add(sYo);
              result.Add(sX);
              result.Add(sY);
            }
          }
          catch (Exception)
          {
          }
        }
      }
      return result;
    }

    /// <summary>
    /// Clamps each plug fan to fit its supply and the room: height to at most the block base's Y
    /// plus the room's supply plenum height, diameter to between 20% and 60% of the paired supply's
    /// shorter side. Nothing changes when there are no fans or no room is found.
    /// </summary>
    public void ValidatePlugFans(ICommContext context)
    {
      if (PlugFans.Count <= 0)
      {
        return;
      }

      var room = GetNextCommParentByType("CoolSimDoc");
      Room r = null;
      if (room is CoolSimDoc)
      {
        r = ((CoolSimDoc)room).GetRoom();
      }
      else
      {
        if (!String.IsNullOrEmpty(GeometryParent))
        {
          var geometry = SearchManager.Instance.GetGuidById<IGeometryComm>(GeometryParent, context);
          if (geometry != null && geometry is Room)
          {
            r = (Room)geometry;
          }
        }
      }

      if (r == null)
      {
        return;
      }

      // The block base's Y plus the plenum height: base at 0.3 with plenum 0.6 caps fan height at
      // 0.9.
      var fanHeight = Transform.Translation.Y.Value - Size.Y.Value * 0.5 + r.SupplyPlenumHeight.Value;

      int ctr = 0;
      foreach( PlugFan fan in PlugFans)
      {
        if (fan.CylinderHeight.Value > fanHeight)
        {
          fan.CylinderHeight.Value = fanHeight;
        }

        // ctr advances before the size check, so a supply without a position skips its own fan
        // without shifting the pairing of later fans; that fan still had its height clamped above.
        var dim = GetSupplyPosition(ctr, context);
        ctr++;
        if (dim.Count < 4)
        {
          continue;
        }

        // Supply 0.6 by 0.4: shorter side 0.4, limits 0.08 and 0.24, so a fan of radius 0.15
        // (diameter 0.3) is cut to radius 0.12.
        var shorterSide = Math.Min(dim[2],dim[3]);
        var maxDiameter = shorterSide * 60.0 / 100.0;
        var minDiameter = shorterSide * 20.0 / 100.0;
        var diameter = fan.CylinderRadius.Value * 2;

        if (diameter >= maxDiameter)
        {
          diameter = maxDiameter;
        }
        else if (diameter <= minDiameter)
        {
          diameter = minDiameter;
        }
        fan.CylinderRadius.Value = diameter / 2;
      }

    }

    /// <summary>
    /// Replaces all plug fans with NumberOfIO new ones pointing down (NegativeY) with the given
    /// diameter and height, then clamps them through ValidatePlugFans. When there are no supplies
    /// it only creates one 0.25 by 0.25 supply at the face corner and adds no fans in that call.
    /// </summary>
    public void UpdatePlugFans(DoubleComm fanDiameter, DoubleComm fanHeight, ICommContext context)
    {
      this.PlugFans.ClearAll();

			if (Supplies.Count == 0)
			{
				SetSupplyPosition(0, 0.0, 0.0, 0.25, 0.25, context);
				UpdateSupplyTranslation(0, context);
			}
			else
			{
				for (int i = 0; i < NumberOfIO.Value; i++)
				{
					PlugFan fan = new PlugFan();
					PlugFans.Add(fan);
					fan.CylinderRadius.Value = fanDiameter.Value / 2.0;
					fan.CylinderHeight.Value = fanHeight.Value;
					fan.CylinderAxis = AxisDirection.NegativeY;
				}
			}

      ValidatePlugFans(context);
    }

    [LaunchableMethod("PDU Supply")]
    public virtual void SetSupplyPosition(int supply, double x, double z, double sx, double sz, ICommContext context)
    {
      SetSupplyPosition(supply, x, z, sx, sz, 0.0,  context);
    }

    [LaunchableMethod("PDU Supply")]
    public virtual void SetSupplyPosition(int supply, double x, double z, double sx, double sz, double angle, ICommContext context)
    {
      SetSupplyPosition(supply, x, "", z, "", sx, "", sz, "", angle, context);
    }

		//Assume meters.
		//angle is not used, kept in for backwards compatibility.
		//Updates the planes relative looks because they hold the information for collision management.
    [LaunchableMethod("PDU Supply")]
    public virtual void SetSupplyPosition(int supply, double x, string ux, double z, string uz,
      double sx, string usx, double sz, string usz, double angle, ICommContext context)
    {
      // Supply counterpart of the long SetReturnPosition: the normal is read once, missing
      // supplies are appended, the target's size and offsets are set on its face plane, and its
      // translation relative to the block's centre is derived. For a Z normal the translation
      // formula also depends on Flow.
      var supNormal = GetSupplyNormal(context);

			//If the particular supply has not been initialized, make a new one.
			while (Supplies.Count <= supply)
			{
				Supplies.AddDefaultObject(context);
        // New supplies receive the normal straight away; the target's normal is set again below,
        // which also re-aligns an existing supply with the current flow settings.
        var newSup = (ReturnSupply)Supplies[Supplies.Count - 1];
        newSup.Normal.X.Value = supNormal.First;
        newSup.Normal.Y.Value = supNormal.Second;
        newSup.Normal.Z.Value = supNormal.Third;
			}

      var sup = (ReturnSupply)Supplies[supply];
      // Overwritten on each call, so the Description shows the last requested layout.
      sup.Description = String.Format("SetSupPos: x={0}, z={1}, sx={2}, sz={3}", x, z, sx, sz);

      double sX = this.Size.X.Value;
      double sY = this.Size.Y.Value;
      double sZ = this.Size.Z.Value;

      //These should already be normalized, so check against 1.
      double nX = supNormal.First;
      double nY = supNormal.Second;
      double nZ = supNormal.Third;

      bool xAxis = NumericUtilities.CompareIsClose(Math.Abs(nX), 1);
      bool yAxis = NumericUtilities.CompareIsClose(Math.Abs(nY), 1);
      bool zAxis = NumericUtilities.CompareIsClose(Math.Abs(nZ), 1);

      bool xNeg = NumericUtilities.CompareIsClose(nX, -1);
      bool yNeg = NumericUtilities.CompareIsClose(nY, -1);
      bool zNeg = NumericUtilities.CompareIsClose(nZ, -1);

      sup.Normal.X.Value = nX;
      sup.Normal.Y.Value = nY;
      sup.Normal.Z.Value = nZ;

			if (xAxis)
      {
        sup.Size.X.Value = 0;
        sup.Size.Y.Value = sx;
        if (!String.IsNullOrEmpty(usx)) { sup.Size.Y.PreferredUnits = usx; }
        sup.Size.Z.Value = sz;
        if (!String.IsNullOrEmpty(usz)) { sup.Size.Z.PreferredUnits = usz; }

        sup.BoundaryOffset.X.Value = 0;
        sup.BoundaryOffset.Y.Value = x;
        if (!String.IsNullOrEmpty(ux)) { sup.BoundaryOffset.Y.PreferredUnits = ux; }
        sup.BoundaryOffset.Z.Value = z;
        if (!String.IsNullOrEmpty(uz)) { sup.BoundaryOffset.Z.PreferredUnits = uz; }

        // X sits on the face, at -sX/2 when the normal points to -X; block Y size 2.0, sx 0.4 and
        // x 0.2 put the Y centre at -1.0 + 0.2 + 0.2 = -0.6.
        sup.Transform.Translation.X.Value = xNeg ? (0 - sX) * 0.5 : sX * 0.5;
        sup.Transform.Translation.Y.Value = (0 - sY) * 0.5 + sx * 0.5 + x;
        sup.Transform.Translation.Z.Value = (0 - sZ) * 0.5 + sz * 0.5 + z;
      }
      else if (yAxis)
      {
        sup.Size.X.Value = sx;
        if (!String.IsNullOrEmpty(usx)) { sup.Size.X.PreferredUnits = usx; }
        sup.Size.Y.Value = 0;
        sup.Size.Z.Value = sz;
        if (!String.IsNullOrEmpty(usz)) { sup.Size.Z.PreferredUnits = usz; }

        sup.BoundaryOffset.X.Value = x;
        if (!String.IsNullOrEmpty(ux)) { sup.BoundaryOffset.X.PreferredUnits = ux; }
        sup.BoundaryOffset.Y.Value = 0;
        sup.BoundaryOffset.Z.Value = z;
        if (!String.IsNullOrEmpty(uz)) { sup.BoundaryOffset.Z.PreferredUnits = uz; }

        // The same centre formula as the other branches, written in another order: block X size
        // 1.0, sx 0.4, x 0.2 give -0.1.
        sup.Transform.Translation.X.Value = x - sX * 0.5 + sx * 0.5;
        sup.Transform.Translation.Y.Value = yNeg ? (0 - sY) * 0.5 : sY * 0.5;
        sup.Transform.Translation.Z.Value = (0 - sZ) * 0.5 + sz * 0.5 + z;
      }
      else if (zAxis)
      {
        sup.Size.X.Value = sx;
        if (!String.IsNullOrEmpty(usx)) { sup.Size.X.PreferredUnits = usx; }
        sup.Size.Y.Value = sz;
        if (!String.IsNullOrEmpty(usz)) { sup.Size.Y.PreferredUnits = usz; }
        sup.Size.Z.Value = 0;

        sup.BoundaryOffset.X.Value = x;
        if (!String.IsNullOrEmpty(ux)) { sup.BoundaryOffset.X.PreferredUnits = ux; }
        sup.BoundaryOffset.Y.Value = z;
        if (!String.IsNullOrEmpty(uz)) { sup.BoundaryOffset.Y.PreferredUnits = uz; }
        sup.BoundaryOffset.Z.Value = 0;

        // Under Upflow, z moves both the Y centre and the Z centre: with block Z size 1.0 and z
        // 0.1, a +Z supply sits at Z = 0.6 and a -Z supply at -0.6.
        if (this.Flow == FlowType.Upflow)
        {
          sup.Transform.Translation.X.Value = (0 - sX) * 0.5 + sx * 0.5 + x;
          sup.Transform.Translation.Y.Value = (0 - sY) * 0.5 + sz * 0.5 + z;
          sup.Transform.Translation.Z.Value = zNeg ? (0 - sZ) * 0.5 - z : sZ * 0.5 + z;
        }
        else if (this.Flow == FlowType.Frontflow)
        {
          // Frontflow uses the plain formula on both in-plane axes; only Z depends on the sign.
          sup.Transform.Translation.X.Value = zNeg ? (0 - sX) * 0.5 + sx * 0.5 + x : (0 - sX) * 0.5 + sx * 0.5 + x;
          sup.Transform.Translation.Y.Value = zNeg ? (0 - sY) * 0.5 + sz * 0.5 + z : (0 - sY) * 0.5 + sz * 0.5 + z;
          sup.Transform.Translation.Z.Value = zNeg ? (0 - sZ) * 0.5 : sZ * 0.5;
        }
        else //Down flow
        {
          // Under Downflow the offsets are subtracted: block X size 1.0, sx 0.4 and x 0.2 give
          // -0.5 + 0.2 - 0.2 = -0.5, where Frontflow gives -0.1.
          sup.Transform.Translation.X.Value = (0 - sX) * 0.5 + sx * 0.5 - x;
          sup.Transform.Translation.Y.Value = (0 - sY) * 0.5 + sz * 0.5 - z;
          sup.Transform.Translation.Z.Value = zNeg ? (0 - sZ) * 0.5 : sZ * 0.5;
        }
      }
      else
      {
        // Normal and Description have already been written at this point; size, offsets and
        // translation keep their earlier values.
        context.CurrentApplication.GetMessageLibrary().AddError("Invalid normal for PDU Supply", String.Format("Name = {3}, Flow = {0}, Flow_1 = {1}, Flow_2 = {2} ", new object[] { Flow.ToString(), FlowDirection.ToString(), FrontFlowDirection.ToString(), Name }), context);
      }
    }

    public void RefreshPDUValues(Room room)
    {
      // Solves the sensible heat balance, heat load = density × specific heat × DeltaT × flow
      // rate, for the flow rate: density 1.2, specific heat 1005 and DeltaT 11.06 give a divisor
      // of 13338.36, so a 10000 heat load yields about 0.75.
      double hd = room.Density.Value * CoolSimConstants.Instance.SpecificHeatConstanat.Value * DeltaT.Value;
      // A zero divisor makes the double division give infinity, or NaN when the heat load is also
      // zero.
      FlowRate.Value = HeatLoad.Value / hd;
    }
  }
}

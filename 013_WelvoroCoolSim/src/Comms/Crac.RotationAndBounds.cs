/*
 * Rotates a CRAC model in the horizontal X–Z plane while keeping its dependent data consistent,
 * computes its axis-aligned bounds, and resets or checks its supply and return flow directions.
 * RotateCrac turns a rotate direction into an angle and passes it to rotateObject. rotateObject
 * captures the bounds, the available opening sizes and every supply and return position before it
 * changes Size, then rewrites the flow directions, the opening positions and the turning-vane
 * directions. The reset methods pick directions from Flow and from which of the X and Z sizes is
 * larger. The two check methods compare FlowDirection and FrontFlowDirection against Flow unless
 * FlowDirectionsLocked is set.
 */
using System.Collections.Generic;
using System.Linq;

using Welvoro.Comm;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Graphics.Geometry;

using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Comms
{
	/// <summary>
	/// A computer room air conditioner
	/// </summary>
	public partial class Crac : GeometryBrickComm
	{
		/// <summary>
		/// Every LaunchableMethod attribute here uses this tag; the repair and flow-check methods
		/// append " Repair" or " Flow" to it.
		/// </summary>
		private const string CracMetatype = "CRAC";

        /// <summary>
        /// Rotates this model and all children objects 90, 180, or 270 degrees around the specified
        /// direction
        /// </summary>
        /// <param name="dir">Direction of rotation (clockwise or counterclockwise)</param>
		/// <param name="context">The context</param>
		[LaunchableMethod(CracMetatype)]
        public virtual void RotateCrac(RotateDirection dir, ICommContext context)
        {
            // The axis is always the unit Y vector, so every rotation from here stays in the X–Z
            // plane.
            var direction = new CBTriple<double>{ First=0,Second=1,Third=0};
            // Clockwise maps to 90 and Counterclockwise to 270; any other RotateDirection value
            // falls through to 180.
            double rotation = dir == RotateDirection.Clockwise ? 90 :
                dir == RotateDirection.Counterclockwise ? 270 : 180;
            rotateObject(direction, rotation, context);
        }

		/// <summary>
		/// Rotates this model and all children objects 90, 180, or 270 degrees around the y-axis
		/// </summary>
		/// <param name="rotVec">Normal of rotation</param>
		/// <param name="angle">Angle to rotate</param>
		/// <param name="context">The context</param>
		protected override void rotateObject(CBTriple<double> rotVec, double angle, ICommContext context)
		{
			var roter = angle == 90 || angle == 180 || angle == 270 || rotVec.First == 0 || rotVec.Second == 1 || rotVec.Third == 0;

			if (!roter)
			{
				return;
			}

			// Both available sizes are read before Size is rewritten below, so the mirroring
			// formulas use the pre-rotation extents.
			CBPair<double, double> availReturnSize = GetAvailableReturnSize(context);
			CBPair<double, double> availSupplySize = GetAvailableSupplySize(context);

			// Positions are snapshotted for every index first; the later loops index these lists
			// by the same i, so they must match Supplies.Count and Returns.Count.
			var supplyPositions = new List<List<double>>();
			for (int i = 0; i < Supplies.Count; ++i)
			{
				supplyPositions.Add(GetSupplyPosition(i, context));
			}

			var returnPositions = new List<List<double>>();
			for (int i = 0; i < Returns.Count; ++i)
			{
				returnPositions.Add(GetReturnPosition(i, context));
			}

			//Get current bounds
			CBTuple<DoubleTriple> bounds = GetBounds(context);

			// The centre is the midpoint of the X–Z footprint; bounds X 0..4 and Z 0..2 give
			// offset (2, 1) and centre (2, 1).
			var centerOffset = new CBPair<double, double>((bounds.Second.X - bounds.First.X) * 0.5, (bounds.Second.Z - bounds.First.Z) * 0.5);
			var center = new CBPair<double, double>(bounds.First.X + centerOffset.First, bounds.First.Z + centerOffset.Second);

			//Rotate corners of bounding box about the center of the box
			var boundPoints = new List<CBPair<double, double>>();
			// The four corners are rotated in order around the footprint centre, with Y ignored,
			// so only the horizontal extent can change.
			boundPoints.Add(NumericUtilities.RotatePair(center, new CBPair<double, double>(bounds.First.X, bounds.First.Z), angle));
			boundPoints.Add(NumericUtilities.RotatePair(center, new CBPair<double, double>(bounds.Second.X, bounds.First.Z), angle));
			boundPoints.Add(NumericUtilities.RotatePair(center, new CBPair<double, double>(bounds.Second.X, bounds.Second.Z), angle));
			boundPoints.Add(NumericUtilities.RotatePair(center, new CBPair<double, double>(bounds.First.X, bounds.Second.Z), angle));

			//set new min/ max bounds
			var minBound = new CBPair<double, double>(boundPoints[0].First, boundPoints[0].Second);
			// Min and max both start from the first rotated corner and widen over all four. If the
			// 4 by 2 box rotates to X 1..3 and Z -1..3, the new size becomes X 2 and Z 4.
			var maxBound = new CBPair<double, double>(boundPoints[0].First, boundPoints[0].Second);
			foreach (var pt in boundPoints)
			{
				minBound = new CBPair<double, double>(System.Math.Min(minBound.First, pt.First), System.Math.Min(minBound.Second, pt.Second));
				maxBound = new CBPair<double, double>(System.Math.Max(maxBound.First, pt.First), System.Math.Max(maxBound.Second, pt.Second));
			}

			//rotate Front Flow Direction
			var ffd = new CBPair<double, double>(FrontFlowDirection.X.Value, FrontFlowDirection.Z.Value);
			// FrontFlowDirection is rotated about the origin rather than the box centre because it
			// is a direction, not a point.
			var newFfd = NumericUtilities.RotatePair(new CBPair<double, double>(0, 0), ffd, angle);
			FrontFlowDirection.X.Value = newFfd.First;
			FrontFlowDirection.Y.Value = this.FrontFlowDirection.Y.Value;
			FrontFlowDirection.Z.Value = newFfd.Second;

			//Set new size
			this.Size.X.Value = maxBound.First - minBound.First;
			// Size is changed only after the corners were taken from GetBounds, which reads Size;
			// the Y size is left as it was.
			this.Size.Z.Value = maxBound.Second - minBound.Second;
            
            // For front flow, the supply direction copies the rotated front direction, and each
            // opening is re-placed according to its normal relative to that new direction.
            if (this.Flow == FlowType.Frontflow)
            {
                FlowDirection.X.Value = newFfd.First;
                FlowDirection.Y.Value = this.FrontFlowDirection.Y.Value;
                FlowDirection.Z.Value = newFfd.Second;

                // FlowDirection has already been updated above, so these tests compare each supply
                // normal with the post-rotation flow direction.
                for (int i = 0; i < Supplies.Count; ++i)
                {
                    var pos = supplyPositions[i];
                    // The cast throws InvalidCastException if an element is not a ReturnSupply.
                    var supply = (ReturnSupply)Supplies[i];

                    // This is true when the normal points along +X or -X while the flow runs along
                    // the opposite sign of Z, or when the normal points along ±Z while the flow
                    // runs along ∓X.
                    bool rotateXWise = GeometryComm.compareIsClose(supply.Normal.X.Value, 1) && GeometryComm.compareIsClose(FlowDirection.Z.Value, -1);
                    rotateXWise = rotateXWise || (GeometryComm.compareIsClose(supply.Normal.Z.Value, 1) && GeometryComm.compareIsClose(FlowDirection.X.Value, -1));
                    rotateXWise = rotateXWise || (GeometryComm.compareIsClose(supply.Normal.X.Value, -1) && GeometryComm.compareIsClose(FlowDirection.Z.Value, 1));
                    rotateXWise = rotateXWise || (GeometryComm.compareIsClose(supply.Normal.Z.Value, -1) && GeometryComm.compareIsClose(FlowDirection.X.Value, 1));

                    // This is true when the normal points along X or Z and the flow runs along the
                    // same axis with the opposite sign.
                    bool rotateZWise = GeometryComm.compareIsClose(supply.Normal.X.Value, 1) && GeometryComm.compareIsClose(FlowDirection.X.Value, -1);
                    rotateZWise = rotateZWise || (GeometryComm.compareIsClose(supply.Normal.Z.Value, 1) && GeometryComm.compareIsClose(FlowDirection.Z.Value, -1));
                    rotateZWise = rotateZWise || (GeometryComm.compareIsClose(supply.Normal.X.Value, -1) && GeometryComm.compareIsClose(FlowDirection.X.Value, 1));
                    rotateZWise = rotateZWise || (GeometryComm.compareIsClose(supply.Normal.Z.Value, -1) && GeometryComm.compareIsClose(FlowDirection.Z.Value, 1));

                    if (rotateXWise)
                    {
                        // Rotatewise, width swapped
                        SetSupplyPosition(i, pos[1], pos[0], pos[3], pos[2], context);
                    }
                    else if(rotateZWise)
                    {
                        // 180 degree rotate, constant width                        
                        pos[0] = availSupplySize.First - (pos[0] + pos[2]);
                        // The X offset is mirrored inside the available width. With an available
                        // first size of 4, x 0.5 and width 1, the new x is 4 - 1.5 = 2.5.
                        SetSupplyPosition(i, pos[0], pos[1], pos[2], pos[3], context);                    
                    }
                    else
                    {
                        // Counter rotate, width swapped                        
                        pos[1] = availSupplySize.Second - (pos[1] + pos[3]);
                        // Y is mirrored first and then passed as the X argument. With an available
                        // second size of 2, y 0.2 and length 0.6, the new x is 1.2, and the width
                        // and length swap.
                        SetSupplyPosition(i, pos[1], pos[0], pos[3], pos[2], context);
                    }
                }
                
                // Returns use the same three-way classification as supplies, but measure against
                // the available return size.
                for (int i = 0; i < Returns.Count; ++i)
                {
                    var pos = returnPositions[i];
                    var supply = (ReturnSupply)Returns[i];

                    bool rotateXWise = GeometryComm.compareIsClose(supply.Normal.X.Value, 1) && GeometryComm.compareIsClose(FlowDirection.Z.Value, -1);
                    rotateXWise = rotateXWise || (GeometryComm.compareIsClose(supply.Normal.Z.Value, 1) && GeometryComm.compareIsClose(FlowDirection.X.Value, -1));
                    rotateXWise = rotateXWise || (GeometryComm.compareIsClose(supply.Normal.X.Value, -1) && GeometryComm.compareIsClose(FlowDirection.Z.Value, 1));
                    rotateXWise = rotateXWise || (GeometryComm.compareIsClose(supply.Normal.Z.Value, -1) && GeometryComm.compareIsClose(FlowDirection.X.Value, 1));

                    bool rotateZWise = GeometryComm.compareIsClose(supply.Normal.X.Value, 1) && GeometryComm.compareIsClose(FlowDirection.X.Value, -1);
                    rotateZWise = rotateZWise || (GeometryComm.compareIsClose(supply.Normal.Z.Value, 1) && GeometryComm.compareIsClose(FlowDirection.Z.Value, -1));
                    rotateZWise = rotateZWise || (GeometryComm.compareIsClose(supply.Normal.X.Value, -1) && GeometryComm.compareIsClose(FlowDirection.X.Value, 1));
                    rotateZWise = rotateZWise || (GeometryComm.compareIsClose(supply.Normal.Z.Value, -1) && GeometryComm.compareIsClose(FlowDirection.Z.Value, 1));

                    if (rotateXWise)
                    {
                        // Rotatewise, width swapped
                        SetReturnPosition(i, pos[1], pos[0], pos[3], pos[2], context);                        
                    }
                    else if (rotateZWise)
                    {
                        // 180 degree rotate, constant width                        
                        pos[0] = availReturnSize.First - (pos[0] + pos[2]);
                        SetReturnPosition(i, pos[0], pos[1], pos[2], pos[3], context);
                    }
                    else
                    {
                        // Counter rotate, width swapped                        
                        pos[1] = availReturnSize.Second - (pos[1] + pos[3]);
                        SetReturnPosition(i, pos[1], pos[0], pos[3], pos[2], context);
                    }
                }
            }
            else
            {
                // In the non-front-flow modes the openings face up or down, so their normals are
                // forced vertical and positions are re-mapped by angle alone.
                for (int i = 0; i < Supplies.Count; ++i)
                {
                    var pos = supplyPositions[i];
                    var supply = (ReturnSupply)Supplies[i];
                    supply.Normal.X.Value = 0;
                    supply.Normal.Z.Value = 0;
                    // An up-flow supply faces -Y and any other mode faces +Y; the returns below
                    // get the opposite sign.
                    supply.Normal.Y.Value = Flow == FlowType.Upflow ? -1 : 1;
                    double x = pos[0], y = pos[1], width=pos[2], length=pos[3];
                    // Any angle other than 90, 180 or 270 keeps the position and size captured
                    // before rotation.
                    if (angle == 180.0)
                    {
                        x = availSupplySize.First - (pos[0] + pos[2]);
                        y = availSupplySize.Second - (pos[1] + pos[3]);
                    }
                    else if (angle == 90.0)
                    {
                        // For 90, the new x mirrors the old y along the second available size, and
                        // the new y is the old x. With an available second size of 2, y 0.2 and
                        // length 0.6, x becomes 1.2, and width and length swap.
                        x = availSupplySize.Second - (pos[1] + pos[3]);
                        y = pos[0];
                        width = pos[3];
                        length = pos[2];
                    }
                    else if (angle == 270.0)
                    {
                        x = pos[1];
                        // For 270, the mapping mirrors the other way: x takes the old y, and y
                        // mirrors the old x inside the first available size.
                        y = availSupplySize.First - (pos[0] + pos[2]);
                        width = pos[3];
                        length = pos[2];
                    }
                    SetSupplyPosition(i, x, y, width, length, context);                    
                }

                for (int i = 0; i < Returns.Count; ++i)
                {
                    var pos = returnPositions[i];
                    var supply = (ReturnSupply)Returns[i];
                    supply.Normal.X.Value = 0;
                    supply.Normal.Z.Value = 0;
                    // Returns face opposite to supplies, +Y for up flow and -Y otherwise.
                    supply.Normal.Y.Value = Flow == FlowType.Upflow ? 1 : -1;

                    double x = pos[0], y=pos[1], width=pos[2], length=pos[3];
                    if (angle == 180.0)
                    {
                        x = availReturnSize.First - (pos[0] + pos[2]);
                        y = availReturnSize.Second - (pos[1] + pos[3]);
                    }
                    else if (angle == 90.0)
                    {
                        // At 90 degrees, a return is mirrored as supplies are.
                        x = availReturnSize.Second - (pos[1] + pos[3]);
                        y = pos[0];
                        width = pos[3];
                        length = pos[2];
                    }
                    else if (angle == 270.0)
                    {
                        x = pos[1];
                        y = availReturnSize.First - (pos[0] + pos[2]);
                        width = pos[3];
                        length = pos[2];
                    }

                    SetReturnPosition(i, x, y, width, length, context);
                }
            }

            // When turning vanes are disabled, their directions are left untouched, even though
            // the rest of the model has rotated.
            if (!UseTurningVane)
            {
                return;
            }

            foreach (TurningVane vale in TurningVanes)
            {
                var xN = vale.OutDirection.X.Value;
                var zN = vale.OutDirection.Z.Value;
                var outdirection = new CBPair<double, double>(xN, zN);
                // Each vane's out direction turns about the origin by the same angle; its Y
                // component is not touched.
                var rotatedOutdirection = NumericUtilities.RotatePair(new CBPair<double, double>(0, 0), outdirection, angle);
                vale.OutDirection.X.Value = rotatedOutdirection.First;
                vale.OutDirection.Z.Value = rotatedOutdirection.Second;
            }
		}

		/// <summary>
		/// Gets the minimum and maximum point for the bounds of this brick
		/// </summary>
		/// <param name="context">Context to search model for this brick in</param>
		[LaunchableMethod(CracMetatype)]
		public override CBTuple<DoubleTriple> GetBounds(ICommContext context)
		{
			// The bounds are centred on the transform translation. Translation (10, 0, 5) with
			// size (4, 2, 2) gives min (8, -1, 4) and max (12, 1, 6).
			CBTuple<DoubleTriple> bounds = new CBTuple<DoubleTriple>();
			var halfsize = new DoubleTriple();
			halfsize.X = Size.X.Value * 0.5;
			halfsize.Y = Size.Y.Value * 0.5;
			halfsize.Z = Size.Z.Value * 0.5;

			var minpoint = new DoubleTriple();
			minpoint.X = Transform.Translation.X.Value - halfsize.X;
			minpoint.Y = Transform.Translation.Y.Value - halfsize.Y;
			minpoint.Z = Transform.Translation.Z.Value - halfsize.Z;

			var maxpoint = new DoubleTriple();
			// Max is built as min plus Size rather than translation plus half-size, so the two
			// corners always differ by exactly Size.
			maxpoint.X = minpoint.X + Size.X.Value;
			maxpoint.Y = minpoint.Y + Size.Y.Value;
			maxpoint.Z = minpoint.Z + Size.Z.Value;

            bounds.First = minpoint;
            bounds.Second = maxpoint;

            return bounds;
		}

		/// <summary>
		/// Reset the supply flow direction from its type, in an erroneous case
		/// </summary>
		/// <param name="context">The context</param>
		[LaunchableMethod(CracMetatype + " Repair")]
		public virtual void ResetSupplyDirectionFromType(ICommContext context)
		{
			if (Flow == FlowType.Upflow)
			{
				FlowDirection.X.Value = 0.0;
				// For updraft, the supply direction points down.
				FlowDirection.Y.Value = -1.0;
				FlowDirection.Z.Value = 0.0;
			}
            else if(Flow == FlowType.Frontflow)
            { 
                // The front axis is X only when the X size is strictly larger; a square footprint
                // or a deeper Z picks +Z.
                bool frontIsX = Size.X.Value > Size.Z.Value;
				FlowDirection.X.Value = frontIsX ? 1.0 : 0.0;
				FlowDirection.Y.Value = 0.0;
				FlowDirection.Z.Value = frontIsX ? 0.0 : 1.0;
            }
            else
			{
				FlowDirection.X.Value = 0.0;
				FlowDirection.Y.Value = 1.0;
				FlowDirection.Z.Value = 0.0;
			}
		}

		/// <summary>
		/// Reset the return flow direction from its type, in an erroneous case
		/// </summary>
		/// <param name="context">The context</param>
		[LaunchableMethod(CracMetatype + " Repair")]
		public virtual void ResetReturnDirectionFromType(ICommContext context)
		{
			// Up flow gives the return direction -Y, the same as the supply reset sets for up
			// flow.
			if (Flow == FlowType.Upflow)
			{
				FrontFlowDirection.X.Value = 0.0;
				FrontFlowDirection.Y.Value = -1.0;
				FrontFlowDirection.Z.Value = 0.0;
			}
			else if(Flow == FlowType.Frontflow)
			{ 
                // In front flow the return direction is +X on a wide unit but -Z otherwise,
                // whereas the supply reset picks +Z in that case.
                bool frontIsX = Size.X.Value > Size.Z.Value;
				FrontFlowDirection.X.Value = frontIsX ? 1.0 : 0.0;
				FrontFlowDirection.Y.Value = 0.0;
				FrontFlowDirection.Z.Value = frontIsX ? 0.0 : -1.0;
			}
			else
			{
				// For other flow types the return points -Z when X is the longer side and -X
				// otherwise, so it always lies in the horizontal plane.
				bool backIsX = Size.X.Value > Size.Z.Value;
				FrontFlowDirection.X.Value = backIsX ? 0.0 : -1.0;
				FrontFlowDirection.Y.Value = 0.0;
				FrontFlowDirection.Z.Value = backIsX ? -1.0 : 0.0;
			}
		}

		/// <summary>
		/// Whether the return types are ok
		/// </summary>
		/// <param name="context">The context</param>
		/// <returns>Returns true if the types are ok</returns>
		[LaunchableMethod(CracMetatype + " Flow")]
		public virtual bool IsReturnOk(ICommContext context)
		{
			bool isok = true;

			// When directions are locked, no checks run and the method reports true.
			if (!FlowDirectionsLocked.Value)
			{
				if (Flow == FlowType.Upflow)
				{                    
					// The up-flow check accepts a front direction of either +Y or -Y, as long as X
					// and Z are near zero.
					isok = GeometryComm.compareIsClose(FrontFlowDirection.X.Value, 0.0) &&
					       GeometryComm.compareIsClose(System.Math.Abs(FrontFlowDirection.Y.Value), 1.0) &&
					       GeometryComm.compareIsClose(FrontFlowDirection.Z.Value, 0.0);
				}
				else if(Flow == FlowType.Frontflow)
				{								
                    var xsEqual = GeometryComm.compareIsClose(FlowDirection.X.Value, FrontFlowDirection.X.Value);
					var zsEqual = GeometryComm.compareIsClose(FlowDirection.Z.Value, FrontFlowDirection.Z.Value);
					var ysEqual = GeometryComm.compareIsClose(FlowDirection.Y.Value, 0.0);
					// Front flow passes when the two directions agree in X or in Z, and the supply
					// direction is horizontal. (1,0,0) against (1,0,0) passes on X; Y is checked
					// on FlowDirection only.
					isok = (xsEqual || zsEqual) && ysEqual;
				}
				else 
				{
					// Other modes need a front direction with a non-zero horizontal component and
					// no vertical part.
					isok = (!GeometryComm.compareIsClose(FrontFlowDirection.X.Value, 0.0) ||
					        !GeometryComm.compareIsClose(FrontFlowDirection.Z.Value, 0.0)) &&
					       GeometryComm.compareIsClose(FrontFlowDirection.Y.Value, 0.0);
				}
			}
            return isok;
		}

		/// <summary>
		/// Whether the supply types are ok
		/// </summary>
		/// <param name="context">The context</param>
		/// <returns>Returns true if the types are ok</returns>
		[LaunchableMethod(CracMetatype + " Flow")]
		public virtual bool IsSupplyOk(ICommContext context)
		{
			bool isok = true;
			if (!FlowDirectionsLocked.Value)
			{
				if (Flow == FlowType.Upflow)
				{                    
					isok = GeometryComm.compareIsClose(FlowDirection.X.Value, 0.0) &&
					       GeometryComm.compareIsClose(FlowDirection.Y.Value, -1.0) &&
					       GeometryComm.compareIsClose(FlowDirection.Z.Value, 0.0);
				}
				else if(Flow == FlowType.Frontflow)
				{
					// This compares magnitudes only, so (0,0,1) against (0,0,-1) passes on Z,
					// while (1,0,0) against (0,0,-1) fails on both axes.
					var xIsNotEqual = GeometryComm.compareIsClose(System.Math.Abs(FlowDirection.X.Value),
                                          System.Math.Abs(FrontFlowDirection.X.Value));
                    var zIsNotEqual = GeometryComm.compareIsClose(System.Math.Abs(FlowDirection.Z.Value),
						                  System.Math.Abs(FrontFlowDirection.Z.Value));
                    var yIsEqual = GeometryComm.compareIsClose(FlowDirection.Y.Value, 0.0);
                    // Either matching magnitude is enough, so components that are both zero also
                    // count as a match.
                    isok = (xIsNotEqual || zIsNotEqual) && yIsEqual;
				}
                else
				{
					// Any flow type other than up flow or front flow requires the supply direction
					// to be exactly +Y within tolerance.
					isok = GeometryComm.compareIsClose(FlowDirection.X.Value, 0.0) &&
                           GeometryComm.compareIsClose(FlowDirection.Z.Value, 0.0) &&
                           GeometryComm.compareIsClose(FlowDirection.Y.Value, 1.0);
				}
			}

            return isok;
		}
	}
}

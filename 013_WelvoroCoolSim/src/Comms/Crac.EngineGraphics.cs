/*
 * Builds the Crac's 3D view as a tree of graphics objects: a box for the unit, plus child objects
 * for its outline, returns, supplies, airflow arrows, turning vanes, plug fans and ceiling
 * extension. The method fills the shared field m_go afresh on each pass, adds children to it in a
 * fixed order, and ends by passing it to CreateObject. Some steps write back into the model:
 * palette alphas, ceiling-extension values, the isEnable flag, and the removal of vanes or plug
 * fans whose options are off. The room is looked up near the end only to size the ceiling
 * extension; if none is found, the unit is still drawn without one.
 */
using System;
using System.Linq;

using Welvoro.Comm;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Singletons;

using Welvoro.CoolSim;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Forms.Models;
using Welvoro.CoolSim.Singletons;
using Welvoro.Graphics.Base;
using Welvoro.Graphics.Interfaces;

namespace Welvoro.CoolSim.Comms
{
    /// <summary>A specific type of Crac with front flow specific settings and geometry, e.g. vertical white and ACX</summary>
    public partial class Crac : GeometryBrickComm
    {
        #region Graphics

        #region engine

        // code on how to override Crac object in document view
        /// <summary>Updates graphics engine to show Crac object in document view</summary>
        /// <param name="engine">Reference to Welvoro.Graphics.Interfaces.IGraphicsEngine</param>
        /// <param name="context">Reference to Welvoro.Comm.Context.ICommContext</param>
        protected override void updateEngine(IGraphicsEngine engine, ICommContext context)
        {
            // Nothing is rebuilt while geometry is inactive or the unit is being edited, so m_go
            // keeps whatever the last completed pass built and CreateObject is not called.
            if (!this.IsGeometryActive || this.IsEditing)
                return;
            // The display offset is a triple (First, Second, Third) added to the unit's X, Y and Z
            // translation, so the whole tree is shifted by the same amount.
            var trans = this.getDisplayOffset(context);
            bool debug = context.CurrentMainApplication.IsRunningInDebugMode(context);
            // These arrow dimensions are shared by the return, supply and vane arrows; only the
            // supply arrow changes one of them, using twice this shaft radius.
            double arrowRadius = 0.005;
            double arrowHeadRadius = 0.026;
            double arrowLength = 0.35;
            double arrowHeadLength = 0.55;

            // A new root box is made on every pass, so children from earlier passes are not
            // carried over and each option below is added again only if it still applies.
            m_go = new BoxObject();
            m_go.Name = this.Name;
            m_go.Color = new Color(this.Color.R.Value, this.Color.G.Value, this.Color.B.Value, this.Color.A.Value);
            m_go.Size.Set(this.Size.X.Value, this.Size.Y.Value, this.Size.Z.Value);
            m_go.Translation.Set(this.Transform.Translation.X.Value + trans.First,
                this.Transform.Translation.Y.Value + trans.Second,
                this.Transform.Translation.Z.Value + trans.Third);

            // Ceiling height
            Room room;
            // The highlight frame has the same size as the unit and sits at translation (0,0,0),
            // so it wraps the box exactly, with a fixed colour and a 0.025 margin.
            if (this.HighlightCrac)
            {
                FrameObject go = new FrameObject();
                go.Size.Set(this.Size.X.Value, this.Size.Y.Value, this.Size.Z.Value);
                go.Translation.Set(0, 0, 0);
                go.Margin = 0.025;
                go.Color.Set(1.0, 0.4, 0);
                go.TextFaces = AlignFaces.Top;
                m_go.AddChild(go);
            }
            
            // Creating supply/ return objects
            m_go.TextFaces = AlignFaces.Top | AlignFaces.Front;
            // Offset of 0.001 along each opening's normal, so the opening plane sits just outside
            // the box face and is not drawn inside it.
            double normalScale = 0.001;
            // When a loaded model is flagged, no return or supply planes or arrows are built at
            // all; turning vanes, plug fans and the ceiling extension are still handled below.
            if (!CoolSimDoc.isLoadedModel)
            {
                foreach (ReturnSupply returnObject in this.Returns)
                {
                    PlaneObject go = new PlaneObject();

                    // The plane takes the two box dimensions that lie across the normal's axis.
                    // Example: a normal of (1,0,0) gives SizeX = Size.Y and SizeZ = Size.Z; a
                    // normal of (0,0,-1) gives SizeX = Size.X and SizeZ = Size.Y.
                    if (GeometryComm.compareIsClose(Math.Abs(returnObject.Normal.X.Value), 1)) // x direction
                    {
                        go.SizeX = Convert.ToSingle(returnObject.Size.Y.Value);
                        go.SizeZ = Convert.ToSingle(returnObject.Size.Z.Value);
                    }
                    else if (GeometryComm.compareIsClose(Math.Abs(returnObject.Normal.Y.Value), 1)) // y direction
                    {
                        go.SizeX = Convert.ToSingle(returnObject.Size.X.Value);
                        go.SizeZ = Convert.ToSingle(returnObject.Size.Z.Value);
                    }
                    else if (GeometryComm.compareIsClose(Math.Abs(returnObject.Normal.Z.Value), 1)) // z direction
                    {
                        go.SizeX = Convert.ToSingle(returnObject.Size.X.Value);
                        go.SizeZ = Convert.ToSingle(returnObject.Size.Y.Value);
                    }
                    else
                    {
                        // A normal that is close to none of the three axes skips this return
                        // entirely, so it gets neither a plane nor an arrow.
                        continue;
                    }

                    go.Name = m_go.Name + " Return";
                    ColorComm ColorCommInstance = CoolSimColors.Instance["CRAC Return"];
                    // The palette entry's alpha is set to the unit's alpha before its colour is
                    // copied, so the opening fades with the unit; the same step repeats for every
                    // palette colour used below.
                    ColorCommInstance.A.Value = this.Color.A.Value;
                    go.Color.Set(ColorCommInstance.R.Value, ColorCommInstance.G.Value, ColorCommInstance.B.Value, ColorCommInstance.A.Value);

                    ColorCommInstance = CoolSimColors.Instance["CRAC Return Outline"];
                    ColorCommInstance.A.Value = this.Color.A.Value;
                    go.LineColor.Set(ColorCommInstance.R.Value, ColorCommInstance.G.Value, ColorCommInstance.B.Value, ColorCommInstance.A.Value);
                    
                    // FillReturns decides whether the plane is drawn solid or only as an outline
                    // in LineColor.
                    go.Filled = this.FillReturns.Value;

                    // Setting plane normal to face outside
                    go.Normal.Set(returnObject.Normal.X.Value, returnObject.Normal.Y.Value, returnObject.Normal.Z.Value);
                    // Moving plane normal to allow for 1mm for the outer plane not to intruse in the
                    go.Translation.Set(returnObject.Transform.Translation.X.Value + normalScale * returnObject.Normal.X.Value,
                        returnObject.Transform.Translation.Y.Value + normalScale * returnObject.Normal.Y.Value,
                        returnObject.Transform.Translation.Z.Value + normalScale * returnObject.Normal.Z.Value);

                    // The plane is added before its arrow, so it comes before that arrow in m_go's
                    // child order.
                    m_go.AddChild(go);

                    // Return arrow
                    if ((FanOn.Value || CoilOn.Value) )
                    {
                        // Return arrows appear only while the fan or coil is on, and only for a
                        // normal whose Length equals 1.
                        if (returnObject.Normal.Length == 1) // normal
                        {
                            // If plane normal is not axis aligned, arrow direction wont work
                            ArrowObject arrow = new ArrowObject();
                            arrow.Name = m_go.Name + " ReturnArrow";
                            arrow.TipRadius = arrowHeadRadius;
                            arrow.Radius = arrowRadius;
                            arrow.Length = arrowLength;
                            arrow.TipToTailRatio = arrowHeadLength;
                            ColorCommInstance = CoolSimColors.Instance["CRAC Return Arrow"];
                            ColorCommInstance.A.Value = this.Color.A.Value;
                            arrow.Color.Set(ColorCommInstance.R.Value, ColorCommInstance.G.Value, ColorCommInstance.B.Value, ColorCommInstance.A.Value);

                            // Arrows always align along x, y, z axes
                            Vec3<double> axis = new Vec3<double>(-returnObject.Normal.X.Value, -returnObject.Normal.Y.Value, -returnObject.Normal.Z.Value);
                            // The arrow points along the reversed normal, into the unit. Example:
                            // a return plane at z = 1.001 with normal (0,0,1) gets a tail at z =
                            // 1.001 + 0.35 = 1.351 and points toward -z, ending at the plane.
                            arrow.Axis = Util.Vec3ToAxisEnum(axis);

                            // Arrow tail is the centre of the sphere
                            arrow.Translation.Set(go.Translation.X + arrow.Length * returnObject.Normal.X.Value,
                                go.Translation.Y + arrow.Length * returnObject.Normal.Y.Value,
                                go.Translation.Z + arrow.Length * returnObject.Normal.Z.Value);
                            // Each return can add at most one plane and one arrow to m_go.
                            m_go.AddChild(arrow);
                        }
                    }
                }

                // Supplies go through the same axis test, offset and colouring as returns, using
                // the supply palette entries and FillSupplies.
                foreach (ReturnSupply supplyObject in this.Supplies)
                {
                    PlaneObject go = new PlaneObject();

                    if (GeometryComm.compareIsClose(Math.Abs(supplyObject.Normal.X.Value), 1)) // x direction
                    {
                        go.SizeX = Convert.ToSingle(supplyObject.Size.Y.Value);
                        go.SizeZ = Convert.ToSingle(supplyObject.Size.Z.Value);
                    }
                    else if (GeometryComm.compareIsClose(Math.Abs(supplyObject.Normal.Y.Value), 1)) // y direction
                    {
                        go.SizeX = Convert.ToSingle(supplyObject.Size.X.Value);
                        go.SizeZ = Convert.ToSingle(supplyObject.Size.Z.Value);
                    }
                    else if (GeometryComm.compareIsClose(Math.Abs(supplyObject.Normal.Z.Value), 1)) // z direction
                    {
                        go.SizeX = Convert.ToSingle(supplyObject.Size.X.Value);
                        go.SizeZ = Convert.ToSingle(supplyObject.Size.Y.Value);
                    }
                    else
                    {
                        continue;
                    }

                    go.Name = m_go.Name + " Supply";
                    ColorComm ColorCommInstance = CoolSimColors.Instance["CRAC Supply"];
                    ColorCommInstance.A.Value = this.Color.A.Value;
                    go.Color.Set(ColorCommInstance.R.Value, ColorCommInstance.G.Value, ColorCommInstance.B.Value, ColorCommInstance.A.Value);

                    ColorCommInstance = CoolSimColors.Instance["CRAC Supply Outline"];
                    ColorCommInstance.A.Value = this.Color.A.Value;
                    go.LineColor.Set(ColorCommInstance.R.Value, ColorCommInstance.G.Value, ColorCommInstance.B.Value, ColorCommInstance.A.Value);

                    go.Filled = this.FillSupplies.Value;

                    // Setting plane normal to face outside
                    go.Normal.Set(supplyObject.Normal.X.Value, supplyObject.Normal.Y.Value, supplyObject.Normal.Z.Value);
                    // Moving plane normal to allow for 1mm for the outer plane not to intruse in the
                    go.Translation.Set(supplyObject.Transform.Translation.X.Value + normalScale * supplyObject.Normal.X.Value,
                        supplyObject.Transform.Translation.Y.Value + normalScale * supplyObject.Normal.Y.Value,
                        supplyObject.Transform.Translation.Z.Value + normalScale * supplyObject.Normal.Z.Value);

                    // Unlike the return arrow, the supply arrow below starts at the plane itself
                    // and points along the normal, away from the unit.
                    m_go.AddChild(go);
                    // Supply arrow - only shown plug fan option is not being used
                    if (!UsePlugFan)
                    {
                        if (FanOn.Value || CoilOn.Value)
                        {

                            if (supplyObject.Normal.Length == 1) // normal
                            {
                                // If plane normal is not axis aligned, arrow direction wont work
                                ArrowObject arrow = new ArrowObject();
                                arrow.Name = m_go.Name + " SupplyArrow";
                                arrow.TipRadius = arrowHeadRadius;
                                // Doubling the shaft radius makes supply arrows thicker than
                                // return and vane arrows.
                                arrow.Radius = arrowRadius * 2;
                                arrow.Length = arrowLength;
                                arrow.TipToTailRatio = arrowHeadLength;

                                // With the coil off, the supply arrow reuses the return arrow
                                // colour; only a running coil gives it the supply arrow colour.
                                if (!this.CoilOn.Value)
                                    ColorCommInstance = CoolSimColors.Instance["CRAC Return Arrow"];
                                else
                                    ColorCommInstance = CoolSimColors.Instance["CRAC Supply Arrow"];

                                ColorCommInstance.A.Value = this.Color.A.Value;
                                arrow.Color.Set(ColorCommInstance.R.Value, ColorCommInstance.G.Value, ColorCommInstance.B.Value, ColorCommInstance.A.Value);

                                // Arrows always align along x, y, z axes
                                Vec3<double> axis = new Vec3<double>(supplyObject.Normal.X.Value, supplyObject.Normal.Y.Value, supplyObject.Normal.Z.Value);
                                // The axis is the unreversed normal, so a supply facing (0,-1,0)
                                // gets an arrow pointing down from the plane's centre.
                                arrow.Axis = Util.Vec3ToAxisEnum(axis);

                                // Arrow tail is the centre of the sphere
                                arrow.Translation.Set(go.Translation.X, go.Translation.Y, go.Translation.Z);

                                m_go.AddChild(arrow);
                            }
                        }
                    }
                }
            }
            // Each turning vane becomes a box with two faces hidden, the one where air enters and
            // the one where it leaves, plus an arrow for the outgoing air.
            if (UseTurningVane)
            {
                foreach (TurningVane vane in this.TurningVanes)
                {
                    BoxObject go = new BoxObject();
                    go.Name = m_go.Name + " Turning Vane";
                    // The vane's own alpha is overwritten with the unit's, so vanes fade together
                    // with the unit.
                    vane.Color.A.Value = this.Color.A.Value;
                    go.Color.Set(vane.Color.R.Value, vane.Color.G.Value, vane.Color.B.Value, vane.Color.A.Value);
                    go.Size.Set(vane.Size.X.Value, vane.Size.Y.Value, vane.Size.Z.Value);
                    go.Translation.Set(vane.Transform.Translation.X.Value, vane.Transform.Translation.Y.Value, vane.Transform.Translation.Z.Value);

                    // Flag set of faces to hide, built from at most one inlet face and one outlet
                    // face.
                    AlignFaces align = 0;
                    // The inlet face is opposite the flow direction. Example: InDirection (1,0,0)
                    // hides Left, and (0,-1,0) hides Top. A direction close to no axis adds
                    // nothing.
                    if (GeometryComm.compareIsClose(vane.InDirection.X.Value, 1))
                    {
                        align |= AlignFaces.Left;
                    }
                    else if (GeometryComm.compareIsClose(vane.InDirection.X.Value, -1))
                    {
                        align |= AlignFaces.Right;
                    }
                    else if (GeometryComm.compareIsClose(vane.InDirection.Y.Value, 1))
                    {
                        align |= AlignFaces.Bottom;
                    }
                    else if (GeometryComm.compareIsClose(vane.InDirection.Y.Value, -1))
                    {
                        align |= AlignFaces.Top;
                    }
                    else if (GeometryComm.compareIsClose(vane.InDirection.Z.Value, 1))
                    {
                        align |= AlignFaces.Back;
                    }
                    else if (GeometryComm.compareIsClose(vane.InDirection.Z.Value, -1))
                    {
                        align |= AlignFaces.Front;
                    }

                    // no point stating directions agian for turning vane out
                    if (GeometryComm.compareIsClose(vane.OutDirection.X.Value, 1))
                    {
                        align |= AlignFaces.Right;
                    }
                    else if (GeometryComm.compareIsClose(vane.OutDirection.X.Value, -1))
                    {
                        align |= AlignFaces.Left;
                    }
                    else if (GeometryComm.compareIsClose(vane.OutDirection.Y.Value, 1))
                    {
                        align |= AlignFaces.Top;
                    }
                    else if (GeometryComm.compareIsClose(vane.OutDirection.Y.Value, -1))
                    {
                        align |= AlignFaces.Bottom;
                    }
                    else if (GeometryComm.compareIsClose(vane.OutDirection.Z.Value, 1))
                    {
                        align |= AlignFaces.Front;
                    }
                    else if (GeometryComm.compareIsClose(vane.OutDirection.Z.Value, -1))
                    {
                        align |= AlignFaces.Back;
                    }
                    // If both directions map to the same face, the flag is set only once and just
                    // that face is hidden.
                    go.HiddenFaces = align;
                    m_go.AddChild(go);

                    ArrowObject arrow = new ArrowObject();
                    arrow.Name = m_go.Name + " VaneArrow";
                    arrow.TipRadius = arrowHeadRadius;
                    arrow.Radius = arrowRadius;
                    arrow.Length = arrowLength;
                    arrow.TipToTailRatio = arrowHeadLength;
                    ColorComm ColorCommInstance = CoolSimColors.Instance["CRAC Turning Vane Arrow"];
                    ColorCommInstance.A.Value = this.Color.A.Value;
                    arrow.Color.Set(ColorCommInstance.R.Value, ColorCommInstance.G.Value, ColorCommInstance.B.Value, ColorCommInstance.A.Value);

                    // Arrows always align along x, y, z axes
                    Vec3<double> axis = new Vec3<double>(vane.OutDirection.X.Value, vane.OutDirection.Y.Value, vane.OutDirection.Z.Value);
                    // The vane arrow points along OutDirection, which therefore has to lie on an
                    // axis for the axis enum to match it.
                    arrow.Axis = Util.Vec3ToAxisEnum(axis);

                    // Arrow tail is the centre of the sphere
                    arrow.Translation.Set(vane.Transform.Translation.X.Value + 0.5 * vane.Size.X.Value * vane.OutDirection.X.Value,
                        vane.Transform.Translation.Y.Value + 0.5 * vane.Size.Y.Value * vane.OutDirection.Y.Value,
                        vane.Transform.Translation.Z.Value + 0.5 * vane.Size.Z.Value * vane.OutDirection.Z.Value);

                    m_go.AddChild(arrow);
                }
            }
            else if (TurningVanes.Count > 0)
            {
                // With turning vanes switched off, this removes the first vane in the list from
                // its parent during this pass.
                TurningVanes[0].RemoveFromParent();
            }

            if (UsePlugFan)
            {
                // i walks the plug fans and the supplies together, so fan i is placed on supply i
                // and is named from 1, as in " Plug Fan1".
                int i = 0;
                foreach (PlugFan fan in this.PlugFans)
                {
                    CylinderObject go = new CylinderObject();
                    go.Name = m_go.Name + " Plug Fan" + (i + 1).ToString();
                    this.Color.A.Value = this.Color.A.Value;
                    go.Color.Set(this.Color.R.Value, this.Color.G.Value, this.Color.B.Value, this.Color.A.Value);
                    go.Radius = fan.CylinderRadius.Value;
                    go.Length = fan.CylinderHeight.Value;
                    ReturnSupply supply = (ReturnSupply)this.Supplies[i];
                    // The cylinder sits on the supply, 0.001 out along its normal, and is lowered
                    // by half its height. Example: a supply at y = 0.5 with normal (0,1,0) and
                    // height 0.3 gives y = 0.5 + 0.001 - 0.15 = 0.351.
                    go.Translation.Set(supply.Transform.Translation.X.Value + normalScale * supply.Normal.X.Value,
                        supply.Transform.Translation.Y.Value + normalScale * supply.Normal.Y.Value - fan.CylinderHeight.Value * 0.5,
                        supply.Transform.Translation.Z.Value + normalScale * supply.Normal.Z.Value);
                    go.Scale.Set(fan.Transform.Scale.X.Value, fan.Transform.Scale.Y.Value, fan.Transform.Scale.Z.Value);
                    // The cylinder's orientation comes from the fan's CylinderAxis, and its scale
                    // from the fan's own transform.
                    go.Axis = GeometryComm.GetGraphicsAxisDirection(fan.CylinderAxis);
                    go.TextFaces = AlignFaces.Top | AlignFaces.Front;

                    m_go.AddChild(go);
                    ++i;
                }
            }
            else if (PlugFans.Count > 0)
            {
                // Unlike turning vanes, every plug fan is removed when the plug fan option is off.
                foreach (PlugFan pf in this.PlugFans)
                {
                    pf.RemoveFromParent();
                }
            }
            // The room is taken first from an enclosing CoolSimDoc; only if there is none is the
            // GeometryParent id looked up, and only a Room result is used.
            IContainerComm document = this.GetNextCommParentByType("CoolSimDoc");
            room = null;
            if (document is CoolSimDoc)
            {
                room = ((CoolSimDoc)document).GetRoom();
            }
            else if (!string.IsNullOrEmpty(this.GeometryParent))
            {
                IGeometryComm container = SearchManager.Instance.GetGuidById<IGeometryComm>(this.GeometryParent, context);
                if (container != null && container is Room)
                {
                    room = (Room)container;
                }
            }
            // Without a room, an error naming the unit and its flow settings is logged and the
            // tree is created with no ceiling extension, so the unit still shows.
            if (room == null)
            {
                context.CurrentApplication.GetMessageLibrary().AddError("Failed to get room height from room data.",
                   string.Format("Name = {3}, Flow = {0}, Flow_1 = {1}, Flow_2 = {2} ", this.Flow.ToString(), this.FlowDirection.ToString(), this.FrontFlowDirection.ToString(), this.Name), context);
                this.CreateObject(m_go);
                return;
            }

            // Front-flow units never get a ceiling extension: its height and flag are cleared in
            // the model on every pass.
            if (Flow == Crac.FlowType.Frontflow)
            {
                this.CeilingExtensionHeight.Value = 0;
                this.CeilingExtension.Value = false;
            }

            if (this.CeilingExtension.Value == true && this.Flow != Crac.FlowType.Frontflow)
            {
                BoxObject go = new BoxObject();
                go.Name = m_go.Name + " Ceiling Extension";
                go.Color.Set(this.Color.R.Value, this.Color.G.Value, this.Color.B.Value, 0.8);
                // For a copied object, the stored height is kept as it is and is not recomputed
                // from the room.
                if (CloneObjectsModel.isCopied)
                {
                    if (this.CeilingExtensionHeight.Value == 0)
                    {
                        this.CeilingExtensionHeight.Value = 0;
                    }
                }
                else
                {
                    if (this.CeilingExtensionHeight.Value == 0)
                    {
                        // The height is derived from the room only once, while isEnable is false
                        // and the room has a ceiling return. Example: room height 3.0, unit centre
                        // y 1.0 and Size.Y 2.0 put the unit's top at 2.0, giving a height of 1.0.
                        if (room.CeilingReturn && !isEnable)
                        {
                            isEnable = true;
                            this.CeilingExtensionHeight.Value = room.Size.Y.Value - (this.Transform.Translation.Y.Value + 0.5 * this.Size.Y.Value);
                        }
                        else
                        {
                            // Without a ceiling return, or once isEnable is set, a zero height
                            // stays zero, and isEnable is set so this branch is not retried.
                            this.CeilingExtensionHeight.Value = 0;
                            isEnable = true;
                        }
                      
                    }

                }

                // A height still at 0 clears the extension flag, so later passes skip this whole
                // block.
                if (this.CeilingExtension.Value == true)
                {
                    if (this.CeilingExtensionHeight.Value == 0)
                    {

                        this.CeilingExtension.Value = false;

                    }


                }

                // The extension has the unit's footprint and the stored height; the value has
                // already been changed in the model by the steps above.
                go.Size.Set(this.Size.X.Value, this.CeilingExtensionHeight.Value, this.Size.Z.Value);

                // Move ceiling extension above the main object's height
                go.Translation.Set(0, 0.5 * (this.Size.Y.Value + go.Size.Y), 0);

                // Only front, back, left and right faces visible
                go.HiddenFaces = AlignFaces.Top | AlignFaces.Bottom;
                // The ceiling extension is the last child added, after the openings, vanes and
                // fans.
                m_go.AddChild(go);
            }

            // The finished tree goes to CreateObject, the same call the no-room branch makes with
            // a tree that has no extension.
            this.CreateObject(m_go);
        }
        #endregion
        #endregion
    }
    
}

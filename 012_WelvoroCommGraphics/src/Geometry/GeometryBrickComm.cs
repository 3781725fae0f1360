/*
 * Draws a rectangular box whose dimensions come straight from Size, placed by the Transform
 * translation plus a display offset, with the Transform rotation and scale. Creation is guarded so
 * nothing is produced while the geometry is inactive or being edited. An invisible geometry is
 * still created, then hidden at once.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;
using Welvoro.Graphics.Base;
using Welvoro.Graphics.Interfaces;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Graphics.Utility;

namespace Welvoro.Comm.Graphics.Geometry
{
    /// <summary>
    /// Visual Rectangular block shape.
    /// This component respresents a simple Rectangular Shaped Block is 3D. 
    /// </summary>
    public class GeometryBrickComm : GeometryComm
    {
        /// <summary>
        /// Consturctor
        /// </summary>
        public GeometryBrickComm()
        {
            // Tells the base class to treat this object as a box.
            m_graphicsType = GraphicsObjectType.Box;
        }
        /// <summary>
        /// Called to draw the object. 
        /// Must be overridden in inheriting classes.
        /// </summary>
        public override void CreateObject(GraphicsObject go, bool set_as_parent)
        {
            // The two-argument creation path does nothing while the geometry is inactive or being
            // edited. A created object is hidden right away when the geometry is invisible.
            if (IsGeometryActive && (IsEditing == false))
            {
                base.CreateObject(go, set_as_parent);

                if (IsGeometryVisible == false)
                    GraphicsEngine.HideObject(GUID);
            }
        }
        protected override void updateEngine(IGraphicsEngine engine, ICommContext context)
        {
            if (IsGeometryActive && (IsEditing == false))
            {
                // Offsets are added per axis (First to X, Second to Y, Third to Z), so the drawn
                // box can sit away from the Transform translation without changing that
                // translation.
                var dsp_offsets = getDisplayOffset(context);

                #region Create Box
                BoxObject box = new BoxObject();
                box.Name = Name;
                // In debug graphics mode every redraw picks a new random color with alpha fixed at
                // 0.25 instead of using the configured Color.
                if (context.CurrentApplication.IsRunningDebugGraphicsMode(context))
                {
                    var rnd_color = RealColor.GetARandomColor(); 
                    box.Color.Set(rnd_color[0],
                                 rnd_color[1],
                                 rnd_color[2],
                                 0.25);
                }
                else
                {
                    box.Color.Set(Color.R.Value,
                                 Color.G.Value,
                                 Color.B.Value,
                                 Color.A.Value);
                }
                // Size goes in as stored, not multiplied by Scale, which is passed on its own
                // below.
                box.Size.Set(Size.X.Value,
                             Size.Y.Value,
                             Size.Z.Value);
                box.Translation.Set(Transform.Translation.X.Value + dsp_offsets.First,
                                     Transform.Translation.Y.Value + dsp_offsets.Second,
                                     Transform.Translation.Z.Value + dsp_offsets.Third);
                box.Rotation.Set(Transform.Axis.X.Value,
                                  Transform.Axis.Y.Value,
                                  Transform.Axis.Z.Value,
                                  Transform.Angle.Value);
                box.Scale.Set(Transform.Scale.X.Value,
                                      Transform.Scale.Y.Value,
                                      Transform.Scale.Z.Value);
                box.TextFaces = AlignFaces.Top | AlignFaces.Left;
                #endregion

                #region Display
                CreateObject(box); 
                #endregion
            }
        }
    }
}

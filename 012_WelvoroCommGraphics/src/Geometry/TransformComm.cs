/*
 * Holds an object's placement as named child properties: translation, per-axis scale, a rotation
 * axis and an angle. Each accessor looks up its entry by the name registered in the constructor
 * and casts it, so the constructor names and getter names must match. AddToGraphicsObject copies
 * translation and scale onto a graphics object but leaves rotation untouched.
 */
using System;

using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Extensions;

using Welvoro.Graphics.Base;
using Welvoro.Graphics.Interfaces;


namespace Welvoro.Comm.Graphics.Geometry
{
    [Serializable]
    public class TransformComm : PropertyContainerComm, ITransformComm
    {
        public virtual TripletComm Translation
        {
            get { return (TripletComm)this["Translation"]; }
        }
        public virtual TripletComm Scale
        {
            get { return (TripletComm)this["Scale"]; }
        }
        public virtual TripletComm Axis
        {
            get { return (TripletComm)this["Axis"]; }
        }
        public virtual DoubleComm Angle
        {
            get { return (DoubleComm)this["Angle"]; }
        }

        public TransformComm()
        {
            // These names are the keys the getters look up; renaming one here without its getter
            // would break that lookup.
            Add("Translation", new TripletComm());
            Add("Scale", new TripletComm());
            Add("Axis", new TripletComm());
            Add("Angle", new DoubleComm());
        }

        /// <summary>
        /// Each component is copied into the graphics object's own vectors.
        /// </summary>
        public virtual void AddToGraphicsObject(GraphicsObject go)
        {
            go.Translation.Set(Translation.X.Value, Translation.Y.Value, Translation.Z.Value);
            go.Scale.Set(Scale.X.Value, Scale.Y.Value, Scale.Z.Value);
        }
    }
}

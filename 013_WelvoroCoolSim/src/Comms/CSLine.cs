/*
 * Models a line as a set of named numeric children that the base comm stores and looks up by key.
 * Each coordinate property casts the child registered under its key in the constructor. The
 * constructor adds six endpoint coordinates, gives the Length quantity to the numeric children
 * present at that point, and then adds the line width with a default of 1.0. Repair and engine
 * updates add nothing and pass straight to the base class.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Graphics.Interfaces;
using Welvoro.Comm.Extensions;

namespace Welvoro.CoolSim.Comms
{
    public class CSLine : GeometryLineComm
    {
        /// <summary>
        /// Each accessor casts whatever child is stored under the key, so these keys must match the
        /// names given in the constructor.
        /// </summary>
        public override DoubleComm X1
        {
            get { return (DoubleComm)this["X1"]; }
        }

        public override DoubleComm X2
        {
            get { return (DoubleComm)this["X2"]; }
        }

        public override DoubleComm Y1
        {
            get { return (DoubleComm)this["Y1"]; }
        }

        public override DoubleComm Y2
        {
            get { return (DoubleComm)this["Y2"]; }
        }

        public virtual DoubleComm Z1
        {
            get { return (DoubleComm)this["Z1"]; }
        }

        public virtual DoubleComm Z2
        {
            get { return (DoubleComm)this["Z2"]; }
        }

        public virtual DoubleComm LineWidth
        {
            get { return (DoubleComm)this["LineWidth"]; }
        }
        public CSLine() : base()
        {          
            this.Add("X1", new DoubleComm());
            this.Add("Y1", new DoubleComm());
            this.Add("Z1", new DoubleComm());

            this.Add("X2", new DoubleComm());
            this.Add("Y2", new DoubleComm());
            this.Add("Z2", new DoubleComm());

            // LineWidth is only added after this loop, so it is not tagged as a Length quantity
            // while the six coordinates are.
            foreach (DoubleComm coordinate in this.GetCommChildren<DoubleComm>(false))
            {
                coordinate.Quantity = "Length";
            }
            this.Add(new DoubleComm { Name = "LineWidth", Value = 1.0 });
        }

        public override void Repair(ICommContext context)
        {
            base.Repair(context);
        }

        protected override void updateEngine(IGraphicsEngine engine, ICommContext context)
        {
            base.updateEngine(engine, context);
        }
    }
}

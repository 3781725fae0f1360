/*
 * Describes a rack server as a box with named properties stored under string keys in the
 * constructor. updateEngine draws it shorter by the shared ServerGap. The colour is the rack's
 * power-view colour when the row container colours racks, and otherwise the server's own colour.
 * Text faces follow the flow axis. rackOf finds the enclosing rack by walking the Parent chain.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Graphics.Base;
using Welvoro.Graphics.Interfaces;
using Welvoro.CoolSim.Singletons;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Context;

namespace Welvoro.CoolSim.Comms
{
    public class Server : ServerBase
    {
        /// <summary>
        /// Each property casts whatever is stored under its key, so a key must match its
        /// constructor entry exactly, such as "Flow Direction".
        /// </summary>
        public StringComm Make
        {
            get { return (StringComm)this["Make"]; }
            set { this["Make"] = value; }
        }
        public StringComm Model
        {
            get { return (StringComm)this["Model"]; }
            set { this["Model"] = value; }
        }
        public NormalVectorComm FlowDirection
        {
            get { return (NormalVectorComm)this["Flow Direction"]; }
            set { this["Flow Direction"] = value; }
        }
        /// <summary>
        /// Read-only; the constructor limits its range to 0 through 100 and gives it no Quantity.
        /// </summary>
        public DoubleComm HeatRejectedByLiquid
        {
            get { return (DoubleComm)this["Heat rejected by liquid"]; }
        }

        public DoubleComm HeatLoad
        {
            get { return (DoubleComm)this["Heat Load"]; }
            set { this["Heat Load"] = value; }
        }

        public DoubleComm TemperatureRise
        {
            get { return (DoubleComm)this["Temperature Rise"]; }
            set { this["Temperature Rise"] = value; }
        }

        public IntegerComm ThermalCondition
        {
            get { return (IntegerComm)this["Thermal Condition"]; }
            set { this["Thermal Condition"] = value; }
        }

        public DoubleComm FlowRate
        {
            get { return (DoubleComm)this["Flow Rate"]; }
            set { this["Flow Rate"] = value; }
        }

        public Server()
        {
            Add("Make", new StringComm());
            Add("Model", new Welvoro.Comm.Atoms.StringComm());
            Add("Flow Direction", new NormalVectorComm(){Quantity = "Length"});
            Add("Heat Load", new DoubleComm(){Quantity = "Power"});
            Add("Heat rejected by liquid",
    new DoubleComm
    {
        RangeMin = 0.0,
        RangeMax = 100.0
    }
    );
            Add("Temperature Rise", new DoubleComm(){Quantity = "RelativeTemperature"  });
            Add("Thermal Condition", new IntegerComm());
            Add("Flow Rate", new DoubleComm() { Quantity = "VolumeFlowRate" });
            
        }

        protected override void updateEngine(IGraphicsEngine engine, ICommContext context)
        {
            if (!IsGeometryActive)
                return;

            var server = new BoxObject();
            server.Name = Name;
            // Only the height shrinks by the gap. For example, 0.0445 tall with a 0.001 gap draws
            // 0.0435, while width, depth and position are unchanged.
            server.Size.Set(Size.X.Value, Size.Y.Value - CoolSimConstants.Instance.ServerGap.Value, Size.Z.Value);
            server.Translation.Set(Transform.Translation.X.Value, Transform.Translation.Y.Value, Transform.Translation.Z.Value);

            RackRowContainer rowContainer= RackRowContainer.Of(this);
            Rack rack = rackOf();
            // Power-view colour needs all three conditions: a row container, ColorsRacks on, and a
            // Rack ancestor. Otherwise the server's own colour is used.
            if (rowContainer!= null && rowContainer.ColorsRacks && rack != null)
            {
                var power = rowContainer.PowerViewColorOf(rack);
                // The power colour's 0–255 components are scaled to 0–1. Alpha always comes from
                // the server's own Color.
                server.Color.Set(power.R / 255.0, power.G / 255.0, power.B / 255.0, Color.A.Value);
            }
            else
            {
                server.Color.Set(Color.R.Value, Color.G.Value, Color.B.Value, Color.A.Value);
            }

            // X is checked first. Flow along X labels Left and Right, flow along Z labels Front
            // and Back. If both are zero, TextFaces is left as BoxObject set it.
            if(FlowDirection.X.Value!=0)
            {
                server.TextFaces = AlignFaces.Right | AlignFaces.Left;
            }
            else if(FlowDirection.Z.Value!=0)
            {
                server.TextFaces = AlignFaces.Front | AlignFaces.Back;
            }

            CreateObject(server);
        }

        /// <summary>
        /// Returns the nearest Rack among the ancestors, or null once the chain runs out.
        /// </summary>
        private Rack rackOf()
        {
            ICommBase ancestor = Parent;
            while (ancestor != null)
            {
                if (ancestor is Rack) return (Rack)ancestor;
                ancestor = ancestor.Parent;
            }
            return null;
        }
    }
}

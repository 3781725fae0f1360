/*
 * A rack component built with the type name Rack that holds a leader label, a parent row, a heat
 * load defaulting to 1.0 and an airflow direction defaulting to negative X.
 */
using System;

namespace Welvoro.CoolSim.Comms
    {
    public class CoolSimForAutoCADRack : AutoCoolComponent
        {

        public string AttachedLeader { get; set; }



        public AutoCoolRackRow Parent { get; set; }

        public double HeatLoad { get; set; }

        public FlowDirectionType FlowDirection { get; set; }

        public CoolSimForAutoCADRack() : base("Rack")
            {
            Type = "Rack";
            HeatLoad = 1.0;
            BoundsMax.Y = 1.0;
            FlowDirection = FlowDirectionType.Negative_X;
            }
        }
    }

/*
 * Row of racks in the auto-cool model. It holds a list of rack objects, reports their count, and
 * adds a heat load and a flow direction to the component bounds.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Containers;

namespace Welvoro.CoolSim.Comms
{
    public class AutoCoolRackRow : AutoCoolComponent
    {
        #region Properties

        public List<CoolSimForAutoCADRack> Racks { get; set; }

        public int RackCount
        {
            // Reads Racks directly, so Racks must be assigned before this is read. The constructor
            // does not assign it.
            get { return Racks.Count; }
        }

        /// <summary>
        /// Property to create access to the HeatLoad
        /// </summary>
        public double HeatLoad
        {
            get;
            set;
        }

        public FlowDirectionType FlowDirection
        {
            get;
            set;
        }
        #endregion

        #region Constructor
        public AutoCoolRackRow() : base("RackRow")
        {
            // Defaults: Name and Type are both RackRow, heat load is 1 and flow runs toward
            // negative X.
            this.Type = "RackRow";
            HeatLoad = 1;
            FlowDirection = FlowDirectionType.Negative_X;
            BoundsMax.Y = 1;
        }
        #endregion

        /// <summary>
        /// Returns a constant true, whatever the row holds.
        /// </summary>
        public bool IsContainerComponent()
        {
            return true;
        }
    }   //  class  AutoCoolRackRow : AutoCoolComponent
}   //  namespace  Welvoro.CoolSim.Comms

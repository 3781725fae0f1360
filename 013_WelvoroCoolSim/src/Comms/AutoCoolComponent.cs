/*
 * Base for auto-cool components. It adds an axis-aligned bounding box, held as two corner
 * triplets, to the name and type from AutoCoolComm.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Context;

namespace Welvoro.CoolSim.Comms
{
    public class AutoCoolComponent : AutoCoolComm
    {
        #region Properties
        public AutoCoolTripletComm BoundsMin
        {
            get;
            set;
        }

        public AutoCoolTripletComm BoundsMax
        {
            get;
            set;
        }
        #endregion
            #region Constructors
        /// <summary>
        /// Both constructors start every component as the unit box from (0,0,0) to (1,1,1).
        /// Subclasses then adjust single coordinates, such as BoundsMax.Y.
        /// </summary>
        public AutoCoolComponent(string name)
            :base(name)
        {
           BoundsMin = new AutoCoolTripletComm(0,0,0);
           BoundsMax = new AutoCoolTripletComm(1,1,1);
        }

        public AutoCoolComponent()
        {
            this.BoundsMin = new AutoCoolTripletComm(0, 0, 0);
            this.BoundsMax = new AutoCoolTripletComm(1, 1, 1);
        }        
        #endregion
    }
}

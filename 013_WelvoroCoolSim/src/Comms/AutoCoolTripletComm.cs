using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Context;

namespace Welvoro.CoolSim.Comms
{
    /// <summary>
    /// Class representing a triplelt comm to house x,y,z coordinatres for boundaries in AutoCoolComm class
    /// </summary>
    public class AutoCoolTripletComm
    {
        /// <summary>
        /// Constructor - Sets default values to 0,0,0
        /// </summary>
        public AutoCoolTripletComm()
        {
            // These are plain mutable doubles with no validation. They are used by components as a
            // shared reference, so changing one changes that bound in place.
            X = 0;
            Y = 0;
            Z = 0;
        }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="x"></param>
        /// <param name="y"></param>
        /// <param name="z"></param>
        public AutoCoolTripletComm(double x, double y, double z)
        {
            X = x;
            Y = y;
            Z = z;
        }

        #region Properties
        /// <summary>
        /// Accessor to the X coordinate
        /// </summary>
        public double X{get;set;}

        /// <summary>
        /// Accessor to the Y coordinate
        /// </summary>
        public double Y { get; set; }

        /// <summary>
        /// Accessor to the CoordinateZ
        /// </summary>
        public double Z { get; set; }
        #endregion
    }
}

/*
 * Geometry brick describing a turning vane by two triplet properties, the in and out directions.
 * Both are stored under string keys that the typed accessors read back.
 */
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Graphics.Geometry;

namespace Welvoro.CoolSim.Comms
{
    public class TurningVane : GeometryBrickComm
    {

        #region Overrides of CommBase

        /// <summary>
        /// Always reports false, and any assigned value is discarded.
        /// </summary>
        public override bool CanAddToLibrary
        {
            set { }
            get { return false; }
        }
        #endregion
        public virtual TripletComm InDirection
        {
            get { return (TripletComm)this["In Direction"]; }
        }

        public virtual TripletComm OutDirection
        {
            get { return (TripletComm)this["Out Direction"]; }
        }

        protected override string getBaseName()
        {
            return "Turning Vane";
        }

        public TurningVane()
        {
            Add("In Direction", new TripletComm());
            Add("Out Direction", new TripletComm());

            ContainerNotStoredInDB = false;
            // Names each X, Y and Z component of both directions, using the same keys added above.
            DatabaseOnlyFields = "In Direction.X,In Direction.Y,In Direction.Z,Out Direction.X,Out Direction.Y,Out Direction.Z";
        }
    }
}

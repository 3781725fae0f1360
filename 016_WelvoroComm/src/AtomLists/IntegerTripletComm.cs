using Welvoro.Comm;
using Welvoro.Comm.Atoms;

namespace Welvoro.Comm.AtomLists
{
    /// <summary>
    /// An integer triplet for describing any number of things, including a package or program
    /// version or a comparison.
    /// </summary>
    public class IntegerTripletComm : IntegerListComm
    {
        /// <summary>
        /// Virtual property for setting and getting the X value.
        /// </summary>
        public virtual IntegerComm X { get { return (IntegerComm)this["X"]; } }

        /// <summary>
        /// Virtual property for setting and getting the Y value.
        /// </summary>
        public virtual IntegerComm Y { get { return (IntegerComm)this["Y"]; } }

        /// <summary>
        /// Virtual property for setting and getting the Z value.
        /// </summary>
        public virtual IntegerComm Z { get { return (IntegerComm)this["Z"]; } }

        /// <summary>
        /// Constructor for the class.
        /// </summary>
        public IntegerTripletComm()
            : base()
        {
            // Major, Minor and SubMinor alias these three keyed atoms.
            this.Add("X", new IntegerComm());
            this.Add("Y", new IntegerComm());
            this.Add("Z", new IntegerComm());
        }

        /// <summary>
        /// An alias for x, useful for the major value in a version.
        /// </summary>
        public virtual IntegerComm Major { get { return X; } }

        /// <summary>
        /// An alias for y, useful for the minor value in a version.
        /// </summary>
        public virtual IntegerComm Minor { get { return Y; } }

        /// <summary>
        /// An alias for z, useful for the sub minor value in a version.
        /// </summary>
        public virtual IntegerComm SubMinor { get { return Z; } }
    }
}

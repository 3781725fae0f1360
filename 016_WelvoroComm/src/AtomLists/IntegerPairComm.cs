using Welvoro.Comm;
using Welvoro.Comm.Atoms;

namespace Welvoro.Comm.AtomLists
{
    /// <summary>
    /// A two-integer list whose X and Y are reached by key. Width and Height, and A and B, are
    /// aliases for the same two atoms.
    /// </summary>
    public class IntegerPairComm : IntegerListComm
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
        /// Constructor for the class.
        /// </summary>
        public IntegerPairComm()
            : base()
        {
            // The keys are fixed here and the accessors cast by name, so renaming a key breaks X
            // and Y.
            this.Add("X", new IntegerComm());
            this.Add("Y", new IntegerComm());
        }

        /// <summary>
        /// Property that gets the width of a rectangle. This is an alias for X.
        /// </summary>
        public virtual IntegerComm Width { get { return X; } }

        /// <summary>
        /// Property that gets the height of a rectangle. This is an alias for Y.
        /// </summary>
        public virtual IntegerComm Height { get { return Y; } }

        /// <summary>
        /// Property that gets the value of the first argument. This is an alias for X.
        /// </summary>
        public virtual IntegerComm A { get { return X; } }

        /// <summary>
        /// Property that gets the value of the second argument. This is an alias for Y.
        /// </summary>
        public virtual IntegerComm B { get { return Y; } }
    }
}

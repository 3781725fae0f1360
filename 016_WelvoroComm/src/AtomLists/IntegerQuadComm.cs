using Welvoro.Comm;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Context;
using System.Drawing;

namespace Welvoro.Comm.AtomLists
{
    /// <summary>
    /// A four-integer list of X, Y, Width and Height, with A to D as positional aliases.
    /// </summary>
    public class IntegerQuadComm : IntegerListComm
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
        /// Virtual property for setting and getting the Width value.
        /// </summary>
        public virtual IntegerComm Width { get { return (IntegerComm)this["Width"]; } }

        /// <summary>
        /// Virtual property for setting and getting the Height value.
        /// </summary>
        public virtual IntegerComm Height { get { return (IntegerComm)this["Height"]; } }

        /// <summary>
        /// Constructor for the class.
        /// </summary>
        public IntegerQuadComm()
            : base()
        {
            this.Add("X", new IntegerComm());
            this.Add("Y", new IntegerComm());
            this.Add("Width", new IntegerComm());
            this.Add("Height", new IntegerComm());
        }

        /// <summary>
        /// Property that gets the value of the first argument. This is an alias for X.
        /// </summary>
        public virtual IntegerComm A { get { return X; } }

        /// <summary>
        /// Property that gets the value of the second argument. This is an alias for Y.
        /// </summary>
        public virtual IntegerComm B { get { return Y; } }

        /// <summary>
        /// Property that gets the value of the third argument. This is an alias for Width.
        /// </summary>
        public virtual IntegerComm C { get { return Width; } }

        /// <summary>
        /// Property that gets the value of the fourth argument. This is an alias for Height.
        /// </summary>
        public virtual IntegerComm D { get { return Height; } }

        /// <summary>
        /// Determines the area of the rectangle specified by this class in pixels.
        /// </summary>
        /// <param name="context">The context in which to work.</param>
        /// <returns>The rectangle representation.</returns>
        public virtual Rectangle GetAsRectangle(ICommContext context)
        {
            return new Rectangle(A.Value, B.Value, C.Value, D.Value);
        }

        /// <summary>
        /// Subtracts component-wise, including size. For example, (10,10,5,5) minus (2,3,1,1) gives
        /// (8,7,4,4).
        /// </summary>
        public static IntegerQuadComm operator -(IntegerQuadComm c1, IntegerQuadComm c2)
        {
            IntegerQuadComm result = new IntegerQuadComm()
            {
                A = { Value = c1.A.Value - c2.A.Value },
                B = { Value = c1.B.Value - c2.B.Value },
                C = { Value = c1.C.Value - c2.C.Value },
                D = { Value = c1.D.Value - c2.D.Value }
            };
            return result;
        }
    }
}

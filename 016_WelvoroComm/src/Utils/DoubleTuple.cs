/*
 * Two-double counterpart of DoubleTriple. X and Y alias First and Second, the ...Object properties
 * return boxed copies for ICBPair, and serialization stores the fields under the names First and
 * Second.
 */
using System.Runtime.Serialization;
using System.Xml.Serialization;
using Welvoro.Comm.Base;
namespace Welvoro.Comm.Utils
{
    public struct DoubleTuple : ICBPair, ISerializable
	{
		public double First;
		public double Second;

        public double X { get { return First; } set { First = value; } }
        public double Y { get { return Second; } set { Second = value; } }

        public object FirstObject { get { return First; } }
        public object SecondObject { get { return Second; } }

        public DoubleTuple(double first, double second)
        {
            First = first; Second = second;
        }

        /// <summary>
        /// Reads back the names written by GetObjectData; this() zeroes both fields first.
        /// </summary>
        public DoubleTuple(SerializationInfo info, StreamingContext context)
            : this()
        {
            First = (double)info.GetValue("First", typeof(double));
            Second = (double)info.GetValue("Second", typeof(double));
        }
        public void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            info.AddValue("First", First);
            info.AddValue("Second", Second);
        }

        /// <summary>
        /// Comma-separated, current-culture output; for example, 3 and 4.5 give 3,4.5.
        /// </summary>
        public override string ToString()
        {
            return string.Format("{0},{1}", First, Second);
        }
	}
}

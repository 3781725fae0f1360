/*
 * Value type holding three doubles, with X, Y and Z as aliases of First, Second and Third. The
 * ...Object properties give boxed read-only views for ICBTriple. Custom serialization writes and
 * reads the fields under the names First, Second and Third.
 */
using System.Runtime.Serialization;
using System.Xml.Serialization;
using Welvoro.Comm.Base;
namespace Welvoro.Comm.Utils
{
    public struct DoubleTriple : ICBTriple, ISerializable
	{
		public double First;
		public double Second;
        public double Third;
		public double X { get { return First; } set { First = value; } }
		public double Y { get { return Second; } set { Second = value; } }
        public double Z { get { return Third; } set { Third = value; } }

		/// <summary>
		/// Each call boxes a copy of the field, so the returned object does not follow later
		/// changes.
		/// </summary>
		public object FirstObject { get { return First; } }
        public object SecondObject { get { return Second; } }
		public object ThirdObject { get { return Third; } }

        public DoubleTriple(double first, double second, double third)
        {
            First = first; Second = second; Third = third;
        }

        /// <summary>
        /// Serialization constructor. The names read here must match those written in
        /// GetObjectData, and this() zeroes the fields before they are set.
        /// </summary>
        public DoubleTriple(SerializationInfo info, StreamingContext context) : this()
        {
            First = (double)info.GetValue("First", typeof(double));
            Second = (double)info.GetValue("Second", typeof(double));
            Third = (double)info.GetValue("Third", typeof(double));
        }
        public void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            info.AddValue("First", First);
            info.AddValue("Second", Second);
            info.AddValue("Third", Third);
        }

        /// <summary>
        /// Formats with the current culture; for example, 1.5, 2 and 3 give 1.5,2,3 where the
        /// decimal separator is a point.
        /// </summary>
        public override string ToString()
        {
            return string.Format("{0},{1},{2}", First, Second, Third);
        }
	}
}

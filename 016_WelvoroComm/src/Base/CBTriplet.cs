/*
 * Carries three values of possibly different types through the same ICBTriple object view and
 * ISerializable round trip as the single-type triple, with no custom equality.
 */
using System.Runtime.Serialization;

namespace Welvoro.Comm.Base
{
	// Used to exchange 3 different types of values.
	public struct CBTriplet<T, U, V> : ICBTriple, ISerializable
	{
		public T First;
		public U Second;
		public V Third;

		#region Properties

		public object FirstObject { get { return First; } }
		public object SecondObject { get { return Second; } }
		public object ThirdObject { get { return Third; } }

		#endregion

		#region Constructors
		public CBTriplet(T first, U second, V third)
		{
			this.First = first;
			this.Second = second;
			this.Third = third;
		}

		/// <summary>
		/// Each key is read back with its own type argument, so the stored values must be
		/// convertible to T, U and V respectively.
		/// </summary>
		public CBTriplet(SerializationInfo info, StreamingContext context) : this()
		{
			this.First = (T)info.GetValue("First", typeof (T));
			this.Second = (U)info.GetValue("Second", typeof (U));
			this.Third = (V)info.GetValue("Third", typeof (V));
		}

		#endregion

		#region ISerializable Implementation

		public void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			info.AddValue("First", this.First);
			info.AddValue("Second", this.Second);
			info.AddValue("Third", this.Third);
		}

		#endregion

		#region ToString

		/// <summary>
		/// Output is "first, second, third", and null values come out as empty text.
		/// </summary>
		public override string ToString()
		{
			return string.Format("{0}, {1}, {2}", FirstObject, SecondObject, ThirdObject);
		}

		#endregion
	}
}

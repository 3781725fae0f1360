using System;
using System.Runtime.Serialization;

namespace Welvoro.Comm.Base
{
	/// <summary>
	/// Holds three values of one type; unlike the mixed-type triplet it defines equality, comparing
	/// each position in turn.
	/// </summary>
	public struct CBTriple<T> : ICBTriple, ISerializable
	{
		public T First;
		public T Second;
		public T Third;

		#region Properties

		public object FirstObject { get { return First; } }
		public object SecondObject { get { return Second; } }
		public object ThirdObject { get { return Third; } }

		#endregion

		#region Constructors

		public CBTriple(T first, T second, T third)
		{
			this.First = first;
			this.Second = second;
			this.Third = third;
		}

		public CBTriple(SerializationInfo info, StreamingContext context) : this()
		{
			// Keys must match the names written in GetObjectData or restoring throws.
			this.First = (T)info.GetValue("First", typeof (T));
			this.Second = (T)info.GetValue("Second", typeof (T));
			this.Third = (T)info.GetValue("Third", typeof (T));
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

		#region Equality & ToString

		public static bool operator ==(CBTriple<T> a, CBTriple<T> b)
		{
			// Only First is checked for IComparable; if it is not, two holders are never equal,
			// even to themselves.
			if (!(a.First is IComparable)) return false;
				IComparable a1 = (IComparable)a.First, a2 = (IComparable)a.Second, a3 = (IComparable)a.Third;
				IComparable b1 = (IComparable)b.First, b2 = (IComparable)b.Second, b3 = (IComparable)b.Third;

				// All three positions must compare as zero; the cast of each value throws if it is
				// not IComparable.
				return (a1.CompareTo(b1) == 0) && (a2.CompareTo(b2) == 0) && (a3.CompareTo(b3) == 0);
			}

		public static bool operator !=(CBTriple<T> a, CBTriple<T> b)
		{
			return (! (a == b));
		}

		public override bool Equals(object obj)
		{
			if (obj is CBTriple<T>)
				return this == (CBTriple<T>) obj;
			
			// Any other type falls back to the default struct comparison.
			return base.Equals(obj);
		}

		public override int GetHashCode()
		{
			return base.GetHashCode();
		}

		public string ToString()
		{
			return string.Format("{0}, {1}, {2}", FirstObject, SecondObject, ThirdObject);
		}

		#endregion
	}
}

/*
 * Holds three values of one type, exposes them as objects through ICBTriple, and round-trips
 * through ISerializable under the keys First, Second and Third. Equality compares the three
 * positions pairwise, preferring IComparable over Equals.
 */
using System;
using System.Runtime.Serialization;

namespace Welvoro.Comm.Base
{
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

		/// <summary>
		/// Rebuilds a triple written by GetObjectData; the key names here must match those added
		/// there, or GetValue throws.
		/// </summary>
		public CBTriple(SerializationInfo info, StreamingContext context) : this()
		{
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
			// Each position is compared in turn; nulls are equal only to nulls.
				// All three positions must compare as equal.
				return Same(a.First, b.First) && Same(a.Second, b.Second) && Same(a.Third, b.Third);
			}

		/// <summary>
		/// Two nulls are equal and one null is not; otherwise IComparable.CompareTo decides, so for
		/// double, NaN against NaN gives 0 and counts as equal; Equals is the fallback for types
		/// without IComparable.
		/// </summary>
		private static bool Same(T x, T y)
		{
			if (x == null || y == null) return x == null && y == null;
			IComparable c = x as IComparable;
			if (c != null) return c.CompareTo(y) == 0;
			return x.Equals(y);
		}

		public static bool operator !=(CBTriple<T> a, CBTriple<T> b)
		{
			return (! (a == b));
		}

		public override bool Equals(object obj)
		{
			if (obj is CBTriple<T>)
				return this == (CBTriple<T>) obj;
			
			return base.Equals(obj);
		}

		public override int GetHashCode()
		{
			return base.GetHashCode();
		}

		/// <summary>
		/// Formats as "a, b, c", with any null position shown as empty text.
		/// </summary>
		public override string ToString()
		{
			return string.Format("{0}, {1}, {2}", FirstObject, SecondObject, ThirdObject);
		}

		#endregion
	}
}

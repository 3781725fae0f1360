/*
 * Two-position counterpart of the single-type triple: it holds a pair of T, exposes both as
 * objects through ICBPair, and serializes under the keys First and Second.
 */
using System.Runtime.Serialization;

namespace Welvoro.Comm.Base
{
	public struct CBTuple<T> : ICBPair, ISerializable
	{
		public T First;
		public T Second;

		#region Properties

		public object FirstObject { get { return First; } }
		public object SecondObject { get { return Second; } }

		#endregion

		#region Constructors

		public CBTuple(T first, T second)
		{
			this.First = first;
			this.Second = second;
		}

		/// <summary>
		/// Reads the keys that GetObjectData writes, and a missing key makes GetValue throw
		/// SerializationException.
		/// </summary>
		public CBTuple(SerializationInfo info, StreamingContext context) : this()
		{
			this.First = (T)info.GetValue("First", typeof (T));
			this.Second = (T)info.GetValue("Second", typeof (T));
		}

		#endregion

		#region ISerializable Implementation

		public void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			info.AddValue("First", this.First);
			info.AddValue("Second", this.Second);
		}

		#endregion

		#region ToString

		/// <summary>
		/// Formats as "first, second", with null shown as empty text.
		/// </summary>
		public override string ToString()
		{
			return string.Format("{0}, {1}", FirstObject, SecondObject);
		}

		#endregion
	}
}

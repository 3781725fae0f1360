/*
 * A four-value struct with public typed fields, each also readable as an object. It serializes
 * through ISerializable under the keys First, Second, Third and Fourth, and the deserialization
 * constructor reads those same keys back. ToString lists the four values separated by commas.
 */
#region Using directives

using System.Runtime.Serialization;

#endregion

namespace Welvoro.Comm.Base {
    public struct CBQuadlet<T, U, V, W> : ICBQuadlet,ISerializable {
        public T First;
        public U Second;
        public V Third;
        public W Fourth;

        //where each of these values is an atom, return the state value
        public object FirstObject {
            get { return First; }
        }
        public object SecondObject {
            get { return Second; }
        }
        public object ThirdObject {
            get { return Third; }
        }
        public object FourthObject {
            get { return Fourth; }
        }
        public CBQuadlet(T first, U second, V third, W fourth) {
            First = first;
            Second = second;
            Third = third;
            Fourth = fourth;
        }

		/// <summary>
		/// Reads the four keys written by GetObjectData and casts each to its type parameter; a
		/// missing key makes GetValue throw.
		/// </summary>
		public CBQuadlet(SerializationInfo info, StreamingContext context)
        {
            this = new CBQuadlet<T, U, V, W>();
            this.First = (T)info.GetValue("First", typeof(T));
            this.Second = (U)info.GetValue("Second", typeof(U));
            this.Third = (V)info.GetValue("Third", typeof(V));
            this.Fourth = (W)info.GetValue("Fourth", typeof(W));
        }

		public void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            info.AddValue("First", this.First);
            info.AddValue("Second", this.Second);
			info.AddValue("Third", this.Third);
			info.AddValue("Fourth", this.Fourth);
        }

        public override string ToString() {
            // Example: (1, "a", 2, true) gives "1, a, 2, True".
            return string.Format("{0}, {1}, {2}, {3}", FirstObject, SecondObject, ThirdObject, FourthObject);
        }
    }
}

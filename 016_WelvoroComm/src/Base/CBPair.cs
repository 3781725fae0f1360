/*
 * A two-value struct with public typed fields that can also be read as objects. It round-trips
 * through ISerializable under the keys First and Second, and ToString joins both with a comma, as
 * in "1, a".
 */
#region Using directives

using System.Runtime.Serialization;

#endregion

namespace Welvoro.Comm.Base {
    public struct CBPair<T,V>:ICBPair, ISerializable{
        public T First;
        public V Second;
        
        public object FirstObject
        {
	        get { return First;}
        }
        public object SecondObject {
        	get { return Second; }
        }

        public CBPair(T first, V second) {
            First = first;
            Second = second;
        }
        /// <summary>
        /// Deserialization constructor that reads back the two keys written by GetObjectData and
        /// casts each to its type parameter.
        /// </summary>
        public CBPair(SerializationInfo info, StreamingContext context)
        {
            this = new CBPair<T, V>();
            this.First = (T)info.GetValue("First", typeof(T));
            this.Second = (V)info.GetValue("Second", typeof(V));
        }

        public void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            info.AddValue("First", this.First);
            info.AddValue("Second", this.Second);

        }

        public override string ToString() {
            return string.Format("{0}, {1}", FirstObject, SecondObject);
        }
    }
}

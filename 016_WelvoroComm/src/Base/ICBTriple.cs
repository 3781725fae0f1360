/*
 * Declares a serializable three-member tuple with getter-only object properties; implementers must
 * also supply ISerializable.GetObjectData.
 */
namespace Welvoro.Comm.Base
{
    using System.Runtime.Serialization;
    using System.Security.Permissions;
    
    public interface ICBTriple : ISerializable
    {
        object FirstObject { get; }
        object SecondObject { get; }
        object ThirdObject { get; }
    }
}

/*
 * Declares a serializable four-member tuple whose members are read through getter-only properties
 * typed object, so callers cast each one.
 */
namespace Welvoro.Comm.Base
{
    using System.Runtime.Serialization;
    using System.Security.Permissions;
    
    public interface ICBQuadlet : ISerializable
    {
        object FirstObject { get; }
        object SecondObject { get; }
        object ThirdObject { get; }
        object FourthObject { get; }
    }

}

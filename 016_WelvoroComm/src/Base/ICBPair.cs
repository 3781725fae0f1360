/*
 * Declares a serializable pair whose two members are exposed read-only as object.
 */
namespace Welvoro.Comm.Base
{
    using System.Runtime.Serialization;
    using System.Security.Permissions;

    public interface ICBPair : ISerializable
    {
        object FirstObject { get; }
        object SecondObject { get; }
    }
}

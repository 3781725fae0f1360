namespace Welvoro.Comm.Base
{
    using System.Runtime.Serialization;
    using System.Security.Permissions;
    using Welvoro.Comm.Support;
    using Welvoro.Comm.Support.StringFormats;
    
    /// <summary>
    /// Three values read as plain objects, saved and restored through ISerializable.
    /// </summary>
    public interface ICBTriple : ISerializable
    {
        object FirstObject { get; }
        object SecondObject { get; }
        object ThirdObject { get; }
    }
}

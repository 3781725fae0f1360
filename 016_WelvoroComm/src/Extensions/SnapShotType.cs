/*
 * Kinds of snapshot; Undefined is 0 and so is the default.
 */
namespace Welvoro.Comm.Extensions
{
    public enum SnapShotType { Undefined, StateChange, Add, Remove, AddVirtual, RemoveVirtual, PropertyValueList }
}

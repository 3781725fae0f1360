/*
 * Lists pump kinds: condensor type, chiller type, and Unknown.
 */
namespace Welvoro.Comm.Graphics.Geometry
{
    public enum PumpType
    {
        CondensorTypePump,
        ChillerTypePump,
        Unknown
    }
}

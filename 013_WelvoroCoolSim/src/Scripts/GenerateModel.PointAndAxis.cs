/*
 * Helpers that read per-axis values from a dynamic geometry communication object.
 */
using Welvoro.Comm.Utils;


namespace Welvoro.CoolSim.Scripts
{
    public partial class GenerateModel : CompiledScriptEntry
    {
        // Utility functions to access geometry communication parameters
#region Communication parameter utility functions

        private static double GetPoint2(dynamic geomComm, int index)
        {
            // Translation plus half the size on that axis, e.g. translation 2 and size 4 give 4.
            return geomComm.Transform.Translation[index].Value + geomComm.Size[index].Value * 0.5;
        }

        private static int Axis(int index)
        {
            // Wraps negative indices by adding 3, e.g. -1 gives 2.
            return index >= 0 ? index : index + 3;
        }
#endregion //Communication parameter utility functions
    }
}

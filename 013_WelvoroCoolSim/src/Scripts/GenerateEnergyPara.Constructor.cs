/*
 * Declares an empty parameterless constructor for the GenerateEnergyPara script entry.
 */
using Welvoro.Comm.Utils;


namespace Welvoro.CoolSim.Scripts
{
    public partial class GenerateEnergyPara : CompiledScriptEntry
    {
        public GenerateEnergyPara()
        {

        }
    }
}

using Welvoro.Comm.Utils;
namespace Welvoro.CoolSim.Scripts
{
public partial class BlockEditorApply : CompiledScriptEntry
    {
        /// <summary>
        /// Public and parameterless, and it does no setup of its own.
        /// </summary>
        public BlockEditorApply()
        {
        }
    }
}

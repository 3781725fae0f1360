using Welvoro.Comm.Utils;


namespace Welvoro.CoolSim.Scripts
{
    public partial class CracEditorValidate : CompiledScriptEntry
    {
        /// <summary>
        /// Public parameterless constructor for the entry loaded by its registered name.
        /// </summary>
        public CracEditorValidate()
        {
        }
    }
}

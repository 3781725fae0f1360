/*
 * Extends MacroComm without adding behaviour: InitializeMacro only hands the context on to the
 * base implementation, so all macro setup is inherited.
 */
using Welvoro.Comm.Base;
using System.Xml.Serialization;
using Welvoro.Comm.Guids;
using Welvoro.Comm.Context;

namespace Welvoro.CoolSim.Extensions
{
    public class CoolSimMacroComm : MacroComm
    {
        public override void InitializeMacro(ICommContext context)
        {
            base.InitializeMacro(context);
        }
    }
}

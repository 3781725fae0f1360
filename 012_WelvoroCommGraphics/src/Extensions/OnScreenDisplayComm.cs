using Welvoro.Comm.VarietySources;
using Welvoro.Comm.VarietyCases;
using Welvoro.Varieties;
using Welvoro.Types;
using Welvoro.Comm.Varieties;
using Welvoro.Comm.Base;
using Welvoro.Comm.Trees;
using Welvoro.Comm.VarietyTargets;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Messaging;
using Welvoro.Comm.Messaging.Outputs;
using Welvoro.Comm.Inputs;
using Welvoro.Comm.Files;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Containers;

namespace Welvoro.Comm.Graphics.Extensions
{
    /// <summary>
    /// Document type for an on-screen display, with no members of its own beyond DocumentComm.
    /// </summary>
    public class OnScreenDisplayComm : DocumentComm
    {
        public OnScreenDisplayComm()
        {
        }
    }

}

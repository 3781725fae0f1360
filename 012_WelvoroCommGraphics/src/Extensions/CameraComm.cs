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
    /// Document type for a camera; it adds no members of its own to DocumentComm.
    /// </summary>
    public class CameraComm : DocumentComm
    {
        public CameraComm()
        {
        }
    }

}

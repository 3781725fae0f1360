/*
 * Declares an execution container with no members of its own; its constructor only calls the base
 * constructor, so all behaviour comes from ExecutionContainer.
 */
using Welvoro.CoolSimRSFLib;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.DataComms;

using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;

namespace Welvoro.CoolSim.ExecutionContainers
{
    public class GraphicsObjectExecutionContainer : ExecutionContainer
    {
        public GraphicsObjectExecutionContainer()
            : base()
        {
        }
    }
}

/*
 * Declares a handler signature that receives a sender and command event arguments.
 */
using Welvoro.Comm.Commands;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    public delegate void ProfilingInfo(
        object sender,
        CommandEventArgs args);
}

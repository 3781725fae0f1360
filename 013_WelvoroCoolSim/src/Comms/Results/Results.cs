/*
 * Declares three results types with no members of their own: a simple container, plus data and
 * view documents. The data and view documents take their behavior from DocumentComm and are marked
 * with the CoolSim results interfaces.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Extensions;

namespace Welvoro.CoolSim.Comms.Results
{
    public class ResultsContainerComm : Welvoro.Comm.Containers.SimpleContainerComm
    {
    }

    public class ResultsDataComm : Welvoro.Comm.Containers.DocumentComm, Welvoro.CoolSim.Interfaces.IResultsDataComm
    {
    }

    public class ResultsViewComm : Welvoro.Comm.Containers.DocumentComm, Welvoro.CoolSim.Interfaces.IResultsViewComm
    {
    }
}

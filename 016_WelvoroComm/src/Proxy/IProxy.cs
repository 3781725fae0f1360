/*
 * Proxy with a settable target, which may be any ICommBase.
 */
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Proxy
{
    public interface IProxy
    {
        ICommBase Target { get; set; }
    }
}

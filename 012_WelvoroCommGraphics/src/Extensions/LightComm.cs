/*
 * Declares LightComm, a DocumentComm subtype with only an empty constructor.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Containers;

namespace Welvoro.Comm.Graphics.Extensions
{
    public class LightComm : DocumentComm
    {
        public LightComm()
        {
        }
    }

}

/*
 * Declares OnScreenDisplayComm, a DocumentComm subtype that adds nothing beyond an empty
 * constructor.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Containers;

namespace Welvoro.Comm.Graphics.Extensions
{
    public class OnScreenDisplayComm : DocumentComm
    {
        public OnScreenDisplayComm()
        {
        }
    }

}

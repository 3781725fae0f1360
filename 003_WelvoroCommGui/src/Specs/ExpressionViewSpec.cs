/*
 * A ContainerComm that adds no members of its own; all of its behaviour comes from ContainerComm.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Gui.Interfaces;

namespace Welvoro.Comm.Gui.Specs
{
    public class ExpressionViewSpec: ContainerComm
    {
        #region Constructors
        public ExpressionViewSpec()
        {
        }
        #endregion Constructors
    }
}

/*
 * Abstract container base that can be built unnamed or with a name set at construction; adds
 * nothing else.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Containers
{
    public abstract class PropertyContainerComm : ContainerComm, IPropertyContainerComm
    {
        #region ctors

        public PropertyContainerComm()
        {
        }

        public PropertyContainerComm(string name)
        {
            this.Name = name;
        }
        #endregion

    }

   
}

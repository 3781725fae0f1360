/*
 * Public counterpart to the internal CommBaseProxy, implementing the same IProxy Target property
 * typed as ICommBase but keeping no field of its own.
 */
using Welvoro.Comm.Base;
using System;

namespace Welvoro.Comm.Proxy
{
    public class ImageWinProxy : IProxy
    {
        #region properties

        public ICommBase Target
        {
            get
            {
                throw new NotImplementedException();
            }
            set
            {
                throw new NotImplementedException();
            }
        }

        #endregion
    }
}

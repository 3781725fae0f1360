using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Resources;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Comms
{
    /// <summary>
    /// Class holding a string value for the AutoCoolComm classes.
    /// </summary>
public class AutoCoolStringComm : AutoCoolComm
    {
        /// <summary>
        /// Constructor
        /// </summary>
        public AutoCoolStringComm()
            : base()
        { }

        /// <summary>
        /// Property to create access to Value
        /// </summary>
        public string Value
        {
            get;
            set;
        }
    }
}

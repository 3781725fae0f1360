using System;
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
    /// This is the base description for the simple component types. Derived types overwrite Type
    /// with their own tag.
    /// </summary>
    public class AutoCoolComm
    {
        /// <summary>
        ///  The name of the object
        /// </summary>
        public string Name
        {
           get;
           set;
        }

        /// <summary>
        /// The Type of the object
        /// </summary>
        public string Type
        {
            get;
            set;
        }
        /// <summary>
        /// Constructor
        /// </summary>
        public AutoCoolComm()
        {
            // These are the defaults for an unnamed component.
            this.Name ="Empty";
            this.Type = "Component";
        }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="name"></param>
        public AutoCoolComm(string name)
        {
            this.Name = name;
            this.Type = "Component";
        }
    }
}

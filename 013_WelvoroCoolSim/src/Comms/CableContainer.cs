using System;
using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Graphics.Base;

namespace Welvoro.CoolSim.Comms
    {
    /// <summary>
    /// Container storing Cutout.
    /// </summary>
    public class CableContainer : GeometryContainer
        {
        /// <summary>
        /// Constructor.
        /// </summary>
        public CableContainer()
            {
            // The icon for cable cutouts.
            SmallIconResource = "Cable_Cutout_Button_48x48.png";
            }

        /// <summary>
        /// Gets the type of the objects in the group container.
        /// </summary>
        /// <returns>The object type as a C# Type object.</returns>
        public override Type GetGroupType()
            {
            // The type of the objects this container holds is Cutout, even though the class is
            // named for cables.
            return typeof(Cutout);
            }
        }
    }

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
    /// Container storing IBlock.
    /// </summary>
    public class BlockContainer : GeometryContainer
        {
        /// <summary>
        /// Constructor.
        /// </summary>
        public BlockContainer()
            {
            // This container sets no document types, unlike the baffle and chiller containers.
            SmallIconResource = "blocksbtn.png";
            }

        /// <summary>
        /// Gets the type of the objects in the group container.
        /// </summary>
        /// <returns>The object type as a C# Type object.</returns>
        public override Type GetGroupType()
            {
            // The group type is the IBlock interface, so any class that implements IBlock can be
            // grouped here, not only Block.
            return typeof(IBlock);
            }
        }
    }

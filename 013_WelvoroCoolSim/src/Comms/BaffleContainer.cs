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
    /// Container storing Baffle.
    /// </summary>
    public class BaffleContainer : GeometryContainer
        {
        /// <summary>
        /// Constructor.
        /// </summary>
        public BaffleContainer()
            {
            // The container shows this icon in its own button.
            SmallIconResource = "bafflebtn.png";
            // Registers "Baffle" as a document type that this container accepts.
            m_documentTypes.Add("Baffle");
            }

        /// <summary>
        /// Gets the type of the objects in the group container.
        /// </summary>
        /// <returns>The object type as a C# Type object.</returns>
        public override Type GetGroupType()
            {
            // Tells the group container which object type it holds; this has to stay in step with
            // the document type added in the constructor.
            return typeof(Baffle);
            }
        }
    }

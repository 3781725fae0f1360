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
    /// Container storing chillers.
    /// </summary>
    internal class ChillerContainer : GeometryContainer
        {
        /// <summary>
        /// Constructor.
        /// </summary>
        public ChillerContainer()
            {
            // Shares the chiller's icon.
            SmallIconResource = "chiller_button48x48.png";

            // Registers "Chiller" as a document type, to match GetGroupType.
            m_documentTypes.Add("Chiller");
            }

        /// <summary>
        /// Gets the type of the objects in the group container.
        /// </summary>
        /// <returns>The object type as a C# Type object.</returns>
        public override Type GetGroupType()
            {
            // The group type must agree with the document type registered above.
            return typeof(Chiller);
            }
        }
    }

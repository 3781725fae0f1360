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
    /// Container storing cooling towers.
    /// </summary>
    internal class CoolingTowerContainer : GeometryContainer
        {
        /// <summary>
        /// Constructor.
        /// </summary>
        public CoolingTowerContainer()
            {
            SmallIconResource = "CoolingTower_Button_42x67.png";

            m_documentTypes.Add("CoolingTower");
            }

        /// <summary>
        /// Gets the type of the objects in the group container.
        /// </summary>
        /// <returns>The object type as a C# Type object.</returns>
        public override Type GetGroupType()
            {
            return typeof(CoolingTower);
            }
        }
    }

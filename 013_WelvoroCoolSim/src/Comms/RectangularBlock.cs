/*
 * A general block: it keeps all of the base block's behavior and changes only the defaults set
 * when it is built.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Atoms;
namespace Welvoro.CoolSim.Comms
{
    /// <summary>
    /// A Rectangular Block object.
    ///</summary>
    //================================================================================================//
    public class RectangularBlock : RectangularBlockBase
    {
        public RectangularBlock()
        {
            SmallIconResource = "blocksrectangularbtn.png";
            m_blockType = BlockTypes.General;
            // The base constructor runs first, so these values replace its defaults; this list
            // leaves out General and Beam.
            m_availableBlockTypes = "Plenum,Column,Ceiling,InRoom,CableTrayOH,CableTrayUF";
        }
    }
}

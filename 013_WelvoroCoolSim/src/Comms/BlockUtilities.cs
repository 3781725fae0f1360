/*
 * Maps integer codes to BlockTypes values, both directly and as an extension method on IBlock.
 */
using Welvoro.Comm;
using Welvoro.Comm.Containers;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.CoolSim.Comms;

namespace Welvoro.CoolSim.Comms
    {
    public static class BlockUtilities
        {
        /// <summary>
        /// Codes 0 to 5 map to General, Plenum, Column, Beam, CableTrayOH and CableTrayUF; 6 and
        /// any other value, such as -1 or 42, give NotSpecified.
        /// </summary>
        public static BlockTypes GetBlockTypeFromInteger(int blockType)
            {
            switch (blockType)
                {
                case 0:
                    return BlockTypes.General;
                case 1:
                    return BlockTypes.Plenum;
                case 2:
                    return BlockTypes.Column;
                case 3:
                    return BlockTypes.Beam;
                case 4:
                    return BlockTypes.CableTrayOH;
                case 5:
                    return BlockTypes.CableTrayUF;
                case 6:
                    return BlockTypes.NotSpecified;
                }
            return BlockTypes.NotSpecified;
            }

        /// <summary>
        /// The block it extends is not used, only the integer is forwarded, so
        /// block.ConvertBlockType(2) returns Column whatever the block is.
        /// </summary>
        public static BlockTypes ConvertBlockType(this IBlock block, int blockType)
            {
            return GetBlockTypeFromInteger(blockType);
            }
        }
    }

/*
 * Holds tile rows as geometry children and builds a text report of them, one row at a time.
 */
using System;
using System.Text;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Geometry;


namespace Welvoro.CoolSim.Comms
{
    /// <summary>
    /// Container documents containing tile row data
    /// </summary>
    public class TileRowContainer : GeometryContainer
    {
        #region Overrides of ContainerComm

        public override Type GetGroupType()
        {
            return typeof(TileRow);
        }

        #endregion
        #region Public Methods

        [LaunchableMethod("TileContainer")]
        public virtual string GetInfo(ICommContext context)
        {
            StringBuilder sb = new StringBuilder();

            // Each row contributes a header with its name and individual tile specification,
            // followed by its tiles' own info text. With no rows the result is an empty string.
            foreach (TileRow tileRow in GetCommChildren<TileRow>(false))
            {
                sb.AppendFormat("\nTileRow: {0} - {1}\n", tileRow.Name, tileRow.IndividualTileSpecification);
                sb.Append(tileRow.Tiles.GetInfo(context));
            }

            return sb.ToString();
        }
        #endregion
    }
}

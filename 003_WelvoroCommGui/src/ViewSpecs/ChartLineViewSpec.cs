/*
 * Holds a chart line's data as a ChartLineComm child created on demand, and accepts no other kind
 * of child; the label is cleared at construction.
 */
using System.Windows.Forms;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Guids;
using Welvoro.Comm.Gui.Interfaces;


namespace Welvoro.Comm.Gui.ViewSpecs
{
    /*==========================================================================
     * CLASS ChartLineViewSpec
     */
    public class ChartLineViewSpec : NullProxyViewSpec
    {
        #region Protected fields ================================================
        #endregion ==============================================================

        #region Constructors ====================================================
        public ChartLineViewSpec() : base()
        {
            this.Label = "";
        }
        #endregion

        #region Methods =========================================================
        /// <summary>
        /// Rejects every child that is not a ChartLineComm, whatever else it is.
        /// </summary>
        public override bool CanAddObject( ICommBase itemComm )
        {
            return ( itemComm is ChartLineComm );
        }

        /// <summary>
        /// Returns the first ChartLineComm child found; when there is none, it creates one named
        /// LineData, adds it to this spec and returns it, so callers never get null.
        /// </summary>
        public virtual ChartLineComm GetChartLineData()
        {
            var data = GetCommChildren<ChartLineComm>( false );
            if ( data.Count > 0 )
                return data[0];
            else
            {
                var cd = new ChartLineComm();
                cd.Name = "LineData";
                Add( cd );
                return cd;
            }
        }
        #endregion
    }
}

/*
 * Color picker spec that exchanges a list of doubles between its proxy and a ColorComm found by
 * the data lookup. Both overrides replace the AtomViewSpec logic entirely: no base call, no buddy
 * fallback and no LastRawValue update. Any bound object other than a ColorComm is ignored.
 */
using System.Windows.Forms;
using Welvoro.Comm.Gui.Interfaces;
using System.Collections.Generic;

using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Guids;

/*==========================================================================
 * NAMESPACE ViewSpec
 */
namespace Welvoro.Comm.Gui.ViewSpecs
{
    public class ColorPickerViewSpec : AtomViewSpec<List<double>>
	{
        public ColorPickerViewSpec() : base()
        {
            m_type = ControlTypes.ColorPicker;
        }
        #region Overrides ====================================================
        protected override void applyValues( ICommContext context )
        {
            // Writes only when the proxy is typed for List<double>; the list the proxy returns is
            // assigned to Values.
            if( ControlProxy is IValue<List<double>> )
            {
                context.CurrentNode = this;
       		    List<ICommBase> l = GetData(context);
        		if ( l.Count > 0 && l[0] is ColorComm )
                {
                    ( (ColorComm)l[0] ).Values = ( (IValue<List<double>>)ControlProxy ).Value;
                }
            }
        }

        protected override void refreshValues( ICommContext context )
        {
            context.CurrentNode = this;
            List<ICommBase> l = GetData(context);
            if ( l.Count > 0 && l[0] is ColorComm )
            {
                // The color's Values list goes straight into the proxy's typed Value, with no
                // comparison against the current control value.
                ColorComm color = (ColorComm)l[0];
                ( (IValue<List<double>>)ControlProxy ).Value = color.Values;
            }
        }
		#endregion
	}
}

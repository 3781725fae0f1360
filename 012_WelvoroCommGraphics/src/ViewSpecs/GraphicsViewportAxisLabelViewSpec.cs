/*
 * Holds the labelling settings for one axis of a graphics viewport and refreshes them from the
 * parent's data. On each refresh it asks the parent view spec for its data. When that yields a
 * single axis-label component, it copies the X-axis or the Z-axis count, label style, start,
 * spacing and labels into its own properties, then runs the base refresh. An empty rebuild
 * override makes rebuilding a no-op.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;

using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Extensions;
using ammb = Welvoro.Comm.Base;
using ammc = Welvoro.Comm.Containers;
using ammg = Welvoro.Comm.Gui.Interfaces;
using ammvs = Welvoro.Comm.Gui.ViewSpecs;
using amme = Welvoro.Comm.Extensions;

namespace Welvoro.Comm.Graphics.ViewSpecs
{
    public class GraphicsViewportAxisLabelViewSpec : NullProxyViewSpec
    {        
        private bool m_isNumericLabel;
        private bool m_isReversedOrder;
        /// <summary>
        /// Selects which axis refreshValues reads: true for X, false for Z, with no Y branch.
        /// </summary>
        private bool m_isXDirection;

        /// <summary>
        /// Not set by refreshValues; keeps whatever value was assigned through StartAtIndex.
        /// </summary>
        private int m_startAt;
        private int m_numLabels;

        private double m_startOffset;
        private double m_spacingOffset;

        private List<string> m_labels;

        [StateProperty(FieldTypes.Integer)]
        [Category("GraphicsViewportAxisLabelViewSpec")]
        [Description(".")]
        public virtual int NumberOfLabels { get { return m_numLabels; } set { m_numLabels = value; } }        
        
        [StateProperty(FieldTypes.Integer)]
        [Category("GraphicsViewportAxisLabelViewSpec")]
        [Description(".")]
        public virtual int StartAtIndex { get { return m_startAt; } set { m_startAt = value; } }

        [StateProperty(FieldTypes.Boolean)]
        [Category("GraphicsViewportAxisLabelViewSpec")]
        [Description(".")]
        public virtual bool IsNumericLabel { get { return m_isNumericLabel; } set { m_isNumericLabel = value; } }

        [StateProperty(FieldTypes.Boolean)]
        [Category("GraphicsViewportAxisLabelViewSpec")]
        [Description(".")]
        public virtual bool IsXDirection { get { return m_isXDirection; } set { m_isXDirection = value; } }

        [StateProperty(FieldTypes.Boolean)]
        [Category("GraphicsViewportAxisLabelViewSpec")]
        [Description(".")]
        public virtual bool IsReversedOrder { get { return m_isReversedOrder; } set { m_isReversedOrder = value; } }

        [StateProperty(FieldTypes.Double)]
        [Category("GraphicsViewportAxisLabelViewSpec")]
        [Description(".")]
        public virtual double StartingOffset { get { return m_startOffset; } set { m_startOffset = value; } }

        [StateProperty(FieldTypes.Double)]
        [Category("GraphicsViewportAxisLabelViewSpec")]
        [Description(".")]
        public virtual double SpacingOffset { get { return m_spacingOffset; } set { m_spacingOffset = value; } }

        /// <summary>
        /// Holds the list returned by the axis component as-is; unlike the other properties it
        /// carries no StateProperty attribute.
        /// </summary>
        public virtual List<string> Labels { get { return m_labels; } set { m_labels = value; } }
        
        protected override void refreshValues(ICommContext context)
        {
            // Parent must be a non-null IViewSpec or the cast fails; its data is used only when it
            // is exactly one IAxisLabelsComm, otherwise every property keeps its previous value.
            var components = ((IViewSpec)Parent).GetData(context);
            if (components.Count == 1 && components[0] is IAxisLabelsComm)
            {
                var axis = (IAxisLabelsComm)components[0];
             
                if (IsXDirection)
                {
                    NumberOfLabels = axis.GetXAxisCount();
                    // Label style splits into two flags: Integer gives numeric, AlphabetReverse
                    // gives reversed, IntegerReverse gives both, and any other type leaves both
                    // false.
                    IsNumericLabel = axis.XAxisLabelType == AxisLabelType.Integer
                        || axis.XAxisLabelType == AxisLabelType.IntegerReverse;
                    IsReversedOrder = axis.XAxisLabelType == AxisLabelType.AlphabetReverse
                        || axis.XAxisLabelType == AxisLabelType.IntegerReverse;
                    StartingOffset = axis.GetXAxisStart();
                    SpacingOffset = axis.GetXAxisSpacing();
                    Labels = axis.GetXAxisLabels();
                }
                else
                {
                    // Any spec that is not X-direction reads the Z axis, with the same flag rules
                    // as the X branch.
                    NumberOfLabels = axis.GetZAxisCount();
                    IsNumericLabel = axis.ZAxisLabelType == AxisLabelType.Integer
                        || axis.ZAxisLabelType == AxisLabelType.IntegerReverse;
                    IsReversedOrder = axis.ZAxisLabelType == AxisLabelType.AlphabetReverse
                        || axis.ZAxisLabelType == AxisLabelType.IntegerReverse;
                    StartingOffset = axis.GetZAxisStart();
                    SpacingOffset = axis.GetZAxisSpacing();
                    Labels = axis.GetZAxisLabels();
                }
            }
            // The base refresh runs whether or not axis data was found.
            base.refreshValues(context);
        }

        /// <summary>
        /// Empty override, so rebuilding this spec does nothing instead of running the base
        /// rebuild.
        /// </summary>
        protected override void rebuild(ICommContext context)
        {

        }
    }
}

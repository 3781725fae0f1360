/*
 * Describes one line series of a chart: its label, line and marker width, visibility, line and
 * marker style, three named colours and the list of points. Scalar settings sit in private fields
 * behind StateProperty-tagged properties. The colours and the point list are child nodes that the
 * constructor adds under fixed names and that the read-only getters fetch by those names.
 */
using System;
using System.ComponentModel;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Guids
{
    public class ChartLineComm : Containers.DocumentComm
    {
        [StateProperty(FieldTypes.Text)]
        [Category("ChartLineComm")]
        [Description("Tooltip for the control.")]
        public virtual string Label
        {
            get
            {
                return m_label;
            }
            set
            {
                m_label = value;
            }
        }

        /// <summary>
        /// Starts at 1, and no range check is made, so zero or negative widths are stored as given.
        /// </summary>
        [StateProperty(FieldTypes.Integer)]
        [Category("ChartLineComm")]
        [Description(".")]
        public virtual int LineWidth
        {
            get
            {
                return m_lineWidth;
            }
            set
            {
                m_lineWidth = value;
            }
        }

        /// <summary>
        /// The line is visible by default, while the marker is not: m_isMarkerVisible has no
        /// initializer.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        [Category("ChartLineComm")]
        [Description(".")]
        public virtual bool IsLineVisible
        {
            get
            {
                return m_isLineVisible;
            }
            set
            {
                m_isLineVisible = value;
            }
        }

        /// <summary>
        /// Holds an int, declared as an Integer field type.
        /// </summary>
        [StateProperty(FieldTypes.Integer)]
        [Category("ChartLineComm")]
        [Description(".")]
        public virtual int MarkerWidth
        {
            get
            {
                return m_markerWidth;
            }
            set
            {
                m_markerWidth = value;
            }
        }

        [StateProperty(FieldTypes.Boolean)]
        [Category("ChartLineComm")]
        [Description(".")]
        public virtual bool IsMarkerVisible
        {
            get
            {
                return m_isMarkerVisible;
            }
            set
            {
                m_isMarkerVisible = value;
            }
        }

        /// <summary>
        /// Read-only, so points are added to the returned PairCommListComm, which the constructor
        /// registers under the name "Points".
        /// </summary>
        public PairCommListComm Points
        {
            get
            {
                return (PairCommListComm)this["Points"];
            }
        }

        /// <summary>
        /// Enum settings here are declared with the String50 field type.
        /// </summary>
        [StateProperty(FieldTypes.String50)]
        [Category("ChartLineComm")]
        [Description(".")]
        public virtual ChartLineStyles ChartLineType
        {
            get
            {
                return this.m_chartLineType;
            }
            set
            {
                this.m_chartLineType = value;
            }
        }

        [StateProperty(FieldTypes.String50)]
        [Category("ChartLineComm")]
        [Description(".")]
        public virtual ChartMarkerTypes ChartMarkerType
        {
            get
            {
                return this.m_chartMarkerType;
            }
            set
            {
                this.m_chartMarkerType = value;
            }
        }

        /// <summary>
        /// MarkerColor, LineColor and UnderCurve are fixed children with no setters, so callers
        /// edit their channels in place.
        /// </summary>
        public virtual ColorComm MarkerColor
        {
            get
            {
                return (ColorComm)this["MarkerColor"];
            }
        }

        public virtual ColorComm LineColor
        {
            get
            {
                return (ColorComm)this["LineColor"];
            }
        }

        public virtual ColorComm UnderCurve
        {
            get
            {
                return (ColorComm)this["UnderCurve"];
            }
        }

        /// <summary>
        /// m_chartLineType keeps its enum's zero value, while the marker type is set to None in the
        /// constructor.
        /// </summary>
        private ChartLineStyles m_chartLineType;
        private ChartMarkerTypes m_chartMarkerType;

        private int m_lineWidth = 1;
        private int m_markerWidth = 1;

        private bool m_isMarkerVisible;
        private bool m_isLineVisible = true;

        /// <summary>
        /// Label starts as an empty string rather than null.
        /// </summary>
        private string m_label = "";

        public ChartLineComm()
            : base()
        {
            m_chartMarkerType = ChartMarkerTypes.None;

            //line
            var lineColor = new ColorComm() { Name = "LineColor" };
            // Line colour: R, G and B are 0.0 and alpha is 1.0, making it the only one of the
            // three colours with a non-zero alpha.
            lineColor.R.Value = 0.0;
            lineColor.G.Value = 0.0;
            lineColor.B.Value = 0.0;
            lineColor.A.Value = 1.0;
            Add(lineColor);

            //marker
            var markerColor = new ColorComm() { Name = "MarkerColor" };
            // The marker and under-curve colours have every channel at 0.0, alpha included.
            markerColor.R.Value = 0.0;
            markerColor.G.Value = 0.0;
            markerColor.B.Value = 0.0;
            markerColor.A.Value = 0.0;
            Add(markerColor);

            //undercurve
            var underCurveColor = new ColorComm() { Name = "UnderCurve" };
            underCurveColor.R.Value = 0.0;
            underCurveColor.G.Value = 0.0;
            underCurveColor.B.Value = 0.0;
            underCurveColor.A.Value = 0.0;
            Add(underCurveColor);

            // The point list is added through the named Add overload, while the colours are found
            // by the Name property set before adding them.
            this.Add("Points", new PairCommListComm());
        }
    }
}

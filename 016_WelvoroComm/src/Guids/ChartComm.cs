/*
 * Holds the settings of one chart as a document node. These are the chart and fill type, the
 * title, subtitle and axis labels with their alignments, the guide-line and tick-label switches, a
 * reversed-Y flag and the X and Y ranges. Most settings are private fields behind virtual
 * properties tagged with StateProperty, Category and Description. The two background colours are
 * stored differently: they are named ColorComm children, which the constructor adds and the
 * read-only getters fetch by name. A public GetEnumerator lets foreach walk the items of the
 * inherited m_dataList.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Guids
{
    public class ChartComm : Containers.DocumentComm
    {
        /// <summary>
        /// StateProperty gives each setting its field type, and this enum setting is declared
        /// String50. Category and Description group and caption the property for
        /// System.ComponentModel tools such as a property grid.
        /// </summary>
        [StateProperty(FieldTypes.String50)]
        [Category("ChartComm")]
        [Description(".")]
        public virtual ChartTypes ChartType
        {
            get
            {
                return this.m_chartType;
            }
            set
            {
                this.m_chartType = value;
            }
        }

        /// <summary>
        /// The fill type starts as Solid because of its field initializer, while ChartType starts
        /// at its enum's zero value.
        /// </summary>
        [StateProperty(FieldTypes.String50)]
        [Category("ChartComm")]
        [Description(".")]
        public virtual ChartFillTypes ChartFillType
        {
            get
            {
                return this.m_chartFill;
            }
            set
            {
                this.m_chartFill = value;
            }
        }

        /// <summary>
        /// The four label strings are Text fields and start as null, because their backing fields
        /// have no initializer.
        /// </summary>
        [StateProperty(FieldTypes.Text)]
        [Category("ChartComm")]
        [Description(".")]
        public virtual string LabelTitle
        {
            get
            {
                return this.m_labelTitle;
            }
            set
            {
                this.m_labelTitle = value;
            }
        }

        [StateProperty(FieldTypes.Text)]
        [Category("ChartComm")]
        [Description(".")]
        public virtual string LabelSubtitle
        {
            get
            {
                return this.m_labelSubtitle;
            }
            set
            {
                this.m_labelSubtitle = value;
            }
        }

        [StateProperty(FieldTypes.Text)]
        [Category("ChartComm")]
        [Description(".")]
        public virtual string LabelXAxis
        {
            get
            {
                return this.m_labelXAxis;
            }
            set
            {
                this.m_labelXAxis = value;
            }
        }

        [StateProperty(FieldTypes.Text)]
        [Category("ChartComm")]
        [Description(".")]
        public virtual string LabelYAxis
        {
            get
            {
                return this.m_labelYAxis;
            }
            set
            {
                this.m_labelYAxis = value;
            }
        }

        /// <summary>
        /// The four guide flags start false, and each of the horizontal, vertical, major and minor
        /// guides is switched on its own.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        [Category("ChartComm")]
        [Description(".")]
        public virtual bool IsMajorHorizontalGuideVisible
        {
            get
            {
                return this.m_isMajorHorizontalGuideVisible;
            }
            set
            {
                this.m_isMajorHorizontalGuideVisible = value;
            }
        }

        [StateProperty(FieldTypes.Boolean)]
        [Category("ChartComm")]
        [Description(".")]
        public virtual bool IsMinorHorizontalGuideVisible
        {
            get
            {
                return this.m_isMinorHorizontalGuideVisible;
            }
            set
            {
                this.m_isMinorHorizontalGuideVisible = value;
            }
        }

        [StateProperty(FieldTypes.Boolean)]
        [Category("ChartComm")]
        [Description(".")]
        public virtual bool IsMajorVerticalGuideVisible
        {
            get
            {
                return this.m_isMajorVerticalGuideVisible;
            }
            set
            {
                this.m_isMajorVerticalGuideVisible = value;
            }
        }

        [StateProperty(FieldTypes.Boolean)]
        [Category("ChartComm")]
        [Description(".")]
        public virtual bool IsMinorVerticalGuideVisible
        {
            get
            {
                return this.m_isMinorVerticalGuideVisible;
            }
            set
            {
                this.m_isMinorVerticalGuideVisible = value;
            }
        }

        /// <summary>
        /// Tick labels on both axes are shown by default, because their backing fields start true.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        [Category("ChartComm")]
        [Description(".")]
        public virtual bool ShowXAxisTickLabels
        {
            get
            {
                return this.m_showXAxisTickLabels;
            }
            set
            {
                this.m_showXAxisTickLabels = value;
            }
        }

        [StateProperty(FieldTypes.Boolean)]
        [Category("ChartComm")]
        [Description(".")]
        public virtual bool ShowYAxisTickLabels
        {
            get
            {
                return this.m_showYAxisTickLabels;
            }
            set
            {
                this.m_showYAxisTickLabels = value;
            }
        }

        /// <summary>
        /// Starts false, so the Y axis is not reversed unless set.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        [Category("ChartComm")]
        [Description(".")]
        public virtual bool IsYAxisReversed
        {
            get
            {
                return this.m_isYAxisReversed;
            }
            set
            {
                this.m_isYAxisReversed = value;
            }
        }

        /// <summary>
        /// Read-only, with no setter, so callers change the colour by editing the channels of the
        /// returned ColorComm. The lookup depends on the constructor having added a child with the
        /// Name "BackColor".
        /// </summary>
        public virtual ColorComm BackColor
        {
            get
            {
                return (ColorComm)this["BackColor"];
            }
        }

        /// <summary>
        /// Same pattern as BackColor, fetching the second colour child the constructor adds under
        /// "BackColor2".
        /// </summary>
        public virtual ColorComm BackColor2
        {
            get
            {
                return (ColorComm)this["BackColor2"];
            }
        }

        /// <summary>
        /// The three alignments start at the enum's zero value, since their fields have no
        /// initializer.
        /// </summary>
        [StateProperty(FieldTypes.String50)]
        [Category("ChartComm")]
        [Description(".")]
        public virtual ChartAlignments TitleAlignment
        {
            get
            {
                return this.m_alignmentTitle;
            }
            set
            {
                this.m_alignmentTitle = value;
            }
        }

        [StateProperty(FieldTypes.String50)]
        [Category("ChartComm")]
        [Description(".")]
        public virtual ChartAlignments XAxisLabelAlignment
        {
            get
            {
                return this.m_alignmentXAxis;
            }
            set
            {
                this.m_alignmentXAxis = value;
            }
        }

        [StateProperty(FieldTypes.String50)]
        [Category("ChartComm")]
        [Description(".")]
        public virtual ChartAlignments YAxisLabelAlignment
        {
            get
            {
                return this.m_alignmentYAxis;
            }
            set
            {
                this.m_alignmentYAxis = value;
            }
        }

        /// <summary>
        /// The range bounds are Double fields with no checks, so a minimum above its maximum is
        /// stored as given.
        /// </summary>
        [StateProperty(FieldTypes.Double)]
        [Category("ChartComm")]
        [Description(".")]
        public virtual double YMin
        {
            get
            {
                return m_yMin;
            }
            set
            {
                m_yMin = value;
            }
        }

        [StateProperty(FieldTypes.Double)]
        [Category("ChartComm")]
        [Description(".")]
        public virtual double YMax
        {
            get
            {
                return m_yMax;
            }
            set
            {
                m_yMax = value;
            }
        }

        [StateProperty(FieldTypes.Double)]
        [Category("ChartComm")]
        [Description(".")]
        public virtual double XMin
        {
            get
            {
                return m_xMin;
            }
            set
            {
                m_xMin = value;
            }
        }

        [StateProperty(FieldTypes.Double)]
        [Category("ChartComm")]
        [Description(".")]
        public virtual double XMax
        {
            get
            {
                return m_xMax;
            }
            set
            {
                m_xMax = value;
            }
        }

        private ChartTypes m_chartType;
        private ChartFillTypes m_chartFill = ChartFillTypes.Solid;

        private bool m_isMajorHorizontalGuideVisible;
        private bool m_isMinorHorizontalGuideVisible;
        private bool m_isMajorVerticalGuideVisible;
        private bool m_isMinorVerticalGuideVisible;

        private string m_labelTitle;
        private string m_labelSubtitle;
        private string m_labelXAxis;
        private string m_labelYAxis;

        private ChartAlignments m_alignmentTitle;
        private ChartAlignments m_alignmentXAxis;
        private ChartAlignments m_alignmentYAxis;

        private bool m_showXAxisTickLabels = true;
        private bool m_showYAxisTickLabels = true;
        private bool m_isYAxisReversed;

        /// <summary>
        /// Until assigned, each minimum starts at double.MaxValue and each maximum at
        /// double.MinValue. An unassigned range therefore has its min greater than its max, and
        /// comparing any real value with Math.Min or Math.Max replaces both.
        /// </summary>
        private double m_yMin = double.MaxValue;
        private double m_xMin = double.MaxValue;
        private double m_yMax = double.MinValue;
        private double m_xMax = double.MinValue;

        /// <summary>
        /// Each ColorComm gets its Name before Add, because the BackColor and BackColor2 getters
        /// find these children by that name.
        /// </summary>
        public ChartComm()
            : base()
        {
            // First background colour: R, G and B are set to 1.0, and alpha is not set here, so it
            // keeps ColorComm's own default.
            var backColor = new ColorComm() { Name = "BackColor" };
            backColor.R.Value = 1.0;
            backColor.G.Value = 1.0;
            backColor.B.Value = 1.0;
            Add(backColor);

            // Second background colour: R and G are 0.0, B is 0.7 and alpha is set explicitly to
            // 0.0.
            var backColor2 = new ColorComm() { Name = "BackColor2" };
            backColor2.R.Value = 0.0;
            backColor2.G.Value = 0.0;
            backColor2.B.Value = 0.7;
            backColor2.A.Value = 0.0;
            Add(backColor2);
        }

        /// <summary>
        /// foreach finds this method by pattern, so it can iterate a ChartComm and get the untyped
        /// items of the inherited m_dataList as objects.
        /// </summary>
        public System.Collections.IEnumerator GetEnumerator()
        {
            return this.m_dataList.GetEnumerator();
        }
    }
}

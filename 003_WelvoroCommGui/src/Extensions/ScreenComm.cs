/*
 * Describes one display as state properties plus two child quads for its full bounds and its
 * working area, and turns that description into identifying strings. GetToken joins the screen id,
 * a primary marker and the four working-area values; GetShortToken joins the screen index, a short
 * primary marker, a resolution name from a static table (or WxH) and a suffix listing where the
 * working area differs from the bounds. The two quads are created once in the constructor and
 * exposed only through read-only properties, so callers change their values rather than replacing
 * them.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Gui.Extensions
{
    public class ScreenComm : ContainerComm, IScreenComm
    {
        #region Fields
        /// <summary>
        /// Starts at -1 until an index is assigned; GetShortToken prints it as is, so an unset
        /// screen yields a short token starting with -1.
        /// </summary>
        private int m_screenIndex = -1;
        /// <summary>
        /// Shared by all instances and filled once in the static constructor; maps a width and
        /// height pair to the display name used by GetShortToken.
        /// </summary>
        private static Dictionary<CBPair<int, int>, string> s_commonDisplays;
        #endregion


        #region Properties

        private string m_id;
        [StatePropertyAttribute(FieldTypes.Text)]
        [System.ComponentModel.Category("ScreenComm"),
        System.ComponentModel.Description("")]
        public virtual string ScreenId
        {
            get {return this.m_id;}
            set {this.m_id = value;}
        }

 
        [StatePropertyAttribute(FieldTypes.Integer)]
        [System.ComponentModel.Category("ScreenComm"),
        System.ComponentModel.Description("")]
        public virtual int ScreenIndex
        {
            get { return this.m_screenIndex; }
            set { this.m_screenIndex = value; }
        }

        private bool m_isPrimary;
        [StatePropertyAttribute(FieldTypes.Boolean)]
        [System.ComponentModel.Category("ScreenComm"),
        System.ComponentModel.Description("")]
        public  virtual bool ScreenIsPrimary
        {
            get { return this.m_isPrimary; }
            set { this.m_isPrimary = value; }
        }

        private int m_screenBitsPerPixel;
        [StatePropertyAttribute(FieldTypes.Integer)]
        [System.ComponentModel.Category("ScreenComm"),
        System.ComponentModel.Description("")]
        public virtual int ScreenBitsPerPixel
        {
            get { return this.m_screenBitsPerPixel; }
            set { this.m_screenBitsPerPixel = value; }
        }

        private IntegerQuadComm m_bounds;

        public virtual IntegerQuadComm ScreenBounds
        {
            get 
            {
                return m_bounds;   
            }
        }

        private IntegerQuadComm m_working;

        public virtual IntegerQuadComm ScreenWorkingArea
        {
            get
            {
                return m_working;
            }
        }

        #endregion
        /// <summary>
        /// Each width and height pair appears once; Dictionary.Add throws on a repeated key, so a
        /// new entry needs a pair not already listed.
        /// </summary>
        static ScreenComm()
        {
            s_commonDisplays = new Dictionary<CBPair<int, int>, string>();
            s_commonDisplays.Add(new CBPair<int, int>(800,600),"SVGA");
            s_commonDisplays.Add(new CBPair<int, int>(1024, 600), "WSVGA");
            s_commonDisplays.Add(new CBPair<int, int>(1024,768),"XGA");
            s_commonDisplays.Add(new CBPair<int, int>(1152,864),"XGA+");
            s_commonDisplays.Add(new CBPair<int, int>(1280,720),"WXGA");
            s_commonDisplays.Add(new CBPair<int, int>(1280,768),"WXGA2");
            s_commonDisplays.Add(new CBPair<int, int>(1280,800),"SXGA");
            s_commonDisplays.Add(new CBPair<int, int>(1280,1024),"SXGA2");
            s_commonDisplays.Add(new CBPair<int, int>(1360,768),"HD");
            s_commonDisplays.Add(new CBPair<int, int>(1366,768),"HD2");
            s_commonDisplays.Add(new CBPair<int, int>(1440,900),"WXGA+");
            s_commonDisplays.Add(new CBPair<int, int>(1600,900),"HD+");
            s_commonDisplays.Add(new CBPair<int, int>(1600,1200),"UXGA");
            s_commonDisplays.Add(new CBPair<int, int>(1680,1050),"WSXGA+");
            s_commonDisplays.Add(new CBPair<int, int>(1920,1080),"FHD");
            s_commonDisplays.Add(new CBPair<int, int>(1920,1200),"WUXGA");
            s_commonDisplays.Add(new CBPair<int, int>(2560,1440),"WQHD");
            s_commonDisplays.Add(new CBPair<int, int>(3840,2160),"QFHD");
            s_commonDisplays.Add(new CBPair<int, int>(768,1020),"O1");
            s_commonDisplays.Add(new CBPair<int, int>(1093,614),"O2");
            s_commonDisplays.Add(new CBPair<int, int>(1311,737),"O3");
        }
        /// <summary>
        /// Screens default to primary with an empty id; both quads are added as children here, so
        /// they are reachable through the container as well as through the properties.
        /// </summary>
        public ScreenComm()
        {
            m_id = string.Empty;
            m_isPrimary = true;
            m_bounds = new IntegerQuadComm();
            m_bounds.Name = "Screen Bounds";
            Add(m_bounds);
            m_working = new IntegerQuadComm();
            m_working.Name = "Working Area";
            Add(m_working);
        }

        [LaunchableMethodAttribute("Screen")]
        public virtual string GetToken(ICommContext context)
        {
            // Backslashes are removed from the id and ReplacePeriods is applied, then Primary (or
            // nothing) and the working area's A, B, C and D values are appended with no
            // separators; working values 0, 0, 1920 and 1040 on a primary screen give the id part
            // followed by Primary0019201040.
            return string.Format("{0}{1}{2}{3}{4}{5}",
                ScreenId.Replace("\\","").ReplacePeriods(),
                (m_isPrimary ? "Primary" : ""), 
                m_working.A.Value, m_working.B.Value, m_working.C.Value, m_working.D.Value);
        }

        [LaunchableMethodAttribute("Screen")]
        public virtual string GetShortToken(ICommContext context)
        {
            // Looks up the bounds' width and height in the shared table; a size not listed falls
            // back to width x height, so 1920 by 1080 gives FHD but 1000 by 700 gives 1000x700.
            CBPair<int, int> resolutionKey = new CBPair<int, int>(m_bounds.Width.Value, m_bounds.Height.Value);
            string resolution = "";
            if (s_commonDisplays.ContainsKey(resolutionKey))
            {
                resolution = s_commonDisplays[resolutionKey];
            }
            else
            {
                resolution = string.Format("{0}x{1}", m_bounds.Width.Value, m_bounds.Height.Value);
            }
            // Index 0, primary, bounds 1920 by 1080 and no working-area difference give 0PFHD; a
            // non-primary screen at index 1 with bounds 1000 by 700 gives 11000x700.
            return string.Format("{0}{1}{2}{3}", 
                ScreenIndex, (m_isPrimary ? "P" : ""), resolution,getWorkareaDifferenceToken(context));
        }

        /// <summary>
        /// Builds a suffix from the bounds minus the working area: each non-zero component of the
        /// difference adds its letter and value in A, B, C, D order, and a W prefix is added only
        /// if any were. If only D differs, by 40, the suffix is WD40; a zero difference gives an
        /// empty string.
        /// </summary>
        protected virtual string getWorkareaDifferenceToken(ICommContext context)
        {
            string result = string.Empty;
            IntegerQuadComm bDiff = this.ScreenBounds - this.ScreenWorkingArea;
            if (bDiff.A.Value != 0)
            {
                result += "A" + bDiff.A.Value.ToString();
            }
            if (bDiff.B.Value != 0)
            {
                result += "B" + bDiff.B.Value.ToString();
            }
            if (bDiff.C.Value != 0)
            {
                result += "C" + bDiff.C.Value.ToString();
            }
            if (bDiff.D.Value != 0)
            {
                result += "D" + bDiff.D.Value.ToString();
            }
            if (!string.IsNullOrEmpty(result))
            {
                result = "W" + result;
            }
            return result;
        }
    }
}

using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Windows.Interop;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using System.IO;

using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Gui.Utils
{
    /// <summary>
    /// Contains extension methods for System.Windows.Forms.Control
    /// </summary>
    public static class ControlUtilities
    {
        #region Utility Classes
        /// <summary>
        /// A class to hold depth in the bucket
        /// </summary>
        public class LayoutMonitorData
        {
            #region Nested Types
            /// <summary>
            /// A class to hold stack traces.
            /// </summary>
            public class LayoutMonitorStackData
            {
                private string m_frame;
                private DateTime m_occurence;
                #region Properties
                /// <summary>
                /// A string representration of the stack trace at the time of suspendlayout event.
                /// </summary>
                public string FrameStack
                {
                    get
                    {
                        return m_frame;
                    }
                }
                /// <summary>
                /// The time of the suspendlayout event.
                /// </summary>
                public DateTime Occurence
                {
                    get
                    {
                        return m_occurence;
                    }
                }
                /// <summary>
                /// A binary representation of the occurence member.
                /// </summary>
                public long BinaryDate
                {
                    get
                    {
                        return m_occurence.ToBinary();
                    }
                }
                /// <summary>
                /// The Layout monitor data id that this one is supposed to pair with.
                /// </summary>
                public int PartnerId
                {
                    get { return m_partnerId;  }
                }
                #endregion Properties

                private int m_partnerId = -1;
                /// <summary>
                /// Constructs a layout monitor stack data object.
                /// </summary>
                public LayoutMonitorStackData(int id)
                {
                    // Captures the stack and time at construction, so each entry records where and
                    // when the suspend or resume was tracked.
                    m_frame = EnvironmentUtilities.GetStackTrace(this);
                    m_occurence = System.DateTime.Now;
                    m_partnerId = id;
                }
                public LayoutMonitorStackData() 
                    : this(-1)
                {
                }
            }
            #endregion Nested Types
            /// <summary>
            /// The counter to identify LayoutMonitorData objects.
            /// </summary>
            private static int s_suspendId = 0;
            /// <summary>
            /// A bucket to hold counts of suspend layout events.
            /// </summary>
            public int SuspendDepth = 0;
            /// <summary>
            /// A bucket to hold counts of resume layout events.
            /// </summary>
            public int ResumeDepth = 0;
            /// <summary>
            /// The controle to be monitored.
            /// </summary>
            private Control m_control;
            /// <summary>
            /// A stack of callingIDs to SuspendLayout.
            /// </summary>
            private Stack<LayoutMonitorStackData> SuspendStack;
            /// <summary>
            /// A stack of calling IDs to ResumeLayout
            /// </summary>
            private Stack<LayoutMonitorStackData> ResumeStack;
            /// <summary>
            /// Old suspend IDs
            /// </summary>
            private List<LayoutMonitorStackData> RetiredSuspendList;
            /// <summary>
            /// Old resume IDs.
            /// </summary>
            private List<LayoutMonitorStackData> RetiredResumeList;
            #region Properties
            public Control ActingControl
            {
                get
                {
                    return m_control;
                }
            }
            #endregion Properties
            /// <summary>
            /// Constructs a LayoutMonitorData with a Control.
            /// </summary>
            /// <param name="control">control in question</param>
            public LayoutMonitorData(Control control)
            {
                m_control = control;
                SuspendStack = new Stack<LayoutMonitorStackData>();
                ResumeStack = new Stack<LayoutMonitorStackData>();
                RetiredSuspendList = new List<LayoutMonitorStackData>();
                RetiredResumeList = new List<LayoutMonitorStackData>();
            }
            /// <summary>
            /// Returns true if the counter is at zero.
            /// </summary>
            /// <returns>readiness state</returns>
            public bool IsReady()
            {
                // Ready when resumes have at least caught up with suspends; Suspend and Resume
                // move the two depths in opposite directions.
                return ResumeDepth >= 0 && SuspendDepth <= 0;
            }
            /// <summary>
            /// Keep track of an increment to the suspend count
            /// </summary>
            public int Suspend()
            {
                // Each suspend raises SuspendDepth and lowers ResumeDepth by one, so after two
                // suspends and one resume SuspendDepth is 1 and ResumeDepth is -1.
                ++SuspendDepth;
                --ResumeDepth;
                // A new suspend retires the most recent resume entry, so each stack holds only
                // calls not yet matched by the other kind.
                SuspendStack.Push(new LayoutMonitorStackData());
                if (ResumeStack.Count > 0)
                {
                    RetiredResumeList.Add(ResumeStack.Pop());
                }
                // The returned id comes from a static counter shared by all monitors, so ids are
                // unique across controls, not per control.
                return s_suspendId++;
            }
            /// <summary>
            /// Keep track of an increment to the resume count
            /// </summary>
            public int Resume(int partner)
            {
                // Mirrors Suspend: one resume retires the latest suspend entry, and the returned
                // SuspendDepth shows how many suspends are still open.
                ++ResumeDepth;
                --SuspendDepth;
                ResumeStack.Push(new LayoutMonitorStackData());
                if (SuspendStack.Count > 0)
                {
                    RetiredSuspendList.Add(SuspendStack.Pop());
                }
                if (SuspendStack.Count > 0)
                {
                    int value = SuspendStack.Peek().PartnerId;
                }
                return SuspendDepth;
            }

        }
        #endregion Utility Classes
        #region Class Data
        /// <summary>
        /// Hold onto the control and its start and stop times.
        /// </summary>
        static Dictionary<Control, LayoutMonitorData> s_depth = new Dictionary<Control, LayoutMonitorData>();
        #endregion Class Data

        #region Methods
        /// <summary>
        /// Extension to the System.Windows.Forms.Control.SuspendLayout() method to allow for counting the invocations of Suspend/Resume.
        /// </summary>
        /// <param name="control">SuspendLayout() Control</param>
        public static int MonitoredSuspendLayout(this Control control)
        {
            // Passes straight to SuspendLayout and always returns -1; no counting is done here.
            control.SuspendLayout();
            return -1;
        }
        /// <summary>
        /// Extension to the System.Windows.Forms.Control.ResumeLayout() method to allow for counting the invocations of Suspend/Resume.
        /// </summary>
        /// <param name="control">ResumeLayout Control</param>
        public static int MonitoredResumeLayout(this Control control)
        {
            return control.MonitoredResumeLayout(false, -1);
        }
        /// <summary>
        /// Extension to the System.Windows.Forms.Control.ResumeLayout() method to allow for counting the invocations of Suspend/Resume.
        /// </summary>
        /// <param name="control">ResumeLayout Control</param>
        /// <param name="id">id of the suspend layout call</param>
        public static int MonitoredResumeLayout(this Control control, int id)
        {
            return control.MonitoredResumeLayout(false, id);
        }
        /// <summary>
        /// Extension to the System.Windows.Forms.Control.ResumeLayout() method to allow for counting the invocations of Suspend/Resume.
        /// </summary>
        /// <param name="control">ResumeLayout Control</param>
        /// <param name="layout">layout state argument</param>
        public static int MonitoredResumeLayout(this Control control, bool layout)
        {
            return control.MonitoredResumeLayout(layout, -1);
        }
        /// <summary>
        /// Extension to the System.Windows.Forms.Control.ResumeLayout() method to allow for counting the invocations of Suspend/Resume.
        /// </summary>
        /// <param name="control">ResumeLayout Control</param>
        /// <param name="layout">layout state argument</param>
        /// <param name="id">id of the suspend layout call</param>
        public static int MonitoredResumeLayout(this Control control, bool layout, int id)
        {
            // Every MonitoredResumeLayout overload ends here, calling ResumeLayout and always
            // returning -1, whatever id is passed.
            control.ResumeLayout(layout);
            return -1;
        }
        /// <summary>
        /// A Method to display the status report of the layout monitors.
        /// </summary>
        /// <returns>the layout monitor for the control</returns>
        public static LayoutMonitorData MonitoredTopStatus(this Control control)
        {
            return null;
        }
        #endregion Methods
        #region Methods
        /// <summary>
        /// Renders the WPF control at its actual size, at 96 DPI, as a single-frame PNG encoder.
        /// </summary>
        static private PngBitmapEncoder getImageFromControl(System.Windows.Controls.Control controlToConvert)
        {
            ScaleTransform st = controlToConvert.LayoutTransform as ScaleTransform;
            System.Windows.Size size = new System.Windows.Size(controlToConvert.ActualWidth, controlToConvert.ActualHeight);

            // Measure and arrange the surface
            // VERY IMPORTANT
            controlToConvert.Measure(size);
            controlToConvert.Arrange(new System.Windows.Rect(size));

            // The size is truncated to whole pixels, so a width of 120.7 renders 120 pixels wide;
            // a control with zero size fails here.
            RenderTargetBitmap renderBitmap =
                new RenderTargetBitmap(
                    (int)size.Width,
                    (int)size.Height,
                    96d,
                    96d,
                    PixelFormats.Pbgra32);

            renderBitmap.Render(controlToConvert);
            PngBitmapEncoder encoder = new PngBitmapEncoder();
            encoder.Frames.Add(BitmapFrame.Create(renderBitmap));
            return encoder;
        }
        static public ImageSource GetImageSourceOfControl(this System.Windows.Controls.Control controlToConvert)
        {
            PngBitmapEncoder encoder = getImageFromControl(controlToConvert);
            return encoder.Frames[0];
        }
        static public System.Windows.Controls.Image GetImageOfControl(this System.Windows.Controls.Control controlToConvert)
        {
            PngBitmapEncoder encoder = getImageFromControl(controlToConvert);
            BitmapSource source = encoder.Frames[0];
            return GetImageOfImageSource(source);
        }
        static public System.Windows.Controls.Image GetImageOfImageSource(this ImageSource source)
        {
            // RenderSize is set from the source so the Image starts out at the bitmap's size.
            return new System.Windows.Controls.Image
            {
                RenderSize = new System.Windows.Size(source.Width, source.Height),
                Source = source
            };
        }

        static public bool SaveImageOfControl(this System.Windows.Controls.Control controlToConvert, string fileName)
        {
            try
            {
                // FileMode.Create overwrites an existing file; if rendering throws, the file may
                // already have been created or truncated.
                using (FileStream stream = new FileStream(fileName, System.IO.FileMode.Create))
                {
                    PngBitmapEncoder encoder = getImageFromControl(controlToConvert);
                    encoder.Save(stream);
                }
            }
            catch (Exception ex)
            {
                Console.WriteLine("Exception caught saving stream: {0}", ex.Message);
                return false;
            }
            return true;
        }

        #endregion Methods
    }
}

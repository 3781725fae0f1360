using System;
using System.Diagnostics;
using System.ComponentModel;

namespace Welvoro.Comm.Base
{
	/// <summary>
	/// Protocol for data passed to report controls, or other similar objects.
	/// </summary>
	[Category("ReporterData")]
	[Description("ReporterData class")]
	[DefaultProperty("Percent")]
	public class ReporterData
	{
		/// <summary>
		/// Basic construction constructor.
		/// </summary>
		public ReporterData()
		{
			// The defaults describe a finished 0 to 100 range: width 100, percent 100, stepping by
			// 1.
			m_start = 0.0;
			m_width = 100.0;
			m_end = 100.0;
			m_percent = 100.0;
			m_incrementBy = 1.0;
            // This constructor replaces the empty-string field initialiser with "ReportDefault".
            m_id = "ReportDefault";
            // Local time at construction; CreatedTotal measures from this stamp.
            m_created = System.DateTime.Now;
		}
		/// <summary>
		/// Valid construction constructor.
		/// </summary>
		/// <param name="start">START</param>
		/// <param name="width">WIDTH</param>
		/// <param name="percent">PERCENT</param>
		/// <param name="end">END</param>
		/// <param name="increment">INCREMENT</param>
		/// <param name="id">ID</param>
		public ReporterData( double start, double width, double percent, double end, double increment, string id )
		{
			// Width, end and percent are stored independently; nothing here keeps end equal to
			// start plus width.
			m_start = start;
			m_width = width;
			m_end = end;
			m_percent = percent;
			m_incrementBy = increment;
            m_id = id;
            m_created = System.DateTime.Now;
		}

        /// <summary>
        /// Both constructors overwrite this initial value.
        /// </summary>
        private string m_id = string.Empty;
		/// <summary>
		/// The current start or minimum value for progress in the process.
		/// </summary>
		[Category("Reporter")]
		[Description("Start")]
		public double Start
		{
			set { m_start = value; }
			get { return m_start; }
		}
		/// <summary>
		/// The current width of value for the progress in the process.
		/// </summary>
		[Category("Reporter")]
		[Description("End")]
		public double Width
		{
			set { m_width = value; }
			get { return m_width; }
		}
		/// <summary>
		/// The current percent complete of the process.
		/// </summary>
		[Category("Reporter")]
		[Description("Percent")]
		public double Percent
		{
			set { m_percent = value; }
			get { return m_percent; }
		}
		/// <summary>
		/// The current increment value for the curent progress.
		/// </summary>
		[Category("Reporter")]
		[Description("Increment")]
		public double Increment
		{
			set { m_incrementBy = value; }
            get { return m_incrementBy; }
		}
		/// <summary>
		/// The current end or maximum value for the progress in the process.
		/// </summary>
		[Category("Reporter")]
		[Description("End")]
		public double End
		{
			set { m_end = value; }
			get { return m_end; }
		}
		/// <summary>
		/// The ID of the process, would override default id of null.
		/// </summary>
		[Category("Reporter")]
		[Description("Id")]
		public string Id
		{
			set { m_id = value; }
			get { return m_id; }
		}
        /// <summary>
        /// Time of creation of this item.
        /// </summary>
        [Category("Reporter")]
        [Description("Created")]
        public System.DateTime Created
        {
            set { m_created = value; }
            get { return m_created; }
        }
        /// <summary>
        /// Total time since start of process.
        /// </summary>
        [Category("Reporter")]
        [Description("CreatedTotal")]
        public TimeSpan CreatedTotal
        {
            // Time from process start to creation, not to now. An item created 5 s after launch
            // always reports 5 s.
            get { return m_created - Process.GetCurrentProcess().StartTime; }
            // Setting is ignored because the value is derived; the empty setter keeps the property
            // writable for callers that set every property.
            set { }
        }
		private double m_start;
		private double m_width;
		private double m_percent;
		private double m_end;
		private double m_incrementBy;
        private DateTime m_created;
	}
}

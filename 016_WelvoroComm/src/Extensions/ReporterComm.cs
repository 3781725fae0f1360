using System;
using System.Collections.Generic;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Guids;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;

using System.ComponentModel;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Commands;

namespace Welvoro.Comm.Extensions
{
    /**
     * \addtogroup Base
     *  @{
     */

    /**
     * \addtogroup Containers
     *  @{
     */

    /**
	* \brief The \ref ReporterComm class is a \ref ContainerComm that tracks nested progress
	* as a percentage, using a stack of levels. 
	* 
	* Changes of the current value are reported through OnReporterUpdate with the
	* thread id of the parent application. 
	*/
    public class ReporterComm : ContainerComm, IReporter
    {
        private double m_value;
        private double m_percentEnd = 100.0;
        private double m_width = 100.0;
        /// <summary>
        /// COMPLETE 
        /// </summary>
        [StateProperty(FieldTypes.Double)]
        [Category("IReporter"), Description("Current value of report progress.")]
        public virtual double PercentValue
        {
            get { return m_value; }
            set
            {
                // Skipping equal values avoids raising an update event when nothing changed.
                if (m_value == value)
                {
                    return;
                }

                m_value = value;
                if (OnReporterUpdate != null)
                {
                    IApplicationComm ac;
                    ac = this.GetCommParent<IApplicationComm>();
                    // The update is raised only when the reporter sits under an application,
                    // because the event carries that application's thread id.
                    if (ac != null)
                    {
                        OnReporterUpdate(ac.ThreadId);
                    }
                }
            }
        }
        /// <summary>
        /// COMPLETE 
        /// </summary>
        [StateProperty(FieldTypes.Double)]
        [Category("IReporter"), Description("Current value of report progress.")]
        public virtual double PercentEnd
        {
            get { return m_percentEnd; }
            set
            {
                m_percentEnd = value;
            }
        }

        private string m_id = string.Empty;
        /// <summary>
        /// COMPLETE 
        /// </summary>
        [StateProperty(FieldTypes.String500)]
        [Category("IReporter"), Description("Identifier for the control.")]
        public virtual string Id
        {
            get { return m_id; }
            set
            {
                m_id = value;
            }
        }

        private double m_inc = 1;
        /// <summary>
        /// COMPLETE 
        /// </summary>
        [StateProperty(FieldTypes.Double)]
        [Category("IReporter"), Description("")]
        public virtual double IncrementBy
        {
            get { return m_inc; }
            set
            {
                m_inc = value;
            }
        }

        /// <summary>
        /// COMPLETE 
        /// </summary>
        [Category("DEBUG"), Description("")]
        public Stack<ReporterData> ReportStack { get; set; } = new Stack<ReporterData>();

        /// <summary>
        /// COMPLETE 
        /// </summary>
        [Category("DEBUG"), Description("")]
        public List<ReporterData> ReportStackAll { get; set; } = new List<ReporterData>();

        /// <summary>
        /// COMPLETE 
        /// </summary>
        [Category("DEBUG"), Description("")]
        public List<ReporterData> ReportPopAll { get; set; } = new List<ReporterData>();

        /// <summary>
        /// COMPLETE 
        /// </summary>
        [Category("DEBUG"), Description("")]
        public List<ReporterData> ReportPushAll { get; set; } = new List<ReporterData>();

        /// <summary>
        /// COMPLETE 
        /// </summary>
        [StateProperty(FieldTypes.Double)]
        [Category("IReporter"), Description("")]
        public virtual double Width
        {
            get { return m_width; }
            set
            {
                m_width = value;
            }
        }

        public event ReporterUpdate OnReporterUpdate;
        private bool m_canPushLevel = true;
        /// <summary>
        /// 
        /// The constructor creates a reporter with empty report stacks. 
        /// 
        /// </summary>
        public ReporterComm()
            : base()
        {
        }

        /// <summary>
        /// Delegated method - COMPLETE
        /// </summary>
        [LaunchableMethod("IReporter")]
        public virtual void Increment()
        {
            PercentValue = PercentValue + IncrementBy;
        }

        /// <summary>
        /// Delegated method - COMPLETE
        /// </summary>
        [LaunchableMethod("IReporter")]
        public virtual void ResetAll()
        {
            // PercentEnd and IncrementBy are restored before PercentValue, so the single update
            // event fires when the reporter is already back in its initial state.
            PercentEnd = 100;
            Width = 100;
            ReportStack.Clear();
            IncrementBy = 1;
            PercentValue = 0;
        }

        /// <summary>
        /// Delegated method - COMPLETE
        /// </summary>
        [LaunchableMethod("IReporter")]
        public virtual long GetCurrentDepth()
        {
            return ReportStack.Count;
        }

        /// <summary>
        /// Delegated method - COMPLETE
        /// 
        /// This is for progress in children and effects globally.
        /// 
        /// Make sure that progress for children reads the below.
        /// if (reporter.CanPushLevel())
        /// {
        ///      reporter.PushNumChildren(5);
        ///      for (int i = 0; i < 5; i++)
        ///      {
        ///           Thread.Sleep(1000);
        ///           reporter.NextChild();
        ///      }
        /// }
        /// else
        /// {
        ///     //Here you will have to Add Percentage value incrementally say like below.
        ///     int totalCount = 100;
        ///     for (int i = 0; i < totalCount; i++)
        ///     {
        ///          reporter.Increment();
        ///          Thread.Sleep(10);
        ///     }
        /// }
        /// </summary>
        /// <param name="numChildren"></param>
        [LaunchableMethod("IReporter")]
        public virtual void PushNumChildren(long numChildren)
        {
            // Zero or negative counts are ignored and leave the level open for pushing.
            if (numChildren > 0)
            {
                // After this, CanPushLevel returns false until PopLevel runs.
                m_canPushLevel = false;
                // Each child's share of the range, for example 4 children gives 25 percent each.
                double percentage = 100.0 / numChildren;

                ReporterData pd = new ReporterData(PercentValue, Width, percentage, PercentEnd, m_inc, m_id + "0PushNumChildren");
                ReportStack.Push(pd);
                ReportStackAll.Add(pd);
                ReportPushAll.Add(pd);

                // With value 20, end 100 and 4 children, each NextChild adds (100-20)*25/100 = 20.
                IncrementBy = (PercentEnd - PercentValue) * percentage / 100.0;
            }
        }

        /// <summary>
        /// Delegated method - COMPLETE
        /// </summary>
        /// <returns></returns>
        [LaunchableMethod("IReporter")]
        public virtual bool CanPushLevel()
        {
            return m_canPushLevel;
        }

        /// <summary>
        /// Delegated method - COMPLETE
        /// </summary>
        /// <param name="percentage"></param>
        [LaunchableMethod("IReporter")]
        public virtual void PushLevel(double percentage)
        {
            // Saves the current state so PopLevel can restore the outer level's end, increment and
            // width.
            ReporterData pd = new ReporterData(PercentValue, Width, percentage, PercentEnd, IncrementBy, m_id + "1PushLevel");
            ReportStack.Push(pd);
            ReportStackAll.Add(pd);
            ReportPushAll.Add(pd);

            IncrementBy = (PercentEnd - PercentValue) * percentage / 100.0;
            // The new level spans the given percentage of the current width; value 20, width 100
            // and 10 percent give end 30 and width 10.
            PercentEnd = PercentValue + ((percentage / 100.0) * Width);
            Width = PercentEnd - PercentValue;

            pd = new ReporterData(PercentValue, Width, percentage, PercentEnd, IncrementBy, m_id + "2EndPushLevel");            
            ReportStackAll.Add(pd);
        }

        /// <summary>
        /// Delegated method - COMPLETE
        /// Preferred
        /// while(reporter.CanPushLevel())
        /// {
        ///     if(~okay depth)
        ///     reporter.PushLevel(10.0)
        ///     <function continues>
        ///     reporter.PopLevel();
        /// }
        /// </summary>
        [LaunchableMethod("IReporter")]
        public virtual void PopLevel()
        {            
            if (ReportStack.Count > 0)
            {
                ReporterData pd = ReportStack.Pop();

                // On pop the value jumps to the end of the finished level, so progress never goes
                // back after an unfinished sub-task.
                double pen = PercentEnd;
                PercentEnd = pd.End;
                PercentValue = pen;
                IncrementBy = pd.Increment;
                Width = pd.Width;

                pd.Percent = PercentValue;
                pd.End = PercentEnd;
                pd.Id = m_id + "3PopLevel";
                ReportPopAll.Add(pd);
            }
            else
            {
                // Popping with nothing left on the stack restarts the reporter from zero.
                ResetAll();
            }

            m_canPushLevel = true;
        }

        /// <summary>
        /// Delegated method - COMPLETE
        /// </summary>
        [LaunchableMethod("IReporter")]
        public virtual void NextChild()
        {
            Increment();            
        }        
    }

    /** @} */
    /** @} */
}

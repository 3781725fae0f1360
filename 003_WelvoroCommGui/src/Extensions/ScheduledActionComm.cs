/*
 * Stores the settings of one scheduled action as persisted state properties: an action name, an
 * argument string, a tick count and a number of cycles. It adds no behaviour beyond its container
 * base.
 */
using System;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Gui.Extensions
{
    public class ScheduledActionComm : ContainerComm
    {
        private string m_action;
        [StatePropertyAttribute(FieldTypes.Text)]
        [System.ComponentModel.Category("ScheduledActionComm"),
        System.ComponentModel.Description("")]
        public virtual string Action
        {
            get { return this.m_action; }
            set { this.m_action = value; }
        }

        private string m_args;
        [StatePropertyAttribute(FieldTypes.Text)]
        [System.ComponentModel.Category("ScheduledActionComm"),
        System.ComponentModel.Description("")]
        public virtual string Args
        {
            get { return this.m_args; }
            set { this.m_args = value; }
        }

        private long m_ticks;
        [StatePropertyAttribute(FieldTypes.Long)]
        [System.ComponentModel.Category("ScheduledActionComm"),
        System.ComponentModel.Description("")]
        public virtual long RunInTicks
        {
            get { return this.m_ticks; }
            set { this.m_ticks = value; }
        }

        private long m_numberOfCycles;
        [StatePropertyAttribute(FieldTypes.Long)]
        [System.ComponentModel.Category("ScheduledActionComm"),
        System.ComponentModel.Description("")]
        public virtual long NumberOfCycles
        {
            get { return this.m_numberOfCycles; }
            set { this.m_numberOfCycles = value; }
        }

        /// <summary>
        /// Action starts empty and both counts at zero, while Args is left null, so a reader must
        /// allow for a null argument string.
        /// </summary>
        public ScheduledActionComm()
        {
            m_action = string.Empty;
            m_ticks = 0;
            m_numberOfCycles = 0;
        }
    }
}

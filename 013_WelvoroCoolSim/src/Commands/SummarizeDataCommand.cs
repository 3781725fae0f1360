/*
 * Defines the SummarizeData command, whose Status, Exclusions and Inclusions are persisted state
 * properties. Exclusions and Inclusions are exposed as comma-joined strings over private lists, so
 * setting "a,b" stores two entries and reading joins them again. run sets Status to Initializing
 * and raises the event before anything else, so listeners see that state first. It then raises
 * further events with Status unchanged: four events in all when the current application is a
 * CoolSimApplication, and two otherwise.
 */
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Extensions;
using System.ComponentModel;

namespace Welvoro.CoolSim.Commands
{
    public class SummarizeDataCommand : ModelCommand
    {
        private SummarizeDataStatus m_status;
        private string m_section;

        private List<string> m_exclusions;
        private List<string> m_inclusions;

        [CategoryAttribute("SummarizeDataCommand"),
        DescriptionAttribute(""),
        StateProperty(FieldTypes.String50)]
        public SummarizeDataStatus Status
        {
            get { return m_status; }
            set { m_status = value; }
        }


        [CategoryAttribute("SummarizeDataCommand"),
        DescriptionAttribute(""),
        StateProperty(FieldTypes.Text)]
        public virtual string Exclusions
        {
            // The getter and setter round-trip through comma splitting and joining; the list
            // itself is never exposed.
            get { return (StringUtilities.JoinByComma(m_exclusions)); }
            set { m_exclusions = StringUtilities.SplitByComma(value); }
        }

        [CategoryAttribute("SummarizeDataCommand"),
        DescriptionAttribute(""),
        StateProperty(FieldTypes.Text)]
        public virtual string Inclusions
        {
            get { return (StringUtilities.JoinByComma(m_inclusions)); }
            set { m_inclusions = StringUtilities.SplitByComma(value); }
        }

        public SummarizeDataCommand()
        {
            CommandKey = "SummarizeData";
            m_dataArgPropertyNames = "Status,Section";

            // The lists start empty so the getters have something to join before any setter runs.
            m_exclusions = new List<string>();
            m_inclusions = new List<string>();
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            string email = string.Empty;
            string MissingOrEmpty = string.Empty;
            Status = SummarizeDataStatus.Initializing;
            RaiseEvent(this, args.Context);
            if (args.Context.CurrentApplication is CoolSimApplication)
            {
                DocumentComm doc = (DocumentComm)((CommBase) args.Context.CurrentApplication).CurrentContext.CurrentRootDocument;
                RaiseEvent (this, args.Context);

                RaiseEvent(this, args.Context);
            }
            RaiseEvent(this, args.Context);
        }
    }
}

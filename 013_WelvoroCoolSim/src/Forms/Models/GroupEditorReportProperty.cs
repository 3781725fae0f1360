/*
 * Pairs a report caption Key with an ICommBase Value and a Type, whose enum has VIEW_IN_DETAIL as
 * its only member.
 */
using Welvoro.Comm.Base;
using System;

namespace Welvoro.CoolSim.Forms.Models
{
    public class GroupEditorReportProperty
    {
        public String Key { get; set; }
        public ValueType Type { get; set; }
        public ICommBase Value { get; set; }

        public enum ValueType
        {
            VIEW_IN_DETAIL
        }
    }
}

/*
 * Describes one pre-simulation report entry: a key string, a value held as an ICommBase, and a
 * ValueType tag for how the entry is treated.
 */
using System;
using Welvoro.CoolSim.Comms;
using Welvoro.Comm.Context;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.AtomLists;
using System.Windows.Forms;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Base;
using Welvoro.Comm.Graphics.ViewSpec;
using System.Security.Cryptography;

namespace Welvoro.CoolSim.Forms.Models
{
    public class PreSimulationReportProperty
    {
        /// <summary>
        /// Tags an entry's role; this class only stores the tag and attaches no behaviour to it.
        /// </summary>
        public enum ValueType
        {
            SPECIFICATION,
            HEADER,
            AIR_FLOW_ASSESMENT,
            THERMAL_ASSESMENT,
            VIEW_IN_DETAIL,
            WARNING
        }
        public string Key { get; set; }

        public ICommBase Value { get; set; }

        public ValueType Type { get; set; }

    }
}

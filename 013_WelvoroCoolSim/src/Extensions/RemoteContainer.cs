/*
 * A container that keeps a CPU-hours figure as persisted state and accepts only string, report and
 * boolean children through CanAddObject. The Add override forwards straight to the base class
 * without checking CanAddObject itself.
 */
using System;

using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;

using Welvoro.CoolSim;
using Welvoro.CoolSimRSFLib;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Interfaces;

namespace Welvoro.CoolSim.Extensions
{
    public class RemoteContainer : ContainerComm, IRemoteContainer
    {
        double m_cpuHours = 0;
        [StateProperty(FieldTypes.Double)]
        public virtual double CPUHours
        {
            get { return m_cpuHours; }
            set { m_cpuHours = value; }
        }

        public override bool CanAddObject(ICommBase itemComm)
        {
            return itemComm is StringComm || itemComm is ReportComm || itemComm is BoolComm;
        }

        public override void Add(ICommBase itemComm, int insertAt)
        {
            base.Add(itemComm, insertAt);
        }
    }
}

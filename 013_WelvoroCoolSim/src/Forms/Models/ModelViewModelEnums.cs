/*
 * Declares four enumerations: job type, mesh density, rack device kind and edit scope. The first
 * member of each is its default.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;

namespace Welvoro.CoolSim.Forms.Models
{
    public enum JobType { Solve, Post, EnergyAnalysis }

    public enum MeshDensity { Coarse, Medium, Fine }

    public enum RackDeviceKind { Server, Blank, Gap }

    public enum EditOptions { FullEdit, NameEdit, NameAndThermalEdit }
}

using System.Collections.Generic;
using System.Linq;
using Welvoro.CoolSim.Comms;

namespace Welvoro.CoolSim.Forms.Models
{
    /// <summary>
    /// One rack of a row as the Rack Builder lays it out: its slots U1 to U<see cref="Slots"/>, the
    /// devices in them and, for a rack without devices, its own thermal values. Source is the rack
    /// of the model it was loaded from.
    /// </summary>
    public sealed class RackColumn
    {
        public string Name = "";
        public int Slots;
        public double HeatLoad;
        public double TempRise;
        public double LiquidPercent;
        public double Airflow;
        public List<RackDevice> Devices = new List<RackDevice>();
        public Rack Source;

        public IEnumerable<RackDevice> Servers => Devices.Where(d => d.Kind == RackDeviceKind.Server);

        public bool HasServers => Servers.Any();

        /// <summary>
        /// The device that takes slot u, or null when the slot is free.
        /// </summary>
        public RackDevice At(int u) => Devices.FirstOrDefault(d => d.Overlaps(u, u));
    }

    /// <summary>
    /// A server, blanking panel or gap in slots Bottom to Top of a rack. Source is the server of
    /// the model it was loaded from (null for one added in the builder); CopyOf the one it was
    /// moved from another rack as.
    /// </summary>
    public sealed class RackDevice
    {
        public RackDeviceKind Kind;
        public string Name = "";
        public int Bottom;
        public int Height = 1;
        public double HeatLoad;
        public double TempRise;
        public double LiquidPercent;
        public double Airflow;
        public int Color;
        public ServerBase Source;
        public ServerBase CopyOf;

        public int Top => Bottom + Height - 1;

        public bool Overlaps(int bottom, int top) => Bottom <= top && bottom <= Top;

        public RackDevice Clone() => (RackDevice)MemberwiseClone();
    }

    /// <summary>
    /// What changed in one rack against what was last loaded (RackLayout.Changes).
    /// </summary>
    public sealed class RackChange
    {
        public RackColumn Rack;
        public bool RackChanged;
        public List<ServerBase> Removed = new List<ServerBase>();
        public List<RackDevice> Kept = new List<RackDevice>();
        public List<RackDevice> Added = new List<RackDevice>();
        public List<RackDevice> Fills = new List<RackDevice>();
    }
}

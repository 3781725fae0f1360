/*
 * Marks an inclusive span of rack columns plus a Bottom-to-Top span, and picks those columns out
 * of a layout.
 */
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using Welvoro.CoolSim.Forms.Models;
using Welvoro.Graphics.Interfaces;

namespace Welvoro.CoolSim.Forms.Views
{
    public sealed class RackRange
    {
        public int FirstRack;
        public int LastRack;
        public int Bottom;
        public int Top;

        public int Height => Top - Bottom + 1;

        /// <summary>
        /// Both indices are inclusive, so FirstRack 2 and LastRack 4 take three columns.
        /// </summary>
        public List<RackColumn> Racks(RackLayout layout) => layout.Racks.Skip(FirstRack).Take(LastRack - FirstRack + 1).ToList();
    }
}

/*
 * Holds a name and label plus two double-to-double functions, Shown and Base, both identity unless
 * replaced.
 */
using System;

namespace Welvoro.CoolSim.Forms.Models
{
    public sealed class RackUnit
    {
        public string Name = "";
        public string Label = "";
        public Func<double, double> Shown = v => v;
        public Func<double, double> Base = v => v;
    }
}

using System;

namespace Welvoro.Comm.Specs
{
    /// <summary>
    /// The settings an atom is specified by: its kind, default value, quantity and preferred units.
    /// </summary>
    public class AtomSpec : IAtomSpec
    {
        public AtomSpecTypes AtomType { get; set; }

        public Object DefaultValue { get; set; }

        public Object Quantity { get; set; }

        public Object PreferredUnits { get; set; }
    }
}

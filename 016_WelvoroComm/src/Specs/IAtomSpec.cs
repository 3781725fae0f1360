/*
 * Internal atom spec: a value type, plus a default, a quantity and preferred units held as plain
 * objects.
 */
using System;

namespace Welvoro.Comm.Specs
{
    /// <summary>
    /// Built-in types use 0 to 5, and Custom sits at 1001.
    /// </summary>
    public enum AtomSpecTypes { Unknown = 0, StringType = 1, IntegerType = 2, DoubleType = 3, BoolType = 4, FileType = 5, Custom = 1001 }

    interface IAtomSpec
    {
        AtomSpecTypes AtomType { get; set; }

        Object DefaultValue { get; set; }

        Object Quantity { get; set; }

        Object PreferredUnits { get; set; }
    }
}

/*
 * Internal struct of unit settings; being a struct, copies don't share field changes.
 */
using System;

namespace Welvoro.Comm.Singletons
{
    struct UnitUser
    {
        public String Name;
        public String Units;
        public String LocalUnits;
        public bool Reversed;
        public bool CaseSensitive;
    }
}

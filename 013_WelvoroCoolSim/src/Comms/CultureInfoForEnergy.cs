/*
 * Bundles a culture's ids, names, currency symbol and separators, and a NumberFormatInfo into one
 * value type. Copying the struct copies the NumberFormat reference, so all copies share one
 * NumberFormatInfo.
 */
using System.Globalization;

namespace Welvoro.CoolSim.Comms
{
    public struct CultureInfoForEnergy
    {
        public int CultureId;
        public int ParentCultureId;
        public string Name;
        public string ParentName;
        public string DisplayName;
        public string ParentDisplayName;
        public string NativeDisplayName;
        public string NativeParentDisplayName;
        public string CurrencySymbol;
        public string CurrencyDecimalSeparator;
        public string CurrencyGroupSeparator;
        public NumberFormatInfo NumberFormat;
    }
}

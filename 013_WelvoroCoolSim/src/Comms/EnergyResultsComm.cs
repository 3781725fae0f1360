/*
 * Holds the inputs for an energy report as named child values: measured and total powers,
 * electricity cost, chiller efficiency, pump and fan form data, and currency settings copied from
 * the current culture at construction. The culture helpers build a list and a name-keyed map
 * covering the specific .NET cultures, either on first use or when a rebuild is asked for, and
 * cache both in fields. SetCulture looks a name up in that map and overwrites the stored culture
 * and currency fields. The list and the map are always rebuilt together, so they stay in step.
 */
namespace Welvoro.CoolSim.Comms
{
    using Welvoro.Comm.Containers;
    using Welvoro.Comm.Atoms;
    using System.Collections.Generic;
    using System.Globalization;
    using Welvoro.Comm.Context;

    public class EnergyResultsComm : DocumentComm
    {

        public PumpFormData PumpFormData { get { return (PumpFormData)this["Pump Form Data"]; } }
        public PumpFormDataItem PumpFormDataItem { get { return (PumpFormDataItem)this["Pump Form Data Item"]; } }
        public FanFormData FanFormData { get { return (FanFormData)this["Fan Form Data"]; } }
        public FanFormDataItem FanFormDataItem { get { return (FanFormDataItem)this["Fan Form Data Item"]; } }

        List<CultureInfoForEnergy> m_info;
        Dictionary<string, CultureInfoForEnergy> m_infoMap;
        public int m_noOfFanCurves = 7;
        public EnergyResultsComm() 
        {
            SmallIconResource = "Report_Button_48x48.png";

            // Default energy data

            Add("Use Measured Values", new BoolComm(false) );
            Add("Measured Cooling Power", new DoubleComm(0, "CoolingCapacity", "kW"));
            Add("Measured Fan Power", new DoubleComm(0, "Power", "kW"));
            Add("Yes Measured Other Power", new DoubleComm(0, "Power", "kW"));
            Add("Cooling Type", new DoubleComm(0));                 // needed for pumps..
            Add("Total Fan Power", new DoubleComm(0, "Power", "kW"));    // needed for pumps..
            Add("No Measured Other Power", new DoubleComm(0, "Power", "kW"));
            
            // The culture is read once here; the stored culture fields change later only through
            // SetCulture.
            CultureInfo culture = System.Globalization.CultureInfo.CurrentCulture;
            
            // language information
            Add( "CultureName", new StringComm(culture.Name));
            Add( "CultureId", new IntegerComm(culture.LCID));
            Add( "Currency Symbol", new StringComm( culture.NumberFormat.CurrencySymbol));
            Add( "Currency Decimal Separator", new StringComm(culture.NumberFormat.CurrencyDecimalSeparator));
            Add( "Currency Group Separator", new StringComm(culture.NumberFormat.CurrencyGroupSeparator));

            // The default cost is 0.0001 per kW-h, in the unit "cur/kW-h".
            Add("Cost Of Electricity", new DoubleComm(0.0001, "TimedEnergyCost", "cur/kW-h"));
            
            Add("Para Script", new StringComm());

            Add("Pump Form Data", new PumpFormData() );
            // This must follow the Add, because the PumpFormData accessor looks the child up by
            // name.
            PumpFormData.ContainerNotStoredInDB = false;
            Add("Fan Form Data", new FanFormData() );
            // Default performance data
            Add("Chiller Efficiency", new DoubleComm(1, "ChillerEfficiencyCost", "KW/Tonn"));

            
        }
        /// <summary>
        /// Get a list of cultures, as well as the information
        /// about the different name of each culture.
        /// </summary>
        public virtual List<CultureInfoForEnergy> GetCultureInformation(ICommContext context)
        {
            return GetCultureInformation(false, context);
        }
        /// <summary>
        /// Calls the builder only for its side effect of filling m_infoMap. With rebuild false, the
        /// cached map from an earlier build is returned.
        /// </summary>
        public virtual Dictionary<string, CultureInfoForEnergy> GetCultureInformationMap(bool rebuild, ICommContext context)
        {
            GetCultureInformation(rebuild, context);
            return m_infoMap;
        }
        /// <summary>
        /// Get a list of cultures, as well as the information
        /// about the different name of each culture.
        /// </summary>
        public virtual List<CultureInfoForEnergy> GetCultureInformation(bool rebuild, ICommContext context)
        {
            // The cache is built on the first call or whenever rebuild is true, and each build
            // replaces both collections.
            if (rebuild || m_info == null)
            {
                m_info = new List<CultureInfoForEnergy>();
                m_infoMap = new Dictionary<string, CultureInfoForEnergy>();
                foreach (CultureInfo c in CultureInfo.GetCultures(CultureTypes.SpecificCultures))
                {
                    var cultureInfo = new CultureInfoForEnergy();
                    cultureInfo.CultureId = c.LCID;
                    // Commas in the name and display names are turned into hyphens; for example, a
                    // display name "A, B" becomes "A- B".
                    cultureInfo.Name = c.Name.Replace(",", "-");
                    cultureInfo.ParentCultureId = c.Parent.LCID;
                    cultureInfo.DisplayName = c.DisplayName.Replace(",", "-");
                    cultureInfo.ParentDisplayName = c.Parent.DisplayName.Replace(",", "-");
                    cultureInfo.NativeDisplayName = c.NativeName.Replace(",", "-");
                    cultureInfo.NativeParentDisplayName = c.Parent.NativeName.Replace(",", "-");

                    cultureInfo.CurrencySymbol = c.NumberFormat.CurrencySymbol;
                    cultureInfo.CurrencyDecimalSeparator = c.NumberFormat.CurrencyDecimalSeparator;
                    cultureInfo.CurrencyGroupSeparator = c.NumberFormat.CurrencyGroupSeparator;
                    cultureInfo.NumberFormat = c.NumberFormat;
                    // The first culture found under a name is kept and later duplicates are
                    // skipped, so the list and the map grow together.
                    if (!m_infoMap.ContainsKey(cultureInfo.Name))
                    {
                        m_info.Add(cultureInfo);
                        m_infoMap[c.Name] = cultureInfo;
                    }
                }
            }
            return m_info;
        }
        /// <summary>
        /// Set the culture for a given culture string:
        /// i.e. SetCulture("pt-BR")
        /// </summary>
        /// <param name="name"></param>
        /// <param name="context"></param>
        public void SetCulture( string name, ICommContext context)
        {
            // Makes sure the map is built first. A name not in the map, for example a neutral
            // culture such as "pt", leaves every stored value unchanged.
            GetCultureInformation(false, context);
            if (m_infoMap.ContainsKey(name))
            {
                var value = m_infoMap[name];
                ((StringComm)this["CultureName"]).Value = value.Name;
                ((IntegerComm)this["CultureId"]).Value = value.CultureId;
                ((StringComm)this["Currency Symbol"]).Value = value.CurrencySymbol;
                ((StringComm)this["Currency Decimal Separator"]).Value = value.CurrencyDecimalSeparator;
                ((StringComm)this["Currency Group Separator"]).Value = value.CurrencyGroupSeparator;
            }
        }
        public void CalculateResults(ICommContext context)
        {
        }
    }
}

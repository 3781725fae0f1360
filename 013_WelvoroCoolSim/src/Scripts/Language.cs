using System;
using System.Collections.Generic;
using System.Linq;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Extensions;

namespace Welvoro.CoolSim.Scripts
{
  /// <summary>
  /// Registered under the name "Language"; the host runs it only when CanRun returns true for the
  /// current rule action.
  /// </summary>
  [CompiledScript("Language")]
  public class Language : CompiledScriptEntry
  {
    /// <summary>
    /// List of supported local language translations.  Only list translations where label names are different from Modelica parameter names.
    /// Each element is an array of 2, where the first element is the standard UTD parameter name and the 2nd is the label used for display.
    /// If a language is not translated, then the translated string is left blank so the label will default to the parameter name.
    /// The first element of the array is the Modelica parameter name.
    /// </summary>
    /// <remarks>Translations are case insensitive</remarks>
    private static readonly string[,] s_translations = new string[,] { 
        // Catalog Translations
        {"MakerName" , "Manufacturer"}, 
        {"ModelName" , "Model"}, 
        {"ModelGroupName" , "Group"}, 
        {"ModelRevision" , "Revision"},
        {"ModificationDate" , "Last Updated"},
        // CRAC specific Translations
        // New or renamed parameter UTD translations
        {"Flow", "Flow Direction"},
        {"FlowRate" , "Flow Rate"},
        {"SupplyTemperature" , "Supply Temperature"},
        {"CelingExtension" , "Has Ceiling Extension"},
        {"ThermostatTemperature" , "Thermostat Temperature"},
        {"CoolingCapacity" , "Cooling Capacity"},
        {"TemperatureDrop" , "Temperature Drop"}
      };

    /// <summary>
    /// Only add translations when the menu is first initialized for this CAT (UTD)
    /// </summary>
    public override bool CanRun(ICommContext context)
    {
      // Runs only for the "InitializeLanguage" action, so labels are added once at language setup
      // and not on every rule action.
      return RuleAid.Action(context.GetDataItem("RuleAction")) == "InitializeLanguage";
    }

    public override void DoWork(ICommContext context)
    {
      IDataSystem data = context.CurrentApplication.GetDataSystem(context);
      // GetLength(0) counts rows (pairs), not the total 2 x N elements, so each pair is registered
      // once.
      for (int i = 0; i < s_translations.GetLength(0); i++)
      {
        // Column 0 is the parameter name, column 1 the en-US display label; every pair goes to the
        // same "Welvoro.CoolSim.Comms.Crac" target.
        data.AddLocalizationItem(s_translations[i, 0], true, "Welvoro.CoolSim.Comms.Crac", "", "", -1, "en-US", s_translations[i, 1], context);
      }
    }
  }
}

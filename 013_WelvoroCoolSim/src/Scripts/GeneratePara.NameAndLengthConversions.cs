/*
 * Converts names and lengths for parameter generation: empty names are rejected and others go to
 * RackLayout.SolverName, lengths convert at 0.3048 meters per foot, and 1-based indexes become
 * spreadsheet-style column letters.
 */
using System;
using System.Xml.Serialization;
using System.CodeDom.Compiler;
using System.Globalization;
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.CSharp.RuntimeBinder;
using Microsoft.VisualBasic;
using Welvoro.Comm.Utils;
using Welvoro.RSFLib;

namespace Welvoro.CoolSim.Scripts
{
    public partial class GeneratePara : CompiledScriptEntry
    {
        private static string ConvertName(string inputName, string inputType, object inputNum)
        {
            // Empty names raise ParaFileDataError, naming the type and child number.
            if (inputName.Length == 0) {
                throw new ParaFileDataError(string.Format(CultureInfo.InvariantCulture, "GeneratePara.py: Empty name of type: {0}, child number {1}", inputType, inputNum));
            }
            return Welvoro.CoolSim.Forms.Models.RackLayout.SolverName(inputName);
        }
        private static object MetersToFeet(object length)
        {
            // Dynamic dispatch resolves the division at run time.
            return (dynamic)length / 0.3048;
        }
        private static object FeetToMeters(object length)
        {
            return (dynamic)length * 0.3048;
        }
        private static string GetColLetter(int x)
        {
            // For x = 28: mod 1 gives 'B', and higher 1 recurses to 'A', so "AB".
            int mod = Py.Mod(x - 1, 26);
            string str = ((char)(65 + mod)).ToString();
            int higher = Py.FloorDiv(x - 1, 26);
            // For x = 26, higher is 0, so only "Z" is returned.
            if (higher > 0) {
                return (GetColLetter(higher) + str);
            }
            return str;
        }
    }
}

/*
 * Builds one "setval" line from two three-value points and optional trailing text, then writes it
 * out through PrintIndented.
 */
using System;
using Welvoro.CoolSimRSFLib;
using Welvoro.CoolSim;
using Welvoro.RSFLib;
using Welvoro.Comm;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim.Scripts;

namespace Welvoro.CoolSim.Scripts
{
    public partial class GenerateModel : CompiledScriptEntry
    {
        
        private void PrintSetval(object[] point1, object[] point2, String additionalValues)
        {
            string str = "setval point1 {";
            // Only elements 0 to 2 of each array are read, each dispatched at runtime to a
            // HandleNumber overload before Py.Str.
            str += Py.Str(HandleNumber((dynamic)point1[0])) + " " + Py.Str(HandleNumber((dynamic)point1[1])) + " " + Py.Str(HandleNumber((dynamic)point1[2]));
            str += "} point2 {";
            str += Py.Str(HandleNumber((dynamic)point2[0])) + " " + Py.Str(HandleNumber((dynamic)point2[1])) + " " + Py.Str(HandleNumber((dynamic)point2[2]));
            str += "}";
            // The separating space is added only when extra text exists.
            if (additionalValues != "")
            {
                str += " ";
                str += additionalValues;
            }
            PrintIndented(str);

        }
    }
}

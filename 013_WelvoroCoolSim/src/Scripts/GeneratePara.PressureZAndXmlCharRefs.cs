using System;
using Welvoro.Comm.Utils;
#pragma warning disable CS0162
using Welvoro.Comm.Gui;
namespace Welvoro.CoolSim.Scripts
{
    public partial class GeneratePara: CompiledScriptEntry
    {
        private void PressureZDefaults()
        {
            // Zero slices with an empty value list.
            Print("#Default Pressure Z Slices");
            Print("CS_pres_z_slices_count = 0");
            Print("CS_pres_z_value = [0]*0");
        }
        private static string GrilleAsciiXmlCharRefEncode(string s)
        {
            System.Text.StringBuilder sb = new System.Text.StringBuilder();
            for (int i = 0; i < s.Length; i++)
            {
                char c = s[i];
                // ASCII passes through unchanged, including '&', so an existing "&#" in the input
                // is not escaped.
                if (c < 128)
                {
                    sb.Append(c);
                    continue;
                }
                int cp;
                // A valid surrogate pair becomes one reference for the full code point, e.g.
                // U+1F600 gives "&#128512;" rather than two references; a lone surrogate falls
                // through and is written as its own value.
                if (Char.IsHighSurrogate(c) && i + 1 < s.Length && Char.IsLowSurrogate(s[i + 1]))
                {
                    cp = Char.ConvertToUtf32(c, s[i + 1]);
                    i++;
                }
                else
                {
                    cp = (int)c;
                }
                sb.Append("&#").Append(cp).Append(';');
            }
            return sb.ToString();
        }
        private static string GrilleAsciiXmlCharRefRepr(string s)
        {
            // Encoding runs first, so the Python literal holds only ASCII.
            return Py.Repr(GrilleAsciiXmlCharRefEncode(s));
        }
    }
}

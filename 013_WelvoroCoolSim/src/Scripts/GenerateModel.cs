/*
 * Declares constants and field state for the GenerateModel compiled script: three detail levels,
 * indentation settings, handles to an app, document, package and room, and tile row data.
 */
using Welvoro.CoolSim.Comms;
using System.Collections.Generic;

namespace Welvoro.CoolSim.Scripts
{
    using Welvoro.Comm;
    using Welvoro.Comm.Utils;
    using Welvoro.Comm.Gui;

    [CompiledScript("GenerateModel")]
    public partial class GenerateModel : CompiledScriptEntry
    {
        /// <summary>
        /// Detail levels numbered 0, 1 and 2 from coarsest to finest.
        /// </summary>
        const int Coarse= 0;
        const int Medium= 1;
        const int Fine  = 2;
    
        const string Indent= "    ";

        /// <summary>
        /// Count of Indent units, starting at zero.
        /// </summary>
        int m_indentLevel= 0;
        object m_app;
        CoolSimDoc m_doc;
        object m_package;
        object m_room;

        double m_density;
        int m_meshDensity;

        List<TileRow> m_tilerows;
        double m_tilesPerSqFt;
        int[] m_tileGridDims;
        double m_tileBottom;
    }
}

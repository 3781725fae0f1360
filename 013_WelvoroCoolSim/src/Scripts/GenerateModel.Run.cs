/*
 * Runs as a compiled script entry: Run returns at once when no App is set, otherwise reads the
 * app's units and starts an empty object list.
 */
using System.Collections.Generic;
using Welvoro.Comm;
using Welvoro.Comm.Gui;
using System.Windows.Forms;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim;
using Welvoro.CoolSim.Comms;
using static Welvoro.CoolSim.Comms.Crac;

namespace Welvoro.CoolSim.Scripts
{
    public partial class GenerateModel : CompiledScriptEntry
    {
        public GenerateModel(): base()
        {}
        
        public void Run()
        {
            // With no App there is no unit collection to read, so the script does nothing.
            if (App == null )
                return;
                       
            UnitCollection units = App.Units;            
            List<IObject> objList = new List<IObject>();
        }
    }
}

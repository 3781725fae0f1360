using Welvoro.Comm.Context.Event;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Utils.Mui;
using Welvoro.Comm.Utils.Mui.Window;
using Welvoro.Comm.Utils.Mui.Dialog;
using Welvoro.Comm.Utils.Mui.Dialog.Config.Page;
using Welvoro.Comm.Utils.Mui.Dialog.Config;
using Welvoro.Comm.Utils.Element;
using Welvoro.Comm.Utils.Collections;
using Welvoro.Comm.Utils.Common;
using Welvoro.Unit;
using Welvoro.Comm.Utils.Mui.Dialog.Config.Action;
using Welvoro.CoolSimRSFLib.Unit;
using Welvoro.CoolSimRSFLib.Prop;
using Welvoro.CoolSimRSFLib.Model;
using Welvoro.CoolSim.Model;

namespace Welvoro.CoolSim.Scripts {
	public partial class GeneratePara : CompiledScriptEntry {
	}
}

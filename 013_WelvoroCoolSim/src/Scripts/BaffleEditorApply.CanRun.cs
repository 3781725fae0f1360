using Welvoro.Comm.Context;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Utils;

namespace Welvoro
{
	namespace CoolSim
	{
		namespace Scripts
		{
			public partial class BaffleEditorApply : Welvoro.Comm.Utils.CompiledScriptEntry
			{
				public override bool CanRun(ICommContext context)
				{
					// ret is set once any check fails, so later checks are skipped and the first
					// failure stands.
					bool ret = false;

					dynamic action = context.GetDataItem("RuleAction");
					if (!Equals(action, "ApplyValues"))
					{
						ret = true;
					}

					dynamic target = context.GetObject("Target");
					if ((!ret) && ((target == null) || (!Welvoro.Comm.Base.CommFactory.IsOfType(target.GetType(), "EditorViewSpec"))))
					{
						ret = true;
					}

					// This call runs only when the earlier checks passed, so the target is an
					// editor view spec that provides a gui aid and front copy.
					dynamic ba = null;
					if (!ret)
						ba = ((IGuiSetupAid)target.GetGuiAid()).GetFrontCopy(context);
					if ((!ret) && (!Welvoro.Comm.Base.CommFactory.IsOfType(ba.GetType(), "Baffle")))
					{
						ret = true;
					}
					// Inverted so the script runs only when all three checks pass.
					return !ret;
				}//end CanRun()
			}//end BaffleEditorApply

		}
	}
}

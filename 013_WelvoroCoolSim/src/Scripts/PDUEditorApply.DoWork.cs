using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Scripts
{
  public partial class PDUEditorApply: CompiledScriptEntry
  {
    /// <summary>
    /// Public and parameterless; this class adds no state of its own.
    /// </summary>
    public PDUEditorApply ()
    {
    }

    /// <summary>
    /// Writes the editor's values back to the PDU: the end point fields hold its size and the
    /// start point its lower corner, then its flow, temperature rise and heat load, its number of
    /// supplies and returns, and the standard, turning vane or plug fan supply; the editor is then
    /// refreshed from the edited copy.
    /// </summary>
    public override void DoWork(ICommContext context)
    {
      dynamic target = context.GetObject("Target");
      IGuiSetupAid guiAid = target.GetGuiAid();
      dynamic pdu = guiAid.GetFrontCopy(context);
      if (!CommFactory.IsOfType(pdu.GetType(), "PDU"))
        return;

      EditorSnap.Apply(guiAid, pdu, context);

      EditorAid.PlaceFromStartAndSize(guiAid, context);

      pdu.FlowRate.Value = EditorAid.Data(guiAid, "Flow Rate", context).Value;
      pdu.DeltaT.Value = EditorAid.Data(guiAid, "DeltaT", context).Value;
      pdu.HeatLoad.Value = EditorAid.Data(guiAid, "Heat Load", context).Value;

      int numberOfIo = (int)EditorAid.Temp(guiAid, "NumberOfIo", context).Value;
      if (numberOfIo >= 1 && numberOfIo != pdu.NumberOfIO.Value)
      {
        pdu.NumberOfIO.Value = numberOfIo;
        pdu.AutoUpdateSupplies(numberOfIo, context);
        pdu.AutoUpdateReturns(numberOfIo, context);
      }

      // Turning vane and plug fan exclude each other; the standard supply has neither.
      bool turningVane = Py.Truth(EditorAid.Data(guiAid, "Turning Vane", context).Value);
      bool plugFan = !turningVane && Py.Truth(EditorAid.Data(guiAid, "Plug Fan", context).Value);
      pdu.UseTurningVane = turningVane;
      pdu.UsePlugFan = plugFan;
      if (plugFan)
        pdu.UpdatePlugFans(EditorAid.Data(guiAid, "Plug Fan Diameter", context), EditorAid.Data(guiAid, "Plug Fan Height", context), context);
      else
        pdu.PlugFans.ClearAll();

      guiAid.ScriptRequestsRefresh = false;
      guiAid.ScriptRequestsRefreshFromCopy = true;
    }
  }
}

/*
 * Decides whether a block edit needs handling and, for a new block, swaps the document's original
 * object for a duplicate of the edited data. CanRun builds a skip flag from three checks on the
 * rule action, the target type and the front-copy type, and returns its negation. DoWork takes the
 * data handler's edited block, removes and closes the original, and adds the duplicate to the root
 * document. It then points the target and handler at the duplicate's GUID and reloads. DoWork does
 * not repeat CanRun's action or target-type checks.
 */
using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Scripts {
  /// <summary>
  /// Runs when validating and before Commit of a block edit.
  /// Purpose: replaces the original of a new block with a copy of the edited data in GUI level.
  /// </summary>
  [CompiledScript("BlockEditorBeforeCommit")]
  public class BlockEditorBeforeCommit : CompiledScriptEntry {
    /// <summary>
    /// Returns true only for action "BeforeCommit" on an EditorViewSpec target whose front copy is
    /// not a PDU; for example, action "Validate" sets result true and the method returns false.
    /// </summary>
    public override bool CanRun(ICommContext context) {
      var result = false;
      dynamic action = context.GetDataItem("RuleAction");
      if (!Equals(action, "BeforeCommit")) {
        result = true;
      }

      dynamic target = context.GetObject("Target");
      if (!result && !CommFactory.IsOfType(target.GetType(), "EditorViewSpec")) {
        result = true;
      }

      // Evaluated only while result is still false, so only an EditorViewSpec target is asked
      // for its GUI aid.
      dynamic frontCopy = result ? null : ((IGuiSetupAid)target.GetGuiAid()).GetFrontCopy(context);
      // frontCopy is null once result is true, but !result short-circuits before GetType is called
      // on it.
      if (!result && CommFactory.IsOfType(frontCopy.GetType(), "PDU")) {
        result = true;
      }

      return !result;
    }

    public override void DoWork(ICommContext context) {
      var mapp = context.CurrentMainApplication;
      dynamic currrntApp = context.CurrentApplication;
      var rootDoc = currrntApp.CurrentContext.CurrentRootDocument;

      dynamic target = context.GetObject("Target");
      IGuiSetupAid guiAid = (IGuiSetupAid)target.GetGuiAid();
      dynamic frontCopy = guiAid.GetFrontCopy(context);
      if (CommFactory.IsOfType(frontCopy.GetType(), "IBlock")) {
        dynamic dh = guiAid.GetDataHandler(context);
        var dhData = dh.DataCopy;
        var dhDefaults = dh.Defaults;
        // The edited block is the first entry of the handler's copied data.
        var block = dhData[0];
        var defaultBlock = dhDefaults[0];

        if (guiAid.IsNewObject()) {
          dynamic toBeCopied = guiAid.GetOriginalObject(context);
          if (toBeCopied != null) {
            rootDoc.RemoveObject(toBeCopied, context);
            toBeCopied.CloseOut(context);
            var copied = block.Duplicate(block.Name);
            // Start point values are read before the edited block is closed out, and are reapplied
            // below only to irregular polygon blocks.
            var startX = EditorAid.Temp(guiAid, "Start Point X", context).Value;
            var startZ = EditorAid.Temp(guiAid, "Start Point Z", context).Value;
            block.CloseOut(context);
            rootDoc.AddGeometryObject(copied, true, false, false, context);
            if (CommFactory.IsOfType(copied.GetType(), "IrregularPolygonBlock")) {
              var relevAbs = EditorAid.Temp(guiAid, "Absolute Values", context).Value;
              // A truthy "Absolute Values" setting selects UpdateVerticesFromAbsolute; otherwise
              // UpdateAbsoluteVertices runs.
              if (Py.Truth(relevAbs)) {
                copied.UpdateVerticesFromAbsolute(context);
              } else {
                copied.UpdateAbsoluteVertices(context);
              }
              copied.Transform.Translation.X.Value = startX;
              copied.Transform.Translation.Z.Value = startZ;
            }
            //Explicitly reset the DataPath.
            target.DataPath = copied.GUID;
            // Target and handler both take the duplicate's GUID, so ReloadData reads the newly
            // added object rather than the removed original.
            dh.DataPath = copied.GUID;
            dh.ReloadData(context);
            bool synching = guiAid.IsSynching(context);
            // The two refresh requests are exclusive: synching asks for a plain refresh, otherwise
            // a refresh from the copy.
            guiAid.ScriptRequestsRefresh = synching;
            guiAid.ScriptRequestsRefreshFromCopy = !synching;
          }
        }
        // Runs for every IBlock front copy, new or not, and its result is discarded.
        guiAid.GetFrontCopy(context);
      }
    }
  }
}

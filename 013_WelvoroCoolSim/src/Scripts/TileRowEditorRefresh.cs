/*
 * Lets the script run only for a "PostRefreshValues" rule action on an EditorViewSpec target whose
 * front copy is a TileRow.
 */
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Utils;
using System.Linq;
using Welvoro.Comm.Base;
using System;

namespace Welvoro.CoolSim.Scripts {
  [CompiledScript("TileRowEditorRefresh")]
  public partial class TileRowEditorRefresh : CompiledScriptEntry {
    public override bool CanRun(ICommContext context) {
      bool cannotRun = false;
      dynamic actionObj = context.GetDataItem("RuleAction");

      if (!Equals(actionObj, "PostRefreshValues")) {
        cannotRun = true;
      }

      dynamic target = context.GetObject("Target");
      // Each check runs only while the earlier ones passed.
      if (!cannotRun && !CommFactory.IsOfType(target.GetType(), "EditorViewSpec")) {
        cannotRun = true;
      }

      if (!cannotRun) {
        // Reached only for EditorViewSpec targets, so GetGuiAid is never called on other types.
        dynamic frontCopy = ((IGuiSetupAid)target.GetGuiAid()).GetFrontCopy(context);
        if (!CommFactory.IsOfType(
              frontCopy.GetType(), "TileRow"
            )
        ) {
          cannotRun = true;
        }
      }

      return !cannotRun;
    }

    /// <summary>
    /// Joins Py.Str of 1 through count with commas; a count of 0 gives an empty string, and a
    /// negative count makes Enumerable.Range throw.
    /// </summary>
    static string Numbered(int count) {
      return string.Join(",",
        Enumerable.Range(1, count)
          .Select(Py.Str)
        );
    }
  }
}

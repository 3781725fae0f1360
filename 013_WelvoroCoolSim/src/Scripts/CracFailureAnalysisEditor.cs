/*
 * Builds the editor screen for a CRAC failure analysis, in which a baseline run and up to three
 * variations each set every CRAC's on state, air flow and supply air temperature. CanRun lets
 * DoWork proceed only for a "BuildSpec" action on an EditorViewSpec target. DoWork then registers
 * temporary values on the GUI aid, including one On, one flow and one temperature value per CRAC
 * and run. It builds a General tab with notes and warnings from a scan of the CRACs, then calls
 * addRunTab once per run. The value names built in DoWork ("C1" + run, "C1FR" + run, "C1T" + run)
 * must match the paths that addRunTab puts in table rows and that EnableRunSettings looks up.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Microsoft.CSharp;
using Welvoro;
using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Interfaces;

namespace Welvoro.CoolSim.Scripts
{
  [CompiledScript(@"CracFailureAnalysisEditor")]
  public class CracFailureAnalysisEditor: CompiledScriptEntry
  {
    // Baseline plus the three variations.
    public const int MaxRuns = 4;
    public override bool CanRun(ICommContext context)
    {
      var cannotRun = false;
      dynamic action = context.GetDataItem("RuleAction");
      if (!Equals(action, "BuildSpec")) {
          cannotRun = true;
          } 

      // Because of the cannotRun check below, the target's type is tested only when the action is
      // "BuildSpec".
      dynamic target = context.GetObject("Target");
      if (!cannotRun
          && !CommFactory.IsOfType(target.GetType(), "EditorViewSpec")) {
          cannotRun = true;
          } 
      return !cannotRun;
    }

    public override void DoWork(ICommContext context)
    {
      dynamic app = context.CurrentApplication;
      dynamic root = app.Session.CurrentContext.CurrentRootDocument;
      dynamic target       = context.GetObject("Target");
      IGuiSetupAid aid     = target.GetGuiAid();
      // When the front copy is not a CracFailureAnalysisComm, the method returns before anything
      // is added to the view.
      dynamic front        = aid.GetFrontCopy(context);

      if (!CommFactory.IsOfType(front.GetType(), "CracFailureAnalysisComm"))
        return;

      // These labels are keyed by path and are used when the widgets for "UseCracFailureAnalysis"
      // and "Variations" are built further down.
      aid.AddLabel("UseCracFailureAnalysis", "Run CRAC parameter variations");
      aid.AddLabel("Variations", "Variations");

      string tempUnit = context.CurrentMainApplication.GetPreferredUnitsForQuantity("Temperature", context);
      string volFlux  = context.CurrentMainApplication.GetPreferredUnitsForQuantity ("VolumeFlowRate", context);

      // The range 0 to 3 allows at most MaxRuns - 1 variations besides the baseline.
      var variations = new IntegerComm { Name = "Variations", RangeMin = 0, RangeMax = 3 };
      aid.AddToTemp(variations, context);

      // Counts of CRACs not on Supply Temperature and of CRACs that are off.
      var tempFaultyCracCount = new IntegerComm { Name = "tempFaultyCracCount", Value = 0 };
      // Both counts start at 0 and are overwritten once the CRAC scan below has run.
      aid.AddToTemp(tempFaultyCracCount, context);
      var tempCracOffCount  = new IntegerComm { Name = "tempCracOffCount",  Value = 0 };
      aid.AddToTemp(tempCracOffCount,  context);

      var refreshAll      = new BoolComm(false) { Name = "RefreshAll" };
      aid.AddToTemp(refreshAll, context);
      var individualValue = new BoolComm(false) { Name = "Individual Value Changed" };
      aid.AddToTemp(individualValue, context);
      var turnedOn        = new BoolComm(false) { Name = "TurnedOn" };
      aid.AddToTemp(turnedOn, context);

      // This list drives every per-CRAC loop and table row in this file. When it is empty, no
      // per-CRAC values are made and only the information notes appear.
      List<Crac> cracs = root.GetActiveChildrenUnderRoot<Crac>(context);

      // One On switch per CRAC and run, on by default.
      for (int run = 0; run < MaxRuns; run++) {
        // The run number is appended with no separator: CRAC "C1" in run 2 gives the On value
        // "C12".
        string suffix = run.ToString();
        foreach (dynamic crac in cracs) {
          string name = crac.Name;
          // BoolComm(true) gives every CRAC a default of on in every run, the baseline included.
          var onBox  = new BoolComm(true) { Name = name + suffix };
          aid.AddToTemp(onBox, context);
          aid.AddLabel(onBox.Name, "");
        }
      }

      // One air flow and one supply air temperature box per CRAC and run.
      for (int run = 0; run < MaxRuns; run++) {
        string suffix = run.ToString();
        foreach (dynamic crac in cracs) {
          string name = crac.Name;
          // For example "C1FR0" is CRAC C1's air flow in the baseline, shown in the user's
          // preferred flow units.
          var flowBox = new DoubleComm { Quantity = "VolumeFlowRate", PreferredUnits = volFlux, Name = name + "FR" + suffix };
          aid.AddToTemp(flowBox, context);
        }
      }
      for (int run = 0; run < MaxRuns; run++) {
        string suffix = run.ToString();
        foreach (dynamic crac in cracs) {
          string name = crac.Name;
          // For example "C1T3" is CRAC C1's supply temperature in variation 3.
          var tempBox = new DoubleComm { Quantity = "Temperature", PreferredUnits = tempUnit, Name = name + "T" + suffix };
          aid.AddToTemp(tempBox, context);
        }
      }

      var generalGroup = new EditorGroupViewSpec
      {
        Name = "General",
        Label = "General",
        ScrollType = ScrollTypes.Both
      };
      // Each container is added to its parent first and then passed to UpdateContainerViewSpec,
      // and the same pattern is used for every container below.
      target.Add(generalGroup);
      aid.UpdateContainerViewSpec(generalGroup, context);

      var generalVertLayout = new VerticalLayoutViewSpec
      {
        Name = "GeneralVertLayout",
        IgnoreLabels = true
      };
      generalGroup.Add(generalVertLayout);
      aid.UpdateContainerViewSpec(generalVertLayout, context);

      var useCracFailureAnalysisGr = new LineGroupViewSpec
      {
        Name = "UseCracFailureAnalysisGr",
        Label = "",
        ShowBorder = false
      };
      generalVertLayout.Add(useCracFailureAnalysisGr);
      aid.UpdateContainerViewSpec(useCracFailureAnalysisGr, context);
      // This places the widget for the "UseCracFailureAnalysis" path inside the borderless line
      // group.
      aid.GetViewSpecForPath("UseCracFailureAnalysis", useCracFailureAnalysisGr, true, context);

      var variationsQty = new LineGroupViewSpec
      {
        Name = "VariationsQty",
        Label = "",
        ShowBorder = false
      };
      generalVertLayout.Add(variationsQty);
      aid.UpdateContainerViewSpec(variationsQty, context);
      // This is the Variations integer registered above, so its input is limited to 0 through 3.
      aid.GetViewSpecForPath("Variations", variationsQty, true, context);

      // A model with no CRACs has nothing to vary, so say so.
      if (cracs.Count == 0)
        ((dynamic)generalVertLayout).Add(new NoteViewSpec
        {
          Name = "CRACMessage",
          Kind = "Info",
          Heading = "No CRACs in this model",
          Label = "Parameter variations change CRACs between runs. "
            + "Add a CRAC to the model to set them up."
        });
      else
        ((dynamic)generalVertLayout).Add(new NoteViewSpec
        {
          Name = "CRACMessage",
          Kind = "Info",
          Heading = "Each run is solved separately",
          Label = "The model is meshed once, then the baseline and each "
            + "variation are solved in turn. Set each run's CRACs on its own tab."
        });

      // Variations need every CRAC on the Supply Temperature cooling method,
      // so CRACs on another method are listed in a warning.
      var notSupplyCracs = new List<string>();
      var offCracs = new List<string>();
      foreach (dynamic crac in cracs) {
        // Any cooling method value other than 3 puts the CRAC's name in the warning list.
        if (crac["Cooling Method"].Value != 3)
          notSupplyCracs.Add(crac.Name);

        // A CRAC whose fan and coil are both off is flagged too.
        var fanOn = crac["Fan On"].Value;
        var coilOn = crac["Coil On"].Value;
        // A CRAC is listed only when both values are falsy, so a CRAC with just its fan on is not
        // flagged.
        if (!(Py.Truth(coilOn) || Py.Truth(fanOn)))
          offCracs.Add(crac.Name);
      };

      // EditorAid.Temp looks up the temporary values registered earlier by name and stores the
      // scan results in them.
      EditorAid.Temp(aid, "tempFaultyCracCount", context).Value = notSupplyCracs.Count;
      EditorAid.Temp(aid, "tempCracOffCount", context).Value = offCracs.Count;

      // The heading changes with the count: 1 gives "1 CRAC is not on Supply Temperature", while 2
      // gives "2 CRACs are not on Supply Temperature" and the label lists both names.
      if (notSupplyCracs.Count > 0)
        ((dynamic)generalVertLayout).Add(new NoteViewSpec
        {
          Name = "CRACWarnMessage",
          Kind = "Warning",
          Heading = notSupplyCracs.Count == 1
            ? "1 CRAC is not on Supply Temperature"
            : string.Format("{0} CRACs are not on Supply Temperature", notSupplyCracs.Count),
          Label = "Variations need every CRAC on the Supply Temperature cooling method. "
            + "Change it for " + String.Join(", ", notSupplyCracs) + "."
        });

      if (offCracs.Count > 0)
        ((dynamic)generalVertLayout).Add(new NoteViewSpec
        {
          Name = "CRACOffWarnMessage",
          Kind = "Warning",
          Heading = offCracs.Count == 1
            ? "1 CRAC is off in the model"
            : string.Format("{0} CRACs are off in the model", offCracs.Count),
          Label = "Variations start from every CRAC running. Turn on the fan "
            + "or coil of " + String.Join(", ", offCracs) + "."
        });

      // Shown in each header ("Supply air (\u00b0C)") rather than repeated on
      // every row.
      string tempPrefix = tempUnit == "F" || tempUnit == "C" ? "\u00b0" + tempUnit : tempUnit;
      // The four headers set each run table's column count. "C" becomes "°C" and "F" becomes "°F",
      // while any other unit string is used unchanged.
      var header = new List<string>
      {
        "CRAC",
        "On",
        "Air flow (" + volFlux + ")",
        "Supply air (" + tempPrefix + ")"
      };

      // All MaxRuns tabs (Run0 to Run3) are built here whatever the Variations value is.
      for (int run = 0; run < MaxRuns; run++) {

        // Baseline and each variation is its own tab.
        string note = run == 0
          ? "Solved first. Its settings start as each CRAC's settings in the model."
          : "Clear On to fail a CRAC in this run, or change its air flow "
            + "or supply air temperature.";
        addRunTab(target, aid, context, cracs, run, RunLabel(run), note, header);
      };

      // Set up the Analyzer group.
      var editorAnalyzerView = new EditorAnalyzerViewSpec();
      // The analyzer group is set up after every run tab has been added to the target.
      aid.InitializeAnalyzer(editorAnalyzerView, target, context);

      aid.KeepSynchronized(
        false, context);
    }

    // ----------------------------------------------------------------------
    // Tabs and tables for the run setup.
    // ----------------------------------------------------------------------

    // Baseline is run 0.
    public static string RunLabel(int run) => run == 0 ? "Baseline" : "Variation " + run;

    // Names of each run's tab and table.
    public static string RunTab(int run) => "Run" + run;
    /// <summary>
    /// RunTab(2) gives "Run2" and RunTable(2) gives "RunTable2". These are the names of run 2's tab
    /// and table.
    /// </summary>
    public static string RunTable(int run) => "RunTable" + run;

    // -----------------------------------------------------------------------
    // Greys out one run's air flow and supply air boxes of a CRAC when it is off.
    public static void EnableRunSettings(IGuiSetupAid aid, string cracName, int run,
                                         bool on, ICommContext context)
    {
      // For CRAC "C1" in run 2 this looks up "C1FR2" and "C1T2". A widget not found in the cache
      // is skipped, and Enabled is assigned only when it differs from on.
      foreach (string prefix in new[] { "FR", "T" })
      {
        var widget = aid.GetCachedViewSpec(cracName + prefix + run, context);
        if (widget != null && widget.Enabled != on)
          widget.Enabled = on;
      };
    }

    /// <summary>
    /// Builds one run's tab as a group, then a vertical layout, then a note or caption and last the
    /// table. The table is updated before it is added, so it sits below the caption.
    /// </summary>
    static void addRunTab(dynamic view, IGuiSetupAid aid, ICommContext context,
                          List<Crac> cracs, int run, string label, string caption,
                          List<string> header)
    {
      var group = new EditorGroupViewSpec
      {
        Name = RunTab(run),
        Label = label,
        ScrollType = ScrollTypes.Both
      };
      view.Add(group);
      aid.UpdateContainerViewSpec(group, context);

      var layout = new VerticalLayoutViewSpec
      {
        Name = "RunLayout" + run,
        IgnoreLabels = true
      };
      group.Add(layout);
      aid.UpdateContainerViewSpec(layout, context);

      // NumCols comes from the header, which gives 4 columns, and the first column (the CRAC name)
      // takes 30 percent of the width.
      var table = new TableInputListViewSpec {
        Name = RunTable(run),
        DataPath = aid.GUID,
        HasHeader = true,
        NumCols = header.Count,
        Height = -1,
        Width = -1,
        FirstColumnPercentWidth = 30f,
        ShowCellUnits = false
      };
      aid.UpdateContainerViewSpec(table, context);
      // With no CRACs the table is hidden but still gets its header and is still added to the
      // layout.
      if (cracs.Count == 0) {
        ((dynamic)layout).Add(new NoteViewSpec {
          Name = "NoCracsNote",
          Kind = "Info",
          Heading = "No CRACs in this model",
          Label = "Add a CRAC to the model to vary it between runs."
        });
        table.Visible = false;
      } else {
        ((dynamic)layout).Add(new LabelViewSpec {
          Name = "TableCaption",
          Label = caption
        });
      };
      table.AddHeaderLabels(header);

      foreach (dynamic crac in cracs)
      {
        string name = crac.Name;
        string suffix = Py.Str(run);
        // Each row shows the CRAC name and then binds the On, air flow and supply temperature
        // cells to the values named in DoWork. Any name mismatch would leave a cell unbound.
        table.AddRowData(name, new List<string> {
          name + suffix,
          name + "FR" + suffix,
          name + "T" + suffix
        }, context);
      };

      ((dynamic)layout).Add(table);
    }

  }
}

// Turns the snapping settings of an object into what happens to it when it is
// moved, so the panel can say what will happen rather than make someone do the
// arithmetic. It does none of the moving itself.
//
// Lengths come back as text through a callback: the unit a length shows in is a
// GUI question.
using System.Collections.Generic;
using System.Linq;

namespace Welvoro.CoolSim.Scripts
{
internal static class SnapPlan
{
  /// <summary>
  /// Tolerance for treating a length as 0, so a step left at a tiny float value such as 1e-6 still
  /// counts as no step.
  /// </summary>
  public const double Zero = 1e-5;

  public const string Options = "Options";
  public const string Own = "Own";
  public const string Off = "Off";

  private const string Where = "Edit > Options > Snapping";

  private const string HowItSnaps =
    "Each time it is moved, its lowest corner (smallest X, Y and Z) goes to the "
    + "nearest step, counted from where its grid starts.";

  public static readonly string[] Axes = { "X", "Y", "Z" };

  /// <summary>
  /// Plain data for the snapping panel; Describe fills only the fields that apply, and the rest
  /// stay null or false.
  /// </summary>
  public sealed class View
  {
    public string Mode;
    public bool ShowOptionsNote;
    public bool ShowSteps;
    public bool ShowStart;
    public string Heading;
    public string Detail;
    public string DriftHeading;
    public string DriftDetail;
  }

  // The radio choice.
  public static string Mode(bool usePrefs, bool isAuto)
  {
    // Options wins over the object's own auto flag, so the two flags never show as two radio
    // choices at once.
    if (usePrefs) return Options;
    return isAuto ? Own : Off;
  }

  // Returns false for a choice it does not know.
  public static bool Flags(string mode, bool wasAuto,
    out bool usePrefs, out bool isAuto)
  {
    usePrefs = mode == Options;
    // Under Options the old auto flag is kept unchanged, so switching back to Own or Off later
    // doesn't lose it.
    isAuto = usePrefs ? wasAuto : mode == Own;
    return mode == Options || mode == Own || mode == Off;
  }

  public static View Describe(
    string mode,
    bool prefsOn,
    double[] step,
    double[] own,
    double[] fromParent,
    string parentName,
    System.Func<double, string> length)
  {
    // Off, or Options with prefs turned off, never snaps, so no grid start and no drift warning
    // applies.
    var active = mode == Own || (mode == Options && prefsOn);

    var v = new View
    {
      Mode = mode,
      ShowOptionsNote = mode == Options,
      ShowSteps = mode == Own,
      ShowStart = active,
    };

    // Axes with a non-zero step, in X, Y, Z order; step, own and fromParent must each hold at
    // least three values.
    var stepped = Enumerable.Range(0, 3).Where(i => !isZero(step[i])).ToList();

    if (mode == Options)
    {
      if (!prefsOn)
      {
        v.Heading = "Snapping is off in Options";
        v.Detail = "It is placed freely. To line objects up on a grid, turn on Snap "
          + "objects to a grid under " + Where
          + ", or choose a grid of its own here.";
      }
      else if (stepped.Count == 0)
      {
        v.Heading = "The grid in Options has no steps";
        v.Detail = "Every step under " + Where + " is 0, so it is placed freely.";
      }
      else
      {
        v.Heading = "Snaps every " + StepList(step, stepped, length);
        v.Detail = HowItSnaps + " The steps are set under " + Where + ".";
      }
    }
    else if (mode == Own)
    {
      if (stepped.Count == 0)
      {
        v.Heading = "No steps yet";
        v.Detail = "Enter a step along X, Y or Z to line it up on a grid. "
          + HowItSnaps + " A step of 0 leaves that direction free.";
      }
      else
      {
        v.Heading = "Snaps every " + StepList(step, stepped, length);
        v.Detail = HowItSnaps + " A step of 0 leaves that direction free.";
      }
    }

    // Spelled out because it is the surprise, and easy to touch off: typing a grid
    // start while the step fields are empty (0) gives a grid that shifts each object.
    var drifting = Enumerable.Range(0, 3)
      .Where(i => active && isZero(step[i]) && !isZero(own[i] + fromParent[i])).ToList();
    if (drifting.Count > 0)
    {
      v.DriftHeading = "Each move also shifts it "
        + Join(drifting.Select(i => length(-(own[i] + fromParent[i])) + " along "
                                      + Axes[i]).ToList());
      var along = Join(drifting.Select(i => Axes[i]).ToList());
      v.DriftDetail = "A step of 0 should leave " + along + " alone, but snapping still "
        + "subtracts where the grid starts along " + along + ".";
      var set = drifting.Where(i => !isZero(own[i])).Select(i => Axes[i]).ToList();
      if (set.Count > 0)
        v.DriftDetail += " Set Grid starts at " + Join(set) + " to 0.";
      var inherited = drifting.Where(i => !isZero(fromParent[i])).Select(i => Axes[i]).ToList();
      if (inherited.Count > 0)
        v.DriftDetail += " Along " + Join(inherited) + " it also counts the grid start "
          + "set on " + parentName + ", which it sits in.";
    }

    return v;
  }

  public static string StepList(
    double[] step,
    List<int> axes,
    System.Func<double, string> length)
  {
    // Equal steps merge into one phrase, e.g. 10 on X and Y gives "10 along X and Y" rather than
    // two entries; axes must not be empty.
    if (axes.All(i => isZero(step[i] - step[axes[0]])))
      return length(step[axes[0]]) + " along " + Join(axes.Select(i => Axes[i]).ToList());
    return Join(axes.Select(i => length(step[i]) + " along " + Axes[i]).ToList());
  }

  /// <summary>
  /// Joins with commas and "and": ["X","Y","Z"] gives "X, Y and Z", one item stays as it is, and
  /// none gives "".
  /// </summary>
  public static string Join(List<string> items) =>
    items.Count < 2
      ? string.Join("", items)
      : string.Join(", ", items.Take(items.Count - 1)) + " and " + items[items.Count - 1];

  private static bool isZero(double v) => System.Math.Abs(v) < Zero;
}
}

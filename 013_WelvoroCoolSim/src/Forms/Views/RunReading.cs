/*
 * Two sealed classes made only of public fields, with no behaviour. RunReading records the state
 * of one run, and StageRow records one stage's state, its per-step and per-segment states and its
 * display text. Callers fill and read the fields directly.
 */
#pragma warning disable 0219, 0612, 0618
#region Using Statements
using System;
using System.Windows.Forms;
using System.Drawing.Drawing2D;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Graphics;
using Welvoro.CoolSim.Forms;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.CoolSim.Forms.Models;
#endregion

namespace Welvoro.CoolSim.Forms.Views
{
  public sealed class RunReading
  {
    public int Run;
    public string Label;
    public string Stage;
    public string State;
    /// <summary>
    /// Nullable, so that null can mark an iteration count that is not known, as distinct from zero.
    /// </summary>
    public long? Iteration;
    public string Reason;
    public bool ReportReady;
    public string Message;
    /// <summary>
    /// The start and completion times are nullable, so null marks a run that has not started or has
    /// not finished.
    /// </summary>
    public DateTime? StartedAt;
    public DateTime? CompletedAt;
  }

  public sealed class StageRow
  {
    public string Name;
    public StageState State;
    public StageState[] Steps;
    public string Line;
    public bool Ready;
    public StageState[] Segments;
    public bool Joined;
    public string Caption;
    public string Status;
    public StageState Fetch;
  }
}
#pragma warning restore 0219, 0612, 0618

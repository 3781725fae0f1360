/*
 * Drives the CoolSim status strip. buildSpec creates the progress bar, the panel toggle buttons
 * and the status labels, and refreshValues rewrites their text from the application's modes and
 * busy state. HandleCommandEvent routes incoming commands such as busy start and end, mouse
 * position, key strokes and panel toggles. A SafeTimer, created only on the construction thread,
 * feeds m_timer_TimerUpdate, which throttles to TimerMilliseconds and sends timer notifications
 * and memory samples. Many handlers unhook that handler while they work and rehook it afterwards,
 * coordinated through m_isTimerPaused and m_rehookTimer.
 */
using System;
using System.ComponentModel;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Windows.Forms;
using System.Threading;
using System.Linq;
using Welvoro.Comm.Base;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Guids;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Specs;
using Welvoro.RSFLib;
using Welvoro.Comm.Context;
using System.Reflection;
using Welvoro.Comm.Extensions;
using System.Runtime.ExceptionServices;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Atoms;
using System.Diagnostics;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.CoolSim.Comms;
using System.IO.Compression;

namespace Welvoro.CoolSim.Specs
{
   /// <summary>
   /// Status bar for the CoolSim main window: progress, panel toggle buttons, mouse position,
   /// key echo and admin/debug/alpha/beta mode labels.
   /// </summary>
   public class CoolSimStatusStripViewSpec : StatusStripViewSpec
   {
      #region Variables used for function/behavior...
      /// <summary>
      /// Set by StartAllBusy and cleared by EndAllBusy. refreshValues shows Working… or Ready from
      /// it and uses it to start the progress stopwatch.
      /// </summary>
      private bool m_appIsBusy;

      /// <summary>
      /// Thread that constructed the strip. The timer handler ignores calls from any other thread,
      /// and EngageTimer only creates a timer when called on this thread.
      /// </summary>
      private Thread m_guiThread;

      /// <summary>
      /// Null when no timer exists. DisengageTimer, StartAllBusy and Application.Shutdown cancel it
      /// and set it to null, while PrepareForCloseOut unhooks and cancels it but keeps the
      /// reference.
      /// </summary>
      private SafeTimer m_timer;
      public SafeTimer Timer { get { return m_timer; } }

      /// <summary>
      /// Set true by EngageTimer and StartAllBusy and false by DisengageTimer. resumeTimer,
      /// SendMouseRelease and EndAllBusy only rehook or recreate the timer while it is true.
      /// </summary>
      private bool m_rehookTimer;

      /// <summary>
      /// Changing this does not restart a running SafeTimer, which keeps the interval it was given
      /// in DoWork. The new value takes effect at once in the handler's throttle and in any timer
      /// created later. Example: lowering the default 3000 to 1000 lets notifications fire once
      /// 1000 ms have passed, but no more often than the running timer delivers updates.
      /// </summary>
      [StateProperty(FieldTypes.Integer)]
      [Category("Timer")]
      [Description("")]
      public virtual System.Int32 TimerMilliseconds
      {
         get { return m_timerMilliseconds; }
         set
         {
            if(m_timerMilliseconds != value)
            {
               m_timerMilliseconds = value;
            }
         }
      }

      /// <summary>
      /// Reports whether a SafeTimer instance exists, not whether its handler is currently hooked,
      /// so a paused timer still reads as true. Setting it calls EngageTimer or DisengageTimer with
      /// CurrentContext.
      /// </summary>
      [StateProperty(FieldTypes.String50)]
      [Category("Timer")]
      [Description("")]
      public virtual System.Boolean IsTimerActive
      {
         get
         {
            return(m_timer != null) ? true : false;
         }
         set
         {
            if(value == true)
               this.EngageTimer(CurrentContext);
            else
               this.DisengageTimer(CurrentContext);
         }
      }
      /// <summary>
      /// Starts true so that RefreshTimerStatus disengages the timer until AppIsUp clears the flag.
      /// It is also true while a handler has unhooked m_timer_TimerUpdate for the duration of its
      /// work.
      /// </summary>
      private bool m_isTimerPaused = true;

      private LabelViewSpec m_labelView;//To display X and Y, for drawing
      private LabelViewSpec m_hoverInfo;
      private LabelViewSpec m_adminInfo;//If admin mode is on, this will display something.
      private LabelViewSpec m_debugInfo;//If debug is on, this will display something.
      private LabelViewSpec m_betaInfo;
      private LabelViewSpec m_alphaInfo;
      private LabelViewSpec m_appStatus;
      private LabelViewSpec m_objStatus;
      private LabelViewSpec m_docStatus;
      private ProgressBarViewSpec m_progressView;

      private UnitsManager unitManager;
      /// <summary>
      /// Spinner frames cycled by updateSimpleProgressView, one step per call, with
      /// m_toggleAliveStatus as the index.
      /// </summary>
      private readonly String[] m_aliveStrings = new[] { "/", "-", "\\", "|", "/", "+", "\\", "|" };
      private Int32 m_toggleAliveStatus = 0;
      private String prvsLengthUnit;
      /// <summary>
      /// Hidden spinner label whose frame is advanced on every command this strip handles.
      /// </summary>
      private LabelViewSpec m_simpleProgressView;

      /// <summary>
      /// Panel toggle buttons. Their ValueChanged events fire the matching Toggle commands, and
      /// refreshToggles keeps their Checked states in line with the app spec.
      /// </summary>
      private ButtonViewSpec m_toggleMsgView;
      private ButtonViewSpec m_toggleTreeView;
      private ButtonViewSpec m_toggleTasksView;
      private ButtonViewSpec m_toggleMousePos;


      //memory diagnostics
      private Int32 m_timerMilliseconds = 3000;
      private Boolean m_showMemoryChart = false;
      private LabelViewSpec m_memoryView;
      private ChartPanelViewSpec m_chartMemory;
      private ChartLineViewSpec m_totalMachine;
      private ChartLineViewSpec m_totalProcess;
      private ChartLineViewSpec m_totalGC;
      private ChartLineComm m_machineData;
      private ChartLineComm m_processData;
      private ChartLineComm m_gcData;
      /// <summary>
      /// Caps each memory queue: addNextMemoryIteration dequeues once an enqueue brings the count
      /// to this value, so at most 99 samples remain after each call.
      /// </summary>
      private const Int32 MaxVisibleIterations = 100;
      /// <summary>
      /// Latest total machine memory, read on every sample. refreshMemoryViews uses it as the
      /// chart's Y maximum and as the percentage denominator.
      /// </summary>
      private UInt64 m_totalMachineMemory;
      private Queue<UInt64> m_totalMachineData;
      private Queue<Int64> m_totalProcessData;
      private Queue<Int64> m_totalGCData;


      private LabelViewSpec m_currentKeyCommand;
      /// <summary>
      /// Short key codes currently held, with the most recent on top. KeyUp removes an entry from
      /// any depth.
      /// </summary>
      private Stack<String> m_keysDown;
      /// <summary>
      /// Short key codes in the order they were pressed since the last clear. KeyUp does not remove
      /// entries, so the echo keeps earlier keys until KeyAllUp, a trigger or clearStaleKeyEcho
      /// clears it.
      /// </summary>
      private List<String> m_keysSequence;

      /// <summary>
      /// Modifier flags copied from the data of the last KeyDown or KeyUp event. They only add the
      /// Ctrl+, Alt+ and Shift+ prefixes to the echo and feed the stale-echo check.
      /// </summary>
      private Boolean m_isCtrl;
      private Boolean m_isShift;
      private Boolean m_isAlt;

      /// <summary>
      /// Set by MultiKeyStrokeTrigger so that the next KeyDown or KeyUp is marked handled and
      /// ignored. Every KeyStrokeAction clears it again.
      /// </summary>
      private Boolean m_skipNextValidKey;


      /// <summary>
      /// Measures how long the strip has been busy or showing progress, across refreshes, so that
      /// busy spells shorter than 400 ms never show the progress bar.
      /// </summary>
      private readonly Stopwatch m_activeFor = new Stopwatch();
      /// <summary>
      /// Held while the timer is cancelled and dropped or newly created, in PrepareForCloseOut,
      /// StartAllBusy, EndAllBusy and Application.Shutdown.
      /// </summary>
      private Object m_statusLock = new Object();
      /// <summary>
      /// Construction time. The admin label's running time and the RunningTimeMinutes notification
      /// value are both measured from it.
      /// </summary>
      private DateTime m_startTime;

      #endregion

      /// <summary>
      /// Only allocates the key and memory collections and records the current thread. No timer
      /// exists until EngageTimer or EndAllBusy creates one.
      /// </summary>
      public CoolSimStatusStripViewSpec()
      {
         m_keysDown = new Stack<String>();
         m_keysSequence = new List<String>();

         m_totalMachineData = new Queue<UInt64>();
         m_totalProcessData = new Queue<Int64>();
         m_totalGCData = new Queue<Int64>();
         m_guiThread = Thread.CurrentThread;
         m_rehookTimer = false;
         m_timer = null;
         m_startTime = DateTime.Now;
      }

      /// <summary>
      /// Runs on each SafeTimer update. Calls off the construction thread return at once, and after
      /// close-out preparation nothing is done. Every update clears a stale key echo, but the
      /// notification and the memory sample run only once TimerMilliseconds have passed since
      /// m_lastTimerFire. Example: with 3000 ms and the last fire at 10.0 s, an update at 12.5 s
      /// only checks keys, and one at 13.0 s fires and moves m_lastTimerFire to 13.0 s. Exceptions
      /// are caught and discarded here.
      /// </summary>
      private void m_timer_TimerUpdate(Object sender, ProgressChangedEventArgs e)
      {
         if(m_guiThread != Thread.CurrentThread)
         { return; }

         try
         {
            if(m_hasPreparedToCloseOut)
               return;
            clearStaleKeyEcho();

            if((DateTime.Now - m_lastTimerFire).TotalMilliseconds >= this.TimerMilliseconds)
            {
               m_lastTimerFire = DateTime.Now;
               this.FireTimerNotification(true);
               if(m_showMemoryChart)
               {
                  this.addNextMemoryIteration();
               }
            }
         }
         catch(Exception) { }
      }

      /// <summary>
      /// Set once by PrepareForCloseOut. After that the timer handler returns without doing
      /// anything.
      /// </summary>
      private Boolean m_hasPreparedToCloseOut;
      /// <summary>
      /// Starts at DateTime.MinValue, so a handler update that comes before anything sets it fires
      /// at once. EngageTimer resets it to Now when it creates a timer, but EndAllBusy does not.
      /// </summary>
      private DateTime m_lastTimerFire = DateTime.MinValue;

      // Clears the key echo when a modifier flag is still set but no modifier key is held any more.
      private void clearStaleKeyEcho()
      {
         Boolean modifierFlagsSet = m_isCtrl || m_isShift || m_isAlt;
         if(modifierFlagsSet == false)
         { return; }

         // Control.ModifierKeys reads the live keyboard state, so the echo is kept while any of
         // Ctrl, Shift or Alt is still physically held.
         if(System.Windows.Forms.Control.ModifierKeys != Keys.None)
         { return; }

         m_keysSequence.Clear();
         m_keysDown.Clear();
         m_isCtrl = false;
         m_isShift = false;
         m_isAlt = false;
         m_currentKeyCommand.Label = base.EmptyText;
         m_currentKeyCommand.RefreshValues(this.CurrentContext, true);
      }

      protected override void initializeSpec(ICommContext context)
      {
         // Registers every command name this strip listens for with the application's data system,
         // under category StatusStrip and this strip's GUID, and then lets the base class finish
         // initialization.
         IDataSystem dataSys = context.CurrentApplication.GetDataSystem(context);
         dataSys.AddDataItem("ToggleAdminMode", "StatusStrip", this.GUID, context);
         dataSys.AddDataItem("ToggleDebugMode", "StatusStrip", this.GUID, context);
         dataSys.AddDataItem("ToggleBetaMode", "StatusStrip", this.GUID, context);
         dataSys.AddDataItem("ToggleAlphaMode", "StatusStrip", this.GUID, context);
         dataSys.AddDataItem(KeyStrokeCommands.KeyStrokeAction.ToString(), "StatusStrip", this.GUID, context);
         dataSys.AddDataItem(KeyStrokeCommands.KeyStrokeTrigger.ToString(), "StatusStrip", this.GUID, context);
         dataSys.AddDataItem(KeyStrokeCommands.MultiKeyStrokeTrigger.ToString(), "StatusStrip", this.GUID, context);
         dataSys.AddDataItem("AppIsUp", "StatusStrip", this.GUID, context);
         dataSys.AddDataItem("Application.StartAllBusy", "StatusStrip", this.GUID, context);
         dataSys.AddDataItem("Application.EndAllBusy", "StatusStrip", this.GUID, context);
         dataSys.AddDataItem("Application.ProgressReport", "StatusStrip", this.GUID, context);
         dataSys.AddDataItem("Application.Shutdown", "StatusStrip", this.GUID, context);
         dataSys.AddDataItem("Application.PreferencesUpdated", "StatusStrip", this.GUID, context);
         dataSys.AddDataItem("SendMouseRelease", "StatusStrip", this.GUID, context);
         dataSys.AddDataItem("SendMouseMovingStarted", "StatusStrip", this.GUID, context);
         dataSys.AddDataItem("EndLongOperation", "StatusStrip", this.GUID, context);
         dataSys.AddDataItem(NotificationCenterCommands.MessageAdded.ToString(), "StatusStrip", this.GUID, context);
         dataSys.AddDataItem("ToggleMessageView", "StatusStrip", this.GUID, context);
         dataSys.AddDataItem("SplitterCollapsed", "StatusStrip", this.GUID, context);
         dataSys.AddDataItem("ToggleMousePosition", "StatusStrip", this.GUID, context);
         base.initializeSpec(context);
      }

      protected override void closeOut(ICommContext context)
      {
         base.closeOut(context);
      }

      public override void PrepareForCloseOut(ICommContext context)
      {
         // Set before unhooking so that any later update that still reaches the handler returns
         // without firing.
         m_hasPreparedToCloseOut = true;
         if(m_timer != null)
         {
            // The handler is unhooked and the timer cancelled under the same lock as the other
            // places that cancel or replace m_timer. The reference itself is kept.
            lock(m_statusLock)
            {
               m_timer.TimerUpdate -= m_timer_TimerUpdate;
               m_timer.CancelAsync(this.GUID);
               m_isTimerPaused = true;
            }
         }
         base.PrepareForCloseOut(context);
      }

      /// <summary>
      /// Reads preferences from the main application's Preferences entry. While paused, the timer
      /// is always disengaged; otherwise the Debug Disable Timers preference decides. Example:
      /// before AppIsUp m_isTimerPaused is still true, so any call disengages, and after AppIsUp
      /// with Disable Timers false, EngageTimer runs.
      /// </summary>
      [LaunchableMethod("Timer")]
      public void RefreshTimerStatus(ICommContext context)
      {
         IPreferencesComm prefs = (IPreferencesComm)context.CurrentMainApplication["Preferences"];
         Boolean stopTimer;
         if(m_isTimerPaused == true)
         {
            stopTimer = m_isTimerPaused;
         }
         else
         {
            stopTimer = prefs.GetPreferenceAsBool("Debug", "Disable Timers", context);

            // With the timer running, the Status Bar Diagnostics preference turns on the memory chart.
            if(!stopTimer && prefs.GetPreferenceAsBool("Debug", "Status Bar Diagnostics", context))
            { m_showMemoryChart = true; }
         }
         if(stopTimer == true)
         {
            this.DisengageTimer(context);
         }
         else
         {
            this.EngageTimer(context);
         }
      }

      /// <summary>
      /// Advances the spinner one frame and pushes it to the hidden Is Alive label. The index is
      /// incremented before use, so the first call shows frame 1. When the index reaches the array
      /// length of 8 it wraps to 0, so frame 7 is followed by frame 0.
      /// </summary>
      protected void updateSimpleProgressView(ICommContext context)
      {
         this.m_toggleAliveStatus++;
         if(m_toggleAliveStatus == m_aliveStrings.Length)
         { this.m_toggleAliveStatus = 0; }
         m_simpleProgressView.LabelData = m_aliveStrings[m_toggleAliveStatus];
         this.m_simpleProgressView.Reset(context, false);
         this.m_simpleProgressView.RefreshValues(context, false);
         this.m_simpleProgressView.PerformLayout(context, true);
      }//updateSimpleProgressView

      /// <summary>
      /// Marks the timer as wanted. On the construction thread it creates and starts a SafeTimer if
      /// none exists; for an existing paused timer it resubscribes the handler without clearing
      /// m_isTimerPaused.
      /// </summary>
      [LaunchableMethod("Timer")]
      public virtual void EngageTimer(ICommContext context)
      {
         m_rehookTimer = true;
         // A new SafeTimer is only created on the GUI thread; from any other thread this call just
         // records m_rehookTimer. If m_timer is null there, nothing else is done.
         if(m_timer == null && Thread.CurrentThread == m_guiThread)
         {
            m_timer = new SafeTimer();
            m_timer.TimerUpdate += m_timer_TimerUpdate;
            m_timer.DoWork(m_timerMilliseconds, this.GUID);// start the timer
            // Reset here so that the first notification comes one TimerMilliseconds after start
            // rather than on the first update.
            m_lastTimerFire = DateTime.Now;
         }
         else if(m_timer != null && m_isTimerPaused == true)
         {
            m_timer.TimerUpdate += m_timer_TimerUpdate;
         }
      }

      /// <summary>
      /// Resubscribes the handler that the calling event paused, unless something disengaged the
      /// timer meanwhile (DisengageTimer clears m_rehookTimer).
      /// </summary>
      private void resumeTimer(Boolean rehookTimer)
      {
         if(m_timer != null && rehookTimer == true && m_rehookTimer == true)
         {
            m_timer.TimerUpdate += m_timer_TimerUpdate;
            // Clearing the pause flag lets the next pausing event unhook the handler again.
            m_isTimerPaused = false;
         }
      }

      /// <summary>
      /// Clears m_rehookTimer first, so that later resumeTimer, SendMouseRelease or EndAllBusy
      /// calls do not bring the timer back. It then unhooks, cancels and drops the timer; with no
      /// timer, only the flag changes.
      /// </summary>
      [LaunchableMethod("Timer")]
      public virtual void DisengageTimer(ICommContext context)
      {
         m_rehookTimer = false;
         if(m_timer != null)
         {
            m_timer.TimerUpdate -= m_timer_TimerUpdate;
            m_timer.CancelAsync(this.GUID);
            m_timer = null;
         }
      }

      /// <summary>
      /// Every command first advances the spinner, then its name picks at most one branch. Branches
      /// that end in return skip the base.HandleCommandEvent call at the bottom, and the others
      /// fall through to it. Several branches unhook the timer handler while they work and rehook
      /// it at the end.
      /// </summary>
      public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
      {
         this.m_simpleProgressView.LabelData = " ";
         this.updateSimpleProgressView(args.Context);
         if(args.CommandName == "AppIsUp")
         {
            // Clearing the pause flag before RefreshTimerStatus lets the Disable Timers preference
            // decide. If the flag were still set, the timer would be disengaged.
            m_isTimerPaused = false;
            this.RefreshTimerStatus(args.Context);
            this.RefreshValues(args.Context, true);
            this.PerformLayout(args.Context, true);
         }
         else if(args.CommandName == "YZeroIntersected" && this.ControlProxy != null)
         {
            // The local copy decides whether this branch may rehook. It becomes false when the
            // timer was already paused elsewhere, so resumeTimer adds no subscription for a pause
            // this branch did not make.
            Boolean rehookTimer = m_rehookTimer;
            if(m_timer != null)
            {
               if(m_isTimerPaused != true)
               {
                  m_isTimerPaused = true;
                  m_timer.TimerUpdate -= m_timer_TimerUpdate;
               }
               else
               {
                  rehookTimer = false;
               }
            }
            //Get Model position at mouse location
            CoolSimDoc doc = (CoolSimDoc)args.Context.CurrentApplication.Session.CurrentContext.CurrentRootDocument;
            if(doc != null)
            {
               Room myRoom = doc.GetRoom();
               unitManager = UnitsManager.Instance;
               if(myRoom != null)
               {
                  // PositionX and PositionZ must be boxed doubles, because unboxing another
                  // numeric type throws.
                  double X = (double)args.Data["PositionX"];//Position within the model
                  double Z = (double)args.Data["PositionZ"];
                  // Both bounds are inclusive. In a room sized 10 by 8, X 10 with Z 0 counts as
                  // inside, while Z -0.1 leaves both parts empty and blanks the label.
                  bool inRoom = X >= 0 && X <= myRoom.Size.X.Value && Z >= 0 && Z <= myRoom.Size.Z.Value;
                  String XAxisInCurrentUnits = "";
                  String ZAxisInCurrentUnits = "";
                  // With the tile toggle checked, the room's own axis labels are used. Otherwise X
                  // and Z are formatted in the preferred Length units, each with its axis letter
                  // in front.
                  if(inRoom && this.m_toggleMousePos.Checked)
                  {
                     XAxisInCurrentUnits = myRoom.GetXAxisLabel(X);
                     ZAxisInCurrentUnits = myRoom.GetZAxisLabel(Z);
                  }
                  else if(inRoom)
                  {
                     String units = args.Context.CurrentMainApplication.GetPreferredUnitsForQuantity("Length", args.Context);
                     XAxisInCurrentUnits = "X " + args.Context.CurrentMainApplication.GetDisplayStringForUnits(X, "Length", units, args.Context);
                     ZAxisInCurrentUnits = "Z " + args.Context.CurrentMainApplication.GetDisplayStringForUnits(Z, "Length", units, args.Context);
                  }
                  if(String.IsNullOrEmpty(XAxisInCurrentUnits) || String.IsNullOrEmpty(ZAxisInCurrentUnits))
                  {
                     m_labelView.Label = base.EmptyText;
                     m_labelView.LabelData = base.EmptyText;
                  }
                  else
                  {
                     // Label holds a format with two placeholders, and LabelData carries the two
                     // parts joined by a comma.
                     m_labelView.Label = m_toggleMousePos.Checked ? "Tile {0}, {1}" : "{0}    {1}";//Display as (X,Y)
                     m_labelView.LabelData = XAxisInCurrentUnits + "," + ZAxisInCurrentUnits;
                  }
                  m_labelView.RefreshValues(args.Context, true);
                  m_currentKeyCommand.RefreshValues(args.Context, true);
               }
            }
            // Rehooks after the label work only if this branch did the unhooking and nothing has
            // disengaged the timer since.
            resumeTimer(rehookTimer);
            this.RefreshValues(args.Context, true);
            this.PerformLayout(args.Context, true);
            return;
         }
         else if(args.CommandName == "StartAllBusy")
         {
            m_appIsBusy = true;
            // A running, unpaused timer is stopped and discarded for the busy period, with
            // m_rehookTimer left true so that EndAllBusy recreates it. An already paused timer
            // clears m_rehookTimer, so EndAllBusy leaves it alone. With no timer at all the flag
            // stays true, so EndAllBusy creates one.
            m_rehookTimer = true;
            if(m_timer != null)
            {
               if(m_isTimerPaused != true)
               {
                  m_isTimerPaused = true;
                  m_timer.TimerUpdate -= m_timer_TimerUpdate;
                  lock(m_statusLock)
                  {
                     m_timer.CancelAsync(this.GUID);
                     m_timer = null;
                  }
               }
               else
               { m_rehookTimer = false; }
            }
            // The bar is enabled and starts at zero. Whether it becomes visible is decided by
            // refreshValues and its 400 ms stopwatch.
            m_progressView.Enabled = true;
            m_progressView.ProgressValue = 0;
            this.RefreshValues(args.Context, true);
            this.PerformLayout(args.Context, true);
         }
         else if(args.CommandName == "EndAllBusy")
         {
            m_progressView.Enabled = false;
            m_progressView.ProgressValue = 0;
            // Recreates the timer only when none exists and rehooking is still wanted. The new
            // SafeTimer uses the current TimerMilliseconds, and m_lastTimerFire is not reset here.
            if(m_timer == null && m_rehookTimer == true)
            {
               lock(m_statusLock)
               {
                  m_timer = new SafeTimer();
                  m_timer.DoWork(m_timerMilliseconds, this.GUID);
               }
               m_timer.TimerUpdate += m_timer_TimerUpdate;
               m_isTimerPaused = false;
            }
            // With busy cleared and ProgressValue at 0, the refresh below shows Ready, resets the
            // stopwatch and hides the progress bar.
            m_appIsBusy = false;
            this.RefreshValues(args.Context, true);
            this.PerformLayout(args.Context, true);
         }
         else if(args.CommandName == KeyStrokeCommands.KeyStrokeAction.ToString())
         {
            // Uses the same pause-and-rehook steps as the mouse-position branch.
            Boolean rehookTimer = m_rehookTimer;
            if(m_timer != null)
            {
               if(m_isTimerPaused != true)
               {
                  m_isTimerPaused = true;
                  m_timer.TimerUpdate -= m_timer_TimerUpdate;
               }
               else
               { rehookTimer = false; }
            }
            KeyStrokeActions keystrokeEvent = (KeyStrokeActions)args.Data["KeyStrokeActionType"];
            switch(keystrokeEvent)
            {
               case KeyStrokeActions.KeyDown:
               case KeyStrokeActions.KeyUp:
                  // The key event right after a multi-key trigger is consumed: it is marked
                  // handled and returns before any echo update or the base call.
                  if(m_skipNextValidKey)
                  {
                     args.Handled = true;
                     m_skipNextValidKey = false;
                     resumeTimer(rehookTimer);
                     return;
                  }

                  //Utilities on the commands...
                  String keyCode = args.Data["KeyCode"].ToString();
                  if(keyCode.Length < 3)//Not for words like 'Sup' (superkey), crap like that. Includes one character keys like 'M' and numerals
                  {
                     if(keystrokeEvent == KeyStrokeActions.KeyDown)
                     {
                        //No double keys pressed, especially when holding a key down and Windows spams us with the events.
                        if(m_keysDown.Contains(keyCode) == false)
                        {
                           // The check is against held keys only, so a key that is released and
                           // pressed again is appended to the sequence a second time.
                           m_keysDown.Push(keyCode);
                           m_keysSequence.Add(keyCode);
                        }
                     }
                     else if(keystrokeEvent == KeyStrokeActions.KeyUp)
                     {
                        if(m_keysDown.Count > 0)
                        {
                           // When the released key is not on top, the entries above it are moved
                           // to a temporary stack until it is found and popped, and then they are
                           // moved back in their old order. Example: with C held over B over A,
                           // releasing B moves C aside, pops B and restores C, leaving C over A. A
                           // code that is not held empties the whole stack into temp and restores
                           // it unchanged.
                           if(m_keysDown.Peek() != keyCode)
                           {
                              Stack<String> temp = new Stack<String>();
                              Boolean stackIsEmpty = (m_keysDown.Count == 0);
                              while(stackIsEmpty == false)
                              {
                                 temp.Push(m_keysDown.Pop());
                                 stackIsEmpty = (m_keysDown.Count == 0);
                                 if(stackIsEmpty == false)
                                 {
                                    if(m_keysDown.Peek() == keyCode)
                                    {
                                       m_keysDown.Pop();
                                       stackIsEmpty = true;
                                    }
                                 }
                              }

                              while(temp.Count > 0)
                              {
                                 m_keysDown.Push(temp.Pop());
                              }
                           }
                           else
                           {
                              m_keysDown.Pop();
                           }
                        }
                     }
                  } // if(keyCode.Length < 3)
                  //These simply log that they are down or not...
                  m_isCtrl = (Boolean)args.Data["KeyControl"];
                  m_isShift = (Boolean)args.Data["KeyShift"];
                  m_isAlt = (Boolean)args.Data["KeyAlt"];
                  break;
               // KeyAllUp drops the whole echo state, including the modifier flags.
               case KeyStrokeActions.KeyAllUp:
                  m_keysSequence.Clear();
                  m_keysDown.Clear();
                  m_isAlt = m_isShift = m_isCtrl = false;
                  break;
            }

            String keyStroke = "    "; // Prefixed with extra space for separation of text inthe status strip.
            // The echo is the four spaces, then Ctrl+, Alt+ and Shift+ in that order for each set
            // flag, then the sequence joined by StringUtilities.JoinByComma. Example: Ctrl held
            // with A and then S pressed gives the spaces, Ctrl+, and A and S joined by a comma.
            // The label is only refreshed when the text changed.
            if(m_isCtrl)
               keyStroke += "Ctrl+";
            if(m_isAlt)
               keyStroke += "Alt+";
            if(m_isShift)
               keyStroke += "Shift+";

            keyStroke += StringUtilities.JoinByComma(m_keysSequence);
            if(m_currentKeyCommand.Label != keyStroke)
            {
               m_currentKeyCommand.Label = keyStroke;
               m_currentKeyCommand.RefreshValues(args.Context, true);
            }

            // Every key action that gets this far clears the skip flag, so the flag only ever
            // swallows the key event that comes straight after the trigger.
            m_skipNextValidKey = false;
            resumeTimer(rehookTimer);
            this.RefreshValues(args.Context, true);
            this.PerformLayout(args.Context, true);
            return;
         }
         else if(args.CommandName == KeyStrokeCommands.KeyStrokeTrigger.ToString())
         {
            //Just hide the command if this occurs, since I handled the event somewhere else (e.g. the view space)
            m_keysSequence.Clear();
            m_keysDown.Clear();

            // The modifier flags are left set here. A later timer update resets them through
            // clearStaleKeyEcho once no modifier is held.
            m_currentKeyCommand.Label = base.EmptyText;
            m_currentKeyCommand.RefreshValues(args.Context, true);

            this.RefreshValues(args.Context, true);
            this.PerformLayout(args.Context, true);
            return;
         }
         else if(args.CommandName == KeyStrokeCommands.MultiKeyStrokeTrigger.ToString())
         {
            m_keysSequence.Clear();
            m_keysDown.Clear();

            m_isCtrl = m_isShift = m_isAlt = false;

            m_currentKeyCommand.Label = base.EmptyText;
            m_currentKeyCommand.RefreshValues(args.Context, true);

            // Makes the next KeyDown or KeyUp return early without touching the echo.
            m_skipNextValidKey = true;

            this.RefreshValues(args.Context, true);
            this.PerformLayout(args.Context, true);
            return;
         }
         else if(args.CommandName == "Application.Shutdown")
         {
            // Cancels and drops the timer under the lock. m_rehookTimer is left unchanged.
            if(m_timer != null)
            {
               lock(m_statusLock)
               {
                  m_timer.CancelAsync(this.GUID);
                  m_timer = null;
               }
            }
            this.RefreshValues(args.Context, true);
            this.PerformLayout(args.Context, true);
         }
         else if(args.CommandName == "SendMouseMovingStarted")
         {
            // Mouse movement pauses the timer by unhooking the handler without cancelling the
            // timer. Only the spinner is updated, with no relayout, and the return skips the base
            // call.
            if(m_timer != null && m_isTimerPaused == false)
            {
               m_isTimerPaused = true;
               m_timer.TimerUpdate -= m_timer_TimerUpdate;
            }
            this.updateSimpleProgressView(args.Context);
            return;
         }
         else if(args.CommandName == "SendMouseRelease")
         {
            // Release resubscribes and clears m_isTimerPaused, so a later move unhooks again and
            // repeated releases add no further subscriptions.
            if(m_timer != null && m_isTimerPaused == true && m_rehookTimer == true)
            {
               m_timer.TimerUpdate += m_timer_TimerUpdate;
               m_isTimerPaused = false;
            }
            this.updateSimpleProgressView(args.Context);
            return;
         }
         else if(args.CommandName == "PreferencesUpdated")
         {
            // Re-evaluates the Disable Timers and Status Bar Diagnostics preferences. If the timer
            // is paused at that moment, for example during a mouse move, the timer is disengaged.
            this.RefreshTimerStatus(args.Context);
            this.RefreshValues(args.Context, true);
            return;
         }
         else if(args.CommandName == "ValueChanged" && sender == m_toggleMsgView)
         {
            // Returning after the fire keeps the base handler from running a second time at the
            // bottom.
            base.HandleCommandEvent(sender, args);//Change own status.
            this.FireToggleMessageView(true);
            return;
         }
         else if(args.CommandName == "ValueChanged" && sender == m_toggleTreeView)
         {
            base.HandleCommandEvent(sender, args);//Change own status.
            this.FireToggleTreeView(true);
            return;
         }
         else if(args.CommandName == "ValueChanged" && sender == m_toggleTasksView)
         {
            base.HandleCommandEvent(sender, args);//Change own status.
            this.FireToggleTasksView(true);
            return;
         }
         else if(args.CommandName == NotificationCenterCommands.MessageAdded.ToString() && sender == this.m_toggleMsgView)
         {
            // Only messages with priority below 8 that are still unread switch the button to the
            // new-message icon. The cast needs the found object to be an IMessageComm.
            IMessageComm messageToDisplay = (IMessageComm)PathComm.FindObject((String)args.Data["MessageId"], args.Context);
            if(messageToDisplay.Priority < 8 && messageToDisplay.IsRead == false)
            {
               m_toggleMsgView.ResourceId = "information_new16.png";
               m_toggleMsgView.Reset(args.Context, true);
               m_toggleMsgView.RefreshValues(args.Context, true);
            }
         }
         else if(args.CommandName == "ToggleMessageView")
         {
            // Puts back the plain icon that MessageAdded may have replaced.
            m_toggleMsgView.ResourceId = "information16.png";
            m_toggleMsgView.Reset(args.Context, true);
            m_toggleMsgView.RefreshValues(args.Context, true);
         }
         else if(args.CommandName == "ToggleTreeView")
         {
            m_toggleTreeView.Reset(args.Context, true);
            m_toggleTreeView.RefreshValues(args.Context, true);
         }
         else if(args.CommandName == "ToggleTasksView")
         {
            m_toggleTasksView.Reset(args.Context, true);
            m_toggleTasksView.RefreshValues(args.Context, true);
         }
         else if(args.CommandName == "ToggleAdminMode")
         {
            this.RefreshValues(args.Context, true);
            this.PerformLayout(args.Context, true);
         }
         else if(args.CommandName == "ToggleDebugMode")
         {
            this.RefreshValues(args.Context, true);
            this.PerformLayout(args.Context, true);
         }
         else if(args.CommandName == "ToggleBetaMode")
         {
            this.RefreshValues(args.Context, true);
            this.PerformLayout(args.Context, true);
         }
         else if(args.CommandName == "ToggleAlphaMode")
         {
            this.RefreshValues(args.Context, true);
            this.PerformLayout(args.Context, true);
         }
         else if(args.CommandName == "SplitterCollapsed")
         {
            this.refreshToggles(args.Context);
            this.RefreshValues(args.Context, true);
            this.PerformLayout(args.Context, true);
         }
         else if(args.CommandName == "ProgressReport")
         {
            this.RefreshValues(args.Context, true);
            this.PerformLayout(args.Context, true);
         }
         // Reached by every branch that does not return early, including commands that match no
         // branch.
         base.HandleCommandEvent(sender, args);

      }

      /// <summary>
      /// Copies each panel's visibility from the CoolSim app spec into the matching toggle's
      /// Checked state and resets that button. The casts need the current application to be a
      /// CoolSimApplication whose AppSpec is a CoolSimAppViewSpec.
      /// </summary>
      protected void refreshToggles(ICommContext context)
      {
         CoolSimAppViewSpec appSpec = (CoolSimAppViewSpec)((CoolSimApplication)context.CurrentApplication).AppSpec;
         this.m_toggleMsgView.Checked = appSpec.IsMessagePanelVisible(context);
         this.m_toggleMsgView.Reset(context, true);
         // The Tree and Tasks panel buttons are only shown in beta mode
         this.m_toggleTasksView.Visible = this.m_toggleTreeView.Visible = context.CurrentApplication.IsRunningInBetaMode(context);
         this.m_toggleTreeView.Checked = appSpec.IsOverviewPanelVisible(context);
         this.m_toggleTreeView.Reset(context, true);
         this.m_toggleTasksView.Checked = appSpec.IsTasksPanelVisible(context);
         this.m_toggleTasksView.Reset(context, true);
      }

      /// <summary>
      /// Recomputes every label from the application's current modes and state on each call; each
      /// label gets its text, then Reset and RefreshValues. Labels for modes that are off get an
      /// empty string rather than being hidden.
      /// </summary>
      protected override void refreshValues(ICommContext context)
      {
         Boolean isDebugMode = context.CurrentApplication.IsRunningInDebugMode(context);
         Boolean isAdminMode = context.CurrentApplication.IsRunningInAdminMode(context);
         this.refreshToggles(context);

         String adminInfo = "";
         if(context.CurrentApplication.IsRunningInAdminMode(context))
         {
            // Running time is shown as hours, then minutes and seconds padded to two digits, so
            // after 1 h 5 min 3 s the suffix reads 1:05:03.
            adminInfo += "ADMIN: " + Assembly.GetExecutingAssembly().GetName().Version.ToString();
            TimeSpan runningTime = DateTime.Now - m_startTime;
            adminInfo += String.Format(" {0}:{1:00}:{2:00}", runningTime.Hours, runningTime.Minutes, runningTime.Seconds);
         }
         this.m_adminInfo.Label = adminInfo;
         this.m_adminInfo.Reset(context, true);
         this.m_adminInfo.RefreshValues(context, true);

         String productDebugString = "";
         if(isDebugMode)
         {
            // Each active debug sub-mode appends its flag. When the session has a Reporter, its
            // percent value, percent end and current depth are appended, separated by spaces.
            productDebugString = "DEBUG_" + context.CurrentApplication.GetProductDebugMode().ToString();
            if(context.CurrentApplication.IsRunningDebugGUIMode(context))
            { productDebugString += "+GUI"; }
            if(context.CurrentApplication.IsRunningDebugGUILayoutMode(context))
            { productDebugString += "+LAYOUT"; }
            if(context.CurrentApplication.IsRunningDebugGraphicsMode(context))
            { productDebugString += "+GRAPHICS"; }

            IReporter ar = context.CurrentApplication.Session.Reporter;
            if(ar != null)
            { productDebugString += $" {ar.PercentValue} {ar.PercentEnd} {ar.GetCurrentDepth()}"; }
         }
         this.m_debugInfo.Label = productDebugString;
         this.m_debugInfo.Reset(context, true);
         this.m_debugInfo.RefreshValues(context, true);

         Boolean isAlphaMode = context.CurrentApplication.IsRunningInAlphaMode(context);
         this.m_alphaInfo.Label = isAlphaMode ? "ALPHA" : "";
         this.m_alphaInfo.Reset(context, true);
         this.m_alphaInfo.RefreshValues(context, true);

         Boolean isBetaMode = context.CurrentApplication.IsRunningInBetaMode(context);
         this.m_betaInfo.Label = isBetaMode ? "BETA" : "";
         this.m_betaInfo.Reset(context, true);
         this.m_betaInfo.RefreshValues(context, true);

         String appStatus = m_appIsBusy ? "Working…" : "Ready";
         m_appStatus.Label = appStatus;
         m_appStatus.Reset(context, true);
         m_appStatus.RefreshValues(context, true);

         // "[Package / Document]" when the package and document names differ, otherwise just the document name.
         String currPkgShortName = "";
         String currDocName = "";
         String docStatus = "";
         // The document status is filled in only in debug or admin mode, and a missing document or
         // package shows as No Doc or No Pak. Example: package Pkg1 with document Doc1 gives [Pkg1
         // / Doc1], while equal names show just the name.
         if(isDebugMode || isAdminMode)
         {
            currDocName = context.CurrentApplication.CurrentContext.CurrentRootDocument != null ?
                          context.CurrentApplication.CurrentContext.CurrentRootDocument.Name : "No Doc";
            currPkgShortName = context.CurrentApplication.CurrentContext.CurrentPackage != null ?
                               context.CurrentApplication.CurrentContext.CurrentPackage.LastKnownShortFileName : "No Pak";
            docStatus = currDocName;
            if(currDocName != currPkgShortName && !String.IsNullOrEmpty(currPkgShortName))
            {
               docStatus = "[" + currPkgShortName + " / " + currDocName + "]";
            }
         }
         m_docStatus.Label = docStatus;
         m_docStatus.Reset(context, true);
         m_docStatus.RefreshValues(context, true);

         m_objStatus.Label = EmptyText;
         m_objStatus.Reset(context, true);
         m_objStatus.RefreshValues(context, true);
         
         
         // The bar appears only after being busy, or having nonzero progress, has lasted at least
         // 400 ms across calls. The first such refresh starts the stopwatch and later refreshes
         // check it. Example: refreshes at 0, 250 and 500 ms show the bar at 500 ms. If busy ends
         // before that, the stopwatch is reset and the bar stays hidden.
         if(m_appIsBusy || m_progressView.ProgressValue > 0)
         {
            if(!m_activeFor.IsRunning)
            {
               m_activeFor.Start();
            }
            else
            {
               if(m_activeFor.ElapsedMilliseconds >= 400)
               {
                  this.showProgress(true);
               }
            }
         }
         else
         {
            m_activeFor.Reset();
            this.showProgress(false);
         }

         base.refreshValues(context);
      }

      /// <summary>
      /// Sets visibility only when it differs. The same visibility is applied to the child named
      /// StopButton when the progress bar contains one.
      /// </summary>
      private void showProgress(Boolean show)
      {
         if(m_progressView.Visible != show)
         { m_progressView.Visible = show; }
         if(m_progressView.Contains("StopButton"))
         {
            ButtonViewSpec abort = (ButtonViewSpec)((ContainerComm)m_progressView)["StopButton"];
            if(abort.Visible != show)
            { abort.Visible = show; }
         }
      }

      /// <summary>
      /// Creates every child of the strip, gives the buttons and progress bar this GUID as their
      /// buddy, takes the initial panel toggle states from the app spec, and then calls
      /// base.buildSpec. refreshValues and HandleCommandEvent use these fields without null checks,
      /// so this must run before them.
      /// </summary>
      protected override void buildSpec(ICommContext context)//"Relative String Format (and String sizes)"(RSF)
      {
         CoolSimAppViewSpec appSpec = (CoolSimAppViewSpec)((CoolSimApplication)context.CurrentApplication).AppSpec;

         //progress bar
         m_progressView = new ProgressBarViewSpec();
         m_progressView.Name = "Progress Bar";
         m_progressView.IncludeCancel = true;
         m_progressView.BuddyId = this.GUID;
         m_progressView.Visible = false;
         m_progressView.PipeVisible = true;
         this.Add(m_progressView);


         //3) Open or close the message viewer
         m_toggleMsgView = new ButtonViewSpec();
         m_toggleMsgView.Name = "MessageOpener";
         m_toggleMsgView.ResourceId = "information16.png";
         m_toggleMsgView.HasImage = true;
         m_toggleMsgView.Tooltip = "Messages";
         m_toggleMsgView.BuddyId = this.GUID;
         m_toggleMsgView.CanToggle = true;
         m_toggleMsgView.Checked = appSpec.IsMsgVisible;
         m_toggleMsgView.Enabled = true;
         this.Add(m_toggleMsgView);

         //4) Open or close the model tree viewer
         m_toggleTreeView = new ButtonViewSpec();
         m_toggleTreeView.Name = "TreeToggle";
         m_toggleTreeView.ResourceId = "T_Orange16.png";
         m_toggleTreeView.HasImage = true;
         m_toggleTreeView.Tooltip = "Model Tree";
         m_toggleTreeView.BuddyId = this.GUID;
         m_toggleTreeView.CanToggle = true;
         m_toggleTreeView.Enabled = true;
         m_toggleTreeView.Checked = appSpec.IsTreeVisible;
         this.Add(m_toggleTreeView);

         //5) Open or close the tasks viewer
         m_toggleTasksView = new ButtonViewSpec();
         m_toggleTasksView.Name = "TasksToggle";
         m_toggleTasksView.ResourceId = "Question_Orange16.png";
         m_toggleTasksView.HasImage = true;
         m_toggleTasksView.Tooltip = "Tasks";
         m_toggleTasksView.BuddyId = this.GUID;
         m_toggleTasksView.CanToggle = true;
         m_toggleTasksView.Enabled = true;
         m_toggleTasksView.Checked = appSpec.IsTasksVisible;
         this.Add(m_toggleTasksView);

         // Leaving this null makes refreshMemoryViews return at its first check.
         m_machineData = null;

         m_hoverInfo = new LabelViewSpec();
         m_hoverInfo.Name = "HoverInfo";
         m_hoverInfo.Label = base.EmptyText;
         m_hoverInfo.LabelData = base.EmptyText;
         m_hoverInfo.Width = 200;
         this.Add(m_hoverInfo);

         m_adminInfo = new LabelViewSpec();
         m_adminInfo.Name = "AdminInfo";
         m_adminInfo.Label = base.EmptyText;
         m_adminInfo.LabelData = base.EmptyText;
         m_adminInfo.Width = 60;
         this.Add(m_adminInfo);

         m_debugInfo = new LabelViewSpec();
         m_debugInfo.Name = "DebugInfo";
         m_debugInfo.Label = base.EmptyText;
         m_debugInfo.LabelData = base.EmptyText;
         m_debugInfo.Width = 60;
         this.Add(m_debugInfo);

         m_betaInfo = new LabelViewSpec();
         m_betaInfo.Name = "BetaInfo";
         m_betaInfo.Label = base.EmptyText;
         m_betaInfo.LabelData = base.EmptyText;
         m_betaInfo.Width  = 60;
         this.Add(m_betaInfo);

         m_alphaInfo = new LabelViewSpec();
         m_alphaInfo.Name = "AlphaInfo";
         m_alphaInfo.Label = base.EmptyText;
         m_alphaInfo.LabelData = base.EmptyText;
         m_alphaInfo.Width = 60;
         this.Add(m_alphaInfo);

         m_appStatus = new LabelViewSpec();
         m_appStatus.Name = "AppStatus";
         m_appStatus.Label = base.EmptyText;
         m_appStatus.LabelData = base.EmptyText;
         m_appStatus.Width = MaxVisibleIterations;
         this.Add(m_appStatus);

         m_objStatus = new LabelViewSpec();
         m_objStatus.Name = "ObjStatus";
         m_objStatus.Label = base.EmptyText;
         m_objStatus.LabelData = base.EmptyText;
         m_objStatus.Width = MaxVisibleIterations;
         this.Add(m_objStatus);

         m_docStatus = new LabelViewSpec();
         m_docStatus.Name = "DocStatus";
         m_docStatus.Label = base.EmptyText;
         m_docStatus.LabelData = base.EmptyText;
         m_docStatus.Width = MaxVisibleIterations;
         this.Add(m_docStatus);

         //(2) Changes "tile" info to meter based info (and vice versa)
         m_toggleMousePos = new ButtonViewSpec();
         m_toggleMousePos.Name = "ToggleMousePosition";
         m_toggleMousePos.ResourceId = "Tile_Orange16.png";
         m_toggleMousePos.HasImage = true;
         m_toggleMousePos.Tooltip = "Show the floor tile under the cursor instead of its X and Z";
         m_toggleMousePos.BuddyId = this.GUID;
         m_toggleMousePos.CanToggle = true;
         m_toggleMousePos.Enabled = true;
         // Starts unchecked, so mouse positions are first shown in length units.
         m_toggleMousePos.Checked = false;
         this.Add(m_toggleMousePos);

         m_labelView = new LabelViewSpec();
         m_labelView.Name = "Tile Position";
         m_labelView.Label = base.EmptyText;
         m_labelView.LabelData = base.EmptyText;
         this.Add(m_labelView);
         
         //(4) Gives user (and developers) some feedback visually that the GUI is busy doing something.  Like processing a command.
         m_simpleProgressView = new LabelViewSpec();
         m_simpleProgressView.Name = "Is Alive";
         // The spinner label formats LabelData through its single placeholder and starts hidden.
         m_simpleProgressView.Label = "{0}";
         m_simpleProgressView.LabelData = " ";
         m_simpleProgressView.Width = 10;
         m_simpleProgressView.Visible = false;
         this.Add(m_simpleProgressView);

         //(5) Just tells us what keys the user has been pressing, since we can't expose what the system is processing (without a formalized KeyDown event being called by the System WindowsEventsPane).
         //    If all keys are let go or if the target window loses focus, then we might as well break this informational chain.
         m_currentKeyCommand = new LabelViewSpec();
         m_currentKeyCommand.Name = "KeyPresses";
         m_currentKeyCommand.Label = base.EmptyText;
         m_currentKeyCommand.LabelData = base.EmptyText;
         this.Add(m_currentKeyCommand);

         base.buildSpec(context);
      }

      /// <summary>
      /// Sends a targeted TimerNotification to Application.TimerNotification. RunningTimeMinutes
      /// since construction is included only when the control proxy implements IValue; otherwise
      /// the data is empty. fireEvent is passed straight to FireEvent.
      /// </summary>
      public virtual void FireTimerNotification(Boolean fireEvent)
      {
         Dictionary<String, Object> data = new Dictionary<String, Object>();
         if(this.ControlProxy is IValue)
         {
            data["RunningTimeMinutes"] = (DateTime.Now - m_startTime).TotalMinutes;
         }
         string target = this.buildTarget("Application.TimerNotification", this.CurrentContext);
         CommandEventArgs eventArgs = new CommandEventArgs("TimerNotification", target, this.CurrentContext, data, "", CommandMode.Targeted | CommandMode.Targeted);
         this.FireEvent(eventArgs, fireEvent);
      }

      /// <summary>
      /// Sends the message button's current Checked state to StatusStrip.ToggleMessageView. The
      /// tree and tasks methods below follow the same shape with their own buttons and targets.
      /// </summary>
      public virtual void FireToggleMessageView(Boolean fireEvent)
      {

         Dictionary<String, Object> data = new Dictionary<String, Object>();
         data["Checked"] = this.m_toggleMsgView.Checked;

         string target = this.buildTarget("StatusStrip.ToggleMessageView", this.CurrentContext);
         CommandEventArgs eventArgs = new CommandEventArgs("ToggleMessageView", target, this.CurrentContext, data, "", CommandMode.Targeted | CommandMode.Targeted);
         this.FireEvent(eventArgs, fireEvent);
      }

      public virtual void FireToggleTreeView(Boolean fireEvent)
      {
         Dictionary<String, Object> data = new Dictionary<String, Object>();
         data["Checked"] = this.m_toggleTreeView.Checked;

         string target = this.buildTarget("StatusStrip.ToggleTreeView", this.CurrentContext);
         CommandEventArgs eventArgs = new CommandEventArgs("ToggleTreeView", target, this.CurrentContext, data, "", CommandMode.Targeted | CommandMode.Targeted);
         this.FireEvent(eventArgs, fireEvent);

      }

      public virtual void FireToggleTasksView(Boolean fireEvent)
      {
         Dictionary<String, Object> data = new Dictionary<String, Object>();
         data["Checked"] = this.m_toggleTasksView.Checked;

         string target = this.buildTarget("StatusStrip.ToggleTasksView", this.CurrentContext);
         CommandEventArgs eventArgs = new CommandEventArgs("ToggleTasksView", target, this.CurrentContext, data, "", CommandMode.Targeted | CommandMode.Targeted);
         this.FireEvent(eventArgs, fireEvent);
      }

      /// <summary>
      /// Rebuilds all three chart lines from the queues, oldest sample first at x 0, with each
      /// value divided by 1000. The Y range runs from 0 to total machine memory over 1000. The
      /// label shows the newest machine sample as a truncated percentage of the total. Example:
      /// 6,000,000 used of 16,000,000 gives 37.5, shown as 37.
      /// </summary>
      protected void refreshMemoryViews()
      {
         if(m_machineData == null || m_showMemoryChart == false)
         { return; } // No memory chart data was created

         m_machineData.Points.ClearAll();
         m_processData.Points.ClearAll();
         m_gcData.Points.ClearAll();

         Int32 count = 0;
         foreach(UInt64 totM in m_totalMachineData)
         {
            m_machineData.Points.Add(new PairComm(count, totM / 1000.0));
            count++;
         }
         count = 0;
         foreach(Int64 totM in m_totalProcessData)
         {
            m_processData.Points.Add(new PairComm(count, ((UInt64)totM) / 1000.0));
            count++;
         }
         count = 0;
         foreach(Int64 totM in m_totalGCData)
         {
            m_gcData.Points.Add(new PairComm(count, ((UInt64)totM) / 1000.0));
            count++;
         }
         Double maxMemM = m_totalMachineMemory / 1000.0;
         m_chartMemory.ChartData.YMin = 0;
         m_chartMemory.ChartData.YMax = maxMemM;
         this.m_memoryView.LabelData = $"{(Int32)(((Double)m_totalMachineData.Last() / (Double)m_totalMachineMemory) * 100.0)}";
         this.m_memoryView.RefreshValues(this.CurrentContext, true);
         this.m_chartMemory.RefreshValues(this.CurrentContext, true);
      }

      /// <summary>
      /// Samples machine, process and GC memory, storing machine usage as total minus available,
      /// and appends each sample to its queue before redrawing. The 100th enqueue brings the count
      /// to 100, so one entry is dequeued, leaving 99, and every later call does the same. All
      /// three queues are trimmed together, so they stay the same length and their x positions line
      /// up.
      /// </summary>
      protected void addNextMemoryIteration()
      {
         m_totalMachineMemory = HostMachine.GetTotalMachineMemory();
         UInt64 totalAvail = HostMachine.GetAvailableMachineMemory();
         Int64 totalProc = HostMachine.GetCurrentProcessMemory();
         Int64 totalGC = HostMachine.GetCurrentGCMemory();

         UInt64 totalMachine = m_totalMachineMemory - totalAvail;

         m_totalMachineData.Enqueue(totalMachine);
         m_totalProcessData.Enqueue(totalProc);
         m_totalGCData.Enqueue(totalGC);

         if(m_totalMachineData.Count >= MaxVisibleIterations)
         {
            m_totalMachineData.Dequeue();
            m_totalProcessData.Dequeue();
            m_totalGCData.Dequeue();
         }
         this.refreshMemoryViews();
      }

   }
}

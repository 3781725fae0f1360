/*
 * A progress-bar view spec that holds a minimum, maximum and current value, and can own a child
 * stop button named "StopButton". initializeSpec registers the spec's GUID under the
 * "Application.ProgressReport" data item, so progress broadcasts reach HandleCommandEvent.
 * HandleCommandEvent stores the reported range and value and then calls the parent's
 * RefreshValues. updateSpec adds or removes the stop button to match IncludeCancel. RefreshValues
 * pushes the value into the control and enables the button only while the value sits well inside
 * the range. Pressing the button zeroes the value and stops all running threads through the
 * application's thread handler.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing.Design;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.Interfaces;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    public class ProgressBarViewSpec : IntegerViewSpec, IProgressHandler
    {
        protected int m_minimumValue;
        protected int m_value; // Current Value
        protected bool m_includeCancel;
        protected ButtonViewSpec m_stopBtn;

        [StateProperty(FieldTypes.Boolean), Category("ProgressBarViewSpec"), Description("If true, include cancel btn.")]
        public virtual bool IncludeCancel
        {
            get { return m_includeCancel; }
            set { m_includeCancel = value; }
        }

        [StateProperty(FieldTypes.Integer), Category("ProgressBarViewSpec"), Description("The minimum value of the progress bar.")]
        public virtual int ProgressMinimum
        {
            get { return m_minimumValue; }
            set { m_minimumValue = value; }
        }

        /// <summary>
        /// The range defaults to 0..100, since m_minimumValue starts at the int default of 0.
        /// </summary>
        protected int m_maximumValue = 100;
        
        [StateProperty(FieldTypes.Integer), Category("ProgressBarViewSpec"), Description("The maximum value of the progress bar.")]
        public virtual int ProgressMaximum
        {
            get { return m_maximumValue; }
            set { m_maximumValue = value; }
        }

        [StateProperty(FieldTypes.Integer), Category("ProgressBarViewSpec"), Description("The value of the progress bar.")]
        public virtual int ProgressValue
        {
            get { return m_value; }
            set { m_value = value; }
        }

        public ProgressBarViewSpec()
        {
            m_type = ControlTypes.ProgressBar;
            m_includeCancel = false;
        }

        #region ViewSpec Overrides
        protected override void initializeSpec(ICommContext context)
        {
            // This is used to direct open ProgressView specs to update themselves whenever a progress report is broadcast
            context.CurrentApplication.GetDataSystem(context).AddDataItem("Application.ProgressReport",
                "ProgressView", GUID, context);
            base.initializeSpec(context);
        }

        public override void HandleCommandEvent(Base.ICommBase sender, CommandEventArgs args)
        {
            // When ControlProxy is null, a ProgressReport does not take this branch. It falls
            // through the stop-button check to the base handler.
            if (args.CommandName == "ProgressReport" && ControlProxy != null)
            {
                Dictionary<string, object> data = args.Data;
                if (data != null)
                {
                    // The range changes only when a report carries both bounds; a report with just
                    // one bound changes neither. The values must be boxed ints, or the casts
                    // throw.
                    if (data.ContainsKey("ProgressMinimum") && data.ContainsKey("ProgressMaximum"))
                    {
                        ProgressMinimum = (int)data["ProgressMinimum"];
                        ProgressMaximum = (int)data["ProgressMaximum"];
                        ((IValueRange<int>)ControlProxy).Range = new CBPair<int, int>(ProgressMinimum, ProgressMaximum);
                    }
                    // The value is updated on its own, so a report may carry only a value and
                    // leave the range as it was.
                    if (data.ContainsKey("ProgressValue"))
                    {
                        ProgressValue = (int)data["ProgressValue"];
                    }

                    // Relay to any parent that this value was updated, parent can update itself if need be
                    ((IViewSpec)Parent).RefreshValues(args.Context, true);
                }
                // A report with null data returns here without touching anything.
                return;
            }
            else if (sender is ButtonViewSpec && ((ButtonViewSpec)sender).BuddyId == GUID && args.CommandName == "Pressed" // Make sure it's a stop button for this spec
                && sender == this["StopButton"])
            {
                ProgressValue = 0; // We set this to 0 in case other events that depend on the value being within a certain
                // range (namely RefreshValues) get called upon disabling the button before update thread is even aware it was stopped.
                ((ButtonViewSpec)this["StopButton"]).Enabled = false;
                // With the value now 0 and a minimum of 0, the check in RefreshValues (0 > 2)
                // keeps the button disabled, and the control shows 0.
                RefreshValues(args.Context, false);

                // Stop the running threads
                args.Context.CurrentApplication.ThreadHandler.StopAll();
                return;
            }
            
            
            base.HandleCommandEvent(sender, args);
        }

        public override void RefreshValues(ICommContext context, bool recurse)
        {
            if (ControlProxy != null)
            {
                ((IValue<int>)ControlProxy).Value = ProgressValue;
            }
            if (Contains("StopButton"))
            {
                ButtonViewSpec stop = (ButtonViewSpec)this["StopButton"];
                // The button is enabled only when the value is more than 2 above the minimum and
                // more than 2 below the maximum. For a 0..100 range that means values 3 to 97, so
                // it starts disabled and turns off again near completion.
                stop.Enabled = ProgressValue < (ProgressMaximum - 2) && ProgressValue > (ProgressMinimum + 2);
                stop.Reset(context, true);
            }
            base.RefreshValues(context, recurse);
        }

        protected override void updateSpec(ICommContext context)
        {
            // The Contains check keeps a second button from ever being added. The button's BuddyId
            // ties its Pressed events back to this spec, which HandleCommandEvent checks. It
            // starts disabled until RefreshValues finds the value in range, and it is built and
            // initialized right after being added.
            if (IncludeCancel && !Contains("StopButton"))
            {
                ButtonViewSpec stopBtn = new ButtonViewSpec();
                stopBtn.Name = "StopButton";
                stopBtn.ResourceId = "stop_x2_16.png";
                stopBtn.HasImage = true;
                stopBtn.Tooltip = "Stop";
                stopBtn.Visible = Visible;
                stopBtn.BuddyId = GUID;
                stopBtn.CanToggle = false;
                stopBtn.Enabled = false;
                stopBtn.NeverCanBeBusy = true;
                Add(stopBtn);
                stopBtn.BuildSpec(context, true);
                stopBtn.InitializeSpec(context, true);
            }
            else if (!IncludeCancel && Contains("StopButton"))
            {
                // The button is closed out in order — PrepareForCloseOut, then CloseOut — before
                // it is removed from the children.
                ButtonViewSpec stopBtn = (ButtonViewSpec)this["StopButton"];
                stopBtn.PrepareForCloseOut(context);
                stopBtn.CloseOut(context);
                Remove(stopBtn);
            }

            // The base update runs after the child list matches IncludeCancel.
            base.updateSpec(context);
        }
        #endregion
    }
}

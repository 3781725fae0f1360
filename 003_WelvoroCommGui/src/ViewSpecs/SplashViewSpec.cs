#region Using directives

using System.Collections.Generic;
using System.ComponentModel;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Specs;

#endregion

namespace Welvoro.Comm.Gui.ViewSpecs
{
    /// <summary>
    /// This is the View specification for the splash panel.
    /// </summary>
    public class SplashViewSpec : NodeViewSpec
    {
        protected string m_currentStatus = null;
        /// <summary>
        /// The first index is the column (0 = left, 1 = right) and the second the row (0 to 3), so
        /// SetTextAt(2, 1, ...) names "Right3".
        /// </summary>
        private string[,] m_allPositions = new string[2,4]{ {"Left1","Left2","Left3","Left4"},
            {"Right1","Right2","Right3","Right4"} };

        //-------------------------------------------
        /// <summary>
        /// Initializes a new instance of the SplashViewSpec class.
        /// </summary>
        public SplashViewSpec()
        {
            m_type = ControlTypes.Splash;

            CurrentStatus = "Initializing...";
        }

        /// <summary>
        /// This tells if the ViewSpec can be removed or not.
        /// </summary>
        public override bool CanRemoveProxy()
        {
            return false;
        }

        /// <summary>
        /// Checks if you can add an item to this ViewSpec.  You can add certain
        /// things like tool bar buttons or just controls.
        /// </summary>
        /// <param name="itemComm">The item to be added.</param>
        public override bool CanAddObject(ICommBase itemComm)
        {
            // itemComm must not be null; its Name is read before any type check.
            string name = itemComm.Name;

            // A state applier container is accepted under any name.
            if (itemComm is StateApplierContainer) return true;

            // Only tree items whose names match a slot in m_allPositions are accepted, so every
            // child added by name can be reached through GetViewSpecAt.
            if (itemComm is TreeItemViewSpec)
            {
                switch (name)
                {
                    case "Left1":
                    case "Left2":
                    case "Left3":
                    case "Left4":
                    case "Right1":
                    case "Right2":
                    case "Right3":
                    case "Right4":
                        return true;
                }
            }

            return false;                         
        }

        public virtual void SetTextAt(int row, int col, string text)
        {
            // The arguments are swapped when indexing because the array is laid out column first;
            // a row outside 0 to 3 or a column outside 0 to 1 throws IndexOutOfRangeException.
            string index = m_allPositions[col, row];

            // The slot's child is created on first use, so later calls to the getters find it.
            if (!Contains(index))
            {
                Add(index, new TreeItemViewSpec());
            }

            ((IViewSpec)this[index]).Label = text;
        }

        public virtual string GetTextAt(int row, int col)
        {
            // A slot that was never set reads as an empty string rather than null.
            IViewSpec spec = GetViewSpecAt(row, col);

            if (spec == null) return string.Empty;

            return spec.Label;
        }

        public virtual IViewSpec GetViewSpecAt(int row, int col)
        {
            // Unlike SetTextAt, this never creates the slot's child and returns null when it is
            // absent.
            string index = m_allPositions[col, row];

            if (!Contains(index))
            {
               return null;
            }

            return (IViewSpec)this[index];
        }

        /// <summary>
        /// Reset the contents of the control with what the specfication has.  
        /// You can specify whether to recurse down the children spec.
        /// </summary>
        public override void Reset(ICommContext context, bool recurse)
        {
            // Reset the specification.
            base.Reset(context, recurse);
        }

        /// <summary>
        /// Rebuild the contents of the control with what is in the specification.
        /// You can specify whether to recurse down the children spec.
        /// </summary>
        public override void Rebuild(ICommContext context, bool recurse)
        {
            base.Rebuild(context, recurse);
        }

        /// <summary>
        /// Refreshes the control with the latest values from the specification.
        /// You can specify whether to recurse through child specifications.
        /// </summary>
        public override void RefreshValues(ICommContext context, bool recurse)
        {
            // Refresh the specification.
            base.RefreshValues(context, recurse);
        }

        [StateProperty(FieldTypes.Text),
        Category("SplashViewSpec"),
        Description("Current status of threaded operation.")]
        public virtual string CurrentStatus
        {
            get{ return m_currentStatus; }
            set{ m_currentStatus = value; }
        }

        protected override void play(ICommContext context)
        {
            base.play(context);

            // The control is built only on the first play; later plays reuse the existing proxy.
            if(this.ControlProxy == null) 
            {
                this.InitializeControl(context, true);
            }

            // Reset comes before RefreshValues so the refreshed values are applied to freshly
            // reset controls, and the panel is activated only after both.
            this.Reset(context, true);
            this.RefreshValues(context, true);
            this.Activate(context, false);        	
        }

        public override void InitializeSpec(ICommContext context, bool recurse)
        {
            // A disabled splash spec skips all setup, including the status update registration
            // below.
            if( !this.Enabled ) return;
            this.refreshSpecProperties(context);
            this.buildSpec(context);
            this.AddEventHandler(this);
            base.InitializeSpec(context, recurse);
            // This registers for "Application.StatusUpdate" only after base initialization, and
            // HandleCommandEvent consumes that command.
            context.CurrentApplication.GetDataSystem(context).AddDataItem("Application.StatusUpdate", "Splash", this.GUID, context);
        }

        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            if( args.CommandName == "Application.StatusUpdate" )
            {
                // The data must be a Dictionary<string, object> with a string "AppStatus" entry;
                // otherwise the cast or lookup throws.
                this.CurrentStatus = (string) args.Data["AppStatus"];
                // The status change shows only after this refresh, because the setter only stores
                // the value.
                this.RefreshValues(args.Context, true);
            }
            else
            {
                base.HandleCommandEvent(sender, args);
            }
        }
    }
}

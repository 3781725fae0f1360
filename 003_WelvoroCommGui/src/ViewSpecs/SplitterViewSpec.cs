/*
 * Holds the state for a two-panel splitter control: orientation, split distance, per-panel minimum
 * sizes, collapse flags and scroll types, each exposed as a StateProperty-tagged property under
 * category names such as "SplitterViewSpec". The constructor lists five of these properties in
 * ApplierProperties and sets AppliersRunAt to "UpdateSpec". The two Fire methods share one
 * pattern: only once the spec is initialized, they fill a data dictionary, build a target with
 * buildTarget and hand a CommandEventArgs to FireEvent. HandleCommandEvent drops a "SplitterMoved"
 * event that this spec sent itself and passes every other event to the base class.
 */
#region Using directives

using System;
using System.Collections.Generic;
using System.ComponentModel;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Specs;

#endregion

namespace Welvoro.Comm.Gui.ViewSpecs
{
    /// <summary>
    /// Specifies the properties for a Splitter ViewSpec.
    /// </summary>
	public class SplitterViewSpec : NodeViewSpec
	{

		/// <summary>
		/// The false initializer is overwritten in the constructor, so a new instance always starts
		/// horizontal.
		/// </summary>
		private bool				m_isHorizontal = false;
		/// <summary>
		/// Starts at 0.5 from the constructor while m_isDistancePercent starts true; no setter
		/// below checks its range.
		/// </summary>
		private float				m_distance;
		/// <summary>
		/// Both panel minimum sizes start at 3 and their setters accept any integer, including zero
		/// or negatives.
		/// </summary>
		protected int				m_panel1MinSize = 3;
		protected int				m_panel2MinSize = 3;
		protected bool				m_isDistancePercent = true;
		protected ScrollTypes		m_scrollType1;
		protected ScrollTypes		m_scrollType2;
		protected bool				m_panel1Collapsed;
		protected bool				m_panel2Collapsed;

		//-------------------------------------------
		/// <summary>
		/// Initializes a new instance of the SplitterViewSpec class.
		/// </summary>
		public SplitterViewSpec()
		{
			m_type = ControlTypes.Splitter;
			m_isHorizontal = true;
			m_distance = 0.5f;

			// Stored as a plain string; the base class is what reads it.
			AppliersRunAt = "UpdateSpec";
			// A comma-separated list whose five entries each match a property name declared in
			// this class; the minimum sizes and scroll types are left out of it.
			ApplierProperties = "IsDistancePercent,IsHorizontal,Distance,Panel1Collapsed,Panel2Collapsed";
		}//SplitterViewSpec

        //-------------------------------------------
        [StateProperty(FieldTypes.Boolean),
        Category("SplitterViewSpec"),
        Description("If true, .")]
        public virtual bool IsDistancePercent
        {
            get { return m_isDistancePercent; }
            set { m_isDistancePercent = value; }
        }

        //-------------------------------------------
        [StateProperty(FieldTypes.Boolean),
        Category("SplitterViewSpec"),
        Description("If true, splitter is horizontal.")]
        public virtual bool IsHorizontal
        {
            get { return m_isHorizontal; }
            set { m_isHorizontal = value; }
        }

        //-------------------------------------------
        [StateProperty(FieldTypes.Float),
        Category("SplitterViewSpec"),
        Description("The distance from the left or top to the splitter.")]
        public virtual float Distance
        {
            get { return m_distance; }
            set { m_distance = value; }
        }

        //-------------------------------------------
        [StateProperty(FieldTypes.Integer),
        Category("SplitterViewSpec"),
        Description("")]
        public int Panel1MinSize
        {
            get { return m_panel1MinSize; }
            set { m_panel1MinSize = value; }
        }

        //-------------------------------------------
        [StateProperty(FieldTypes.Integer),
        Category("SplitterViewSpec"),
        Description("")]
        public int Panel2MinSize
        {
            get { return m_panel2MinSize; }
            set { m_panel2MinSize = value; }
        }

        //-------------------------------------------
        [StateProperty(FieldTypes.Boolean),
        Category("SplitterViewSpec"),
        Description("")]
        public bool Panel1Collapsed
        {
            get { return m_panel1Collapsed; }
            set { m_panel1Collapsed = value; }
        }

        //-------------------------------------------
        [StateProperty(FieldTypes.Boolean),
        Category("SplitterViewSpec"),
        Description("")]
        public bool Panel2Collapsed
        {
            get { return m_panel2Collapsed; }
            set { m_panel2Collapsed = value; }
        }

        //-------------------------------------------
        [StateProperty( FieldTypes.Text),
        Category("Appearance"),
        Description("This is the scroll type for panel 1.")]
        public virtual ScrollTypes ScrollTypePanel1
        {
            get{ return m_scrollType1; }
            set{ m_scrollType1 = value; }
        }//ScrollTypes

        //-------------------------------------------
        [StateProperty( FieldTypes.Text),
        Category("Appearance"),
        Description("This is the scroll type for panel 1.")]
        public virtual ScrollTypes ScrollTypePanel2
        {
            get{ return m_scrollType2; }
            set{ m_scrollType2 = value; }
        }//ScrollTypes

		//-------------------------------------------
		/// <summary>
		/// Handles the event sent from reader.
		/// </summary>
		public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
		{
			// Both tests must fail to stop the call: a "SplitterMoved" from another sender, or any
			// other command from this spec, still reaches the base handler.
			if(args.CommandName != "SplitterMoved" || sender != this)
			{
				base.HandleCommandEvent(sender, args);
			}
		}//HandleCommandEvent

		//-------------------------------------------
		/// <summary>
		/// Fires a SplitterMoved event with the specified distance.
		/// </summary>
        public virtual void FireSplitterMoved(float distance, bool fireEvent)
		{
			// Before initialization the call does nothing at all, not even with fireEvent true.
			if(this.IsInitialized)
			{
                Dictionary<String, object> data = new Dictionary<String, object>();

				// When the control proxy does not implement IValue the event still fires, but with
				// an empty data dictionary.
				if(this.ControlProxy is IValue)
				{
					data["Distance"] = distance;
				}

                string target = buildTarget("SplitterMoved", CurrentContext);

                CommandEventArgs args = new CommandEventArgs("SplitterMoved", target, this.CurrentContext, data);

				// The fireEvent flag is passed straight to FireEvent.
				FireEvent(args, fireEvent);                
			}//if
		}//FireSplitterMoved

		//-------------------------------------------
		/// <summary>
		/// Fires a SplitterCollapsed event for the specified panel.
		/// </summary>
        public virtual void FireSplitterCollapsed(bool isPanel1, bool collapsed, bool fireEvent)
		{
            // Same initialization gate as FireSplitterMoved.
            if (this.IsInitialized)
            {
                Dictionary<String, object> data = new Dictionary<String, object>();

                // Only the panel flag goes into the data, and only for an IValue proxy.
                if (this.ControlProxy is IValue)
                {
                    data["IsPanel1"] = isPanel1;
                }

                string target = buildTarget("SplitterCollapsed", CurrentContext);

                CommandEventArgs args = new CommandEventArgs("SplitterCollapsed", target, this.CurrentContext, data);

                FireEvent(args, fireEvent);
            }//if
		}//FireSplitterCollapsed
	}//SplitterViewSpec
}//namespace

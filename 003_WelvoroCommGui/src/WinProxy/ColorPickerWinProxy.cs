/*
 * Wraps a ColorPicker whose editor holds a list of double values and one range per value, and
 * exposes those values as a list, as an object and as a comma-separated string. The proxy keeps
 * its own copy of the ranges and applies it again each time values are set. Value changes raised
 * by the picker go to the view spec only while GUI updates are enabled. Child proxies are ignored,
 * and after a layout or refresh the button color is updated.
 */
using System;
using System.Collections.ObjectModel;
using System.Collections.Generic;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;
using System.Linq;

using Welvoro;
using Welvoro.Comm.Base;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.UserControls;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Gui.ViewSpecs;

using Welvoro.Comm.Utils;
using Welvoro.Comm.Singletons;

using Guids = Welvoro.Comm.Guids;
using Welvoro.Comm.Gui.Utils;

namespace Welvoro.Comm.Gui.WinProxy
{
    public class ColorPickerWinProxy : FloatWinProxy
    {
        #region Attributes

		Color m_color;
		/// <summary>
		/// Starts with four (0,1) pairs. Replaced by the Ranges setter and applied again by every
		/// Value set.
		/// </summary>
		List<CBPair<double,double>> m_ranges;

        ColorPicker m_comp;

        #endregion

        #region Public

        #region Designer Properties

        [Category("DEBUG"), Description("Debugging information.")]
        public bool IsColorPickerAttached
        {
            get { return m_colorIsAttached; }
        }

        #endregion

        #region Values&States
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public override List<double> Value
        {
            // m_comp exists only after constructControls, so Value must not be used before the
            // controls are built.
            get {return m_comp.Editor.Values;}
            set {
                m_comp.Editor.Values = value;
                // Ranges are set again after the values, so the editor always pairs the new values
                // with the proxy's stored ranges. The button color is then refreshed to match.
                m_comp.Editor.Ranges = m_ranges;
                m_comp.UpdateButtonColor();
            }
        }
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override object RawValue
        {
            get { return Value; }
            set { Value = (List<double>)value; }
        }
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override string StringValue
        {
            get
            {
                // The "G" format uses the configured number provider, and the same provider parses
                // the values back in the setter.
                var NumberForm = Config.Instance.NumberProvider;
                List<string> StringValues = new List<string>();
                foreach (double value in Value)
                {
                    StringValues.Add(value.ToString("G", NumberForm));
                }
                return string.Join(",", StringValues.ToArray());
            }
            set
            {
                List<double> Values = new List<double>();
                var NumberForm = Config.Instance.NumberProvider;
                // Pieces that fail to parse are skipped. Example: "0.5,x,1" gives [0.5, 1], and an
                // empty string gives an empty list.
                foreach (string s in value.Split(',')) 
                {
                    double Value = 0;
                    try
                    {
                        Value = double.Parse(s, NumberForm);
                        Values.Add(Value);
                    }
                    catch (FormatException)
                    {
                    }
                }
                Value = Values;
            }   
        }
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override List<CBPair<double, double>> Ranges
        {
            get {return m_comp.Editor.Ranges;}
            set {
                // Kept in m_ranges as well, so a later Value set reapplies these ranges and not
                // the four defaults.
                m_ranges = value;
                m_comp.Editor.Ranges = value;
            }
        }
        #endregion
        #region Proc


		#endregion

        #region Constructors
        public ColorPickerWinProxy()
		{
			m_color = Color.White;
			m_ranges = new List<CBPair<double, double>>();
			m_ranges.Add(new CBPair<double,double>(0,1));
			m_ranges.Add(new CBPair<double,double>(0,1));
			m_ranges.Add(new CBPair<double,double>(0,1));
			m_ranges.Add(new CBPair<double,double>(0,1));
		}

		#endregion
        #region Structure
        #endregion

        #region Update&Paint

		#endregion

		#endregion

        #region Proxy

        #region Proxy Properties

        public override bool CanHaveLabel { get { return true; } }
        public override bool HasVisible { get { return true; } }
        public override bool HasEnabled { get { return true; } }
        public override bool HasExpanded { get { return false; } }
        public override bool HasChecked { get { return true; } }
        public override bool HasSelected { get { return false; } }
        public override bool HasTextFont { get { return true; } }
        public override bool HasTextColor { get { return true; } }

        #endregion
        #region Proxy Methods

        protected override void constructControls()
        {
            m_comp = new ColorPicker();
            // Unlike the other proxies, no layout suspension is started here, and DoLayout does
            // not resume one.
            m_control = m_comp;

            base.constructControls();
        }
        protected override void initializeControls()
        {
            //for proper placement of tabs in a tabpage
            m_comp.AutoSize = true;
            // With GrowAndShrink the picker sizes itself to its contents.
            m_comp.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            base.initializeControls();
        }

        #region Events
        public override void AttachEvents(ControlProxyMethods attacher)
        {
            base.AttachEvents(attacher);

            // The flag stops the color-change handler from being added twice.
            if (CanAttach() && m_colorIsAttached == false)
            {
                m_colorIsAttached = true;
                m_isActive = true;

                m_comp.OnColorValueChanged += new ColorValueChanged(comp_OnColorValueChanged);
            }
        }

        public override void DetachEvents(ControlProxyMethods detacher)
        {
            base.DetachEvents(detacher);

            if (CanDetach() && m_colorIsAttached == true)
            {
                m_colorIsAttached = false;
                m_isActive = false;
                m_comp.OnColorValueChanged -= new ColorValueChanged(comp_OnColorValueChanged);
            }
        }

        private void comp_OnColorValueChanged()
        {
            // Changes made while GUI updates are disabled are not passed on to the spec.
            if (IsGuiUpdatesEnabled())
            {
                ((IValueSpec)ViewSpec).FireValueChanged(true);
            }
        }


        #endregion
        #region Structure

        /// <summary>
        /// Children are ignored, so nothing can be nested inside this proxy.
        /// </summary>
        public override void Add(IControlProxy child)
        { }
 
        #endregion

        #region Display


        #endregion

        /// <summary>
        /// Used to activate body explorer items, given by the activate procedure's ref element
        /// </summary>
        /// <returns>success</returns>
        public override bool ActivateElement()
        {
            //do nothing at terminal levels
            return true;
        }

        #endregion

        public override void DoLayout()
        {
            base.DoLayout();

            // Keeps the button's color in step with the editor's current values after layout.
            m_comp.UpdateButtonColor();
        }

        public override void Refresh()
        {
            base.Refresh();
            m_comp.UpdateButtonColor();
        }

        #endregion
        #region Collection&Draw

        private bool m_colorIsAttached;

        #endregion
    }

}

using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Forms;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.UserControls;
using Welvoro.Comm.Gui.ViewSpecs;
using System;
using System.Windows.Forms;


namespace Welvoro.Comm.Gui.WinProxy
{
    /// <summary>
    /// Class ProgressBarWinProxy.
    /// Implements the <see cref="Welvoro.Comm.Gui.WinProxy.IntegerWinProxy" />
    /// </summary>
    /// <seealso cref="Welvoro.Comm.Gui.WinProxy.IntegerWinProxy" />
    public class ProgressBarWinProxy : IntegerWinProxy
    {

        /// <summary>
        /// My value
        /// </summary>
        ToolStripProgressBar m_strip;

        /// <summary>
        /// Gets or sets the value.
        /// </summary>
        /// <value>The value.</value>
        public override int Value
        {
            get
            {
                // Falls back to base.Value whenever m_control is not the strip.
                if (m_control is ToolStripProgressBar)
                    return ((ToolStripProgressBar)m_control).Value;

                return base.Value;
            }
            set
            {
                if (m_control is ToolStripProgressBar)
                {
                    ToolStripProgressBar progressBar = (ToolStripProgressBar)m_control;
                    // ToolStripProgressBar throws ArgumentOutOfRangeException outside its bounds,
                    // so the value is clamped first. For example, with a range of 0..100, 150
                    // becomes 100 and -5 becomes 0. When m_control is not a strip the value is
                    // dropped.
                    progressBar.Value = Math.Max(progressBar.Minimum, Math.Min(progressBar.Maximum, value));
                }
            }
        }

        /// <summary>
        /// Gets or sets the range.
        /// </summary>
        /// <value>The range.</value>
        public override CBPair<int, int> Range
        {
            get
            {
                // Unlike Value, this casts without checking, so it requires m_control to be the
                // strip.
                return new CBPair<int, int>(
                    ((ToolStripProgressBar)m_control).Minimum,
                    ((ToolStripProgressBar)m_control).Maximum);
            }
            set
            {
                ToolStripProgressBar progressBar = (ToolStripProgressBar)m_control;
 
                // Minimum is applied before Maximum. If value.First exceeds the current Maximum,
                // the control raises Maximum to match before value.Second is set.
                progressBar.Minimum = value.First;
                progressBar.Maximum = value.Second;

            }
        }

        /// <summary>
        /// Gets a value indicating whether this <see cref="ProgressBarWinProxy" /> can have label.
        /// </summary>
        /// <value><c>true</c> if this instance can have label; otherwise, <c>false</c>.</value>
        public override bool CanHaveLabel
        {
            get { return true; }
        }

        /// <summary>
        /// Gets a value indicating whether [has visible].
        /// </summary>
        /// <value><c>true</c> if [has visible]; otherwise, <c>false</c>.</value>
        public override bool HasVisible
        {
            get { return true; }
        }

        /// <summary>
        /// Gets a value indicating whether [has enabled].
        /// </summary>
        /// <value><c>true</c> if [has enabled]; otherwise, <c>false</c>.</value>
        public override bool HasEnabled
        {
            get { return true; }
        }

        /// <summary>
        /// Gets a value indicating whether [has expanded].
        /// </summary>
        /// <value><c>true</c> if [has expanded]; otherwise, <c>false</c>.</value>
        public override bool HasExpanded
        {
            get { return true; }
        }

        /// <summary>
        /// Gets a value indicating whether [has checked].
        /// </summary>
        /// <value><c>true</c> if [has checked]; otherwise, <c>false</c>.</value>
        public override bool HasChecked
        {
            get { return true; }
        }

        /// <summary>
        /// Gets a value indicating whether this instance has selected.
        /// </summary>
        /// <value><c>true</c> if this instance has selected; otherwise, <c>false</c>.</value>
        public override bool HasSelected
        {
            get { return true; }
        }

        /// <summary>
        /// Gets a value indicating whether [has text font].
        /// </summary>
        /// <value><c>true</c> if [has text font]; otherwise, <c>false</c>.</value>
        public override bool HasTextFont
        {
            get { return true; }
        }

        /// <summary>
        /// Gets a value indicating whether [has text color].
        /// </summary>
        /// <value><c>true</c> if [has text color]; otherwise, <c>false</c>.</value>
        public override bool HasTextColor
        {
            get { return true; }
        }


        /// <summary>
        /// Constructs the controls.
        /// </summary>
        protected override void constructControls()
        {
            // The base builds its control first, then m_control is replaced by the strip.
            base.constructControls();
                   
            m_strip = new ToolStripProgressBar();
            m_control = m_strip;
        }

        /// <summary>
        /// Initializes the visuals.
        /// </summary>
        protected override void initializeControls()
        {
            // base.initializeControls is not called; the default range is 0..100.
            m_strip.Minimum = 0;
            m_strip.Maximum = 100;
        }

        /// <summary>
        /// Adds the specified child.
        /// </summary>
        /// <param name="child">The child.</param>
        public override void Add(IControlProxy child)
        {
            // Children go to the parent proxy, so Parent must be set before Add is called.
            this.Parent.Add(child);
        }


    }
}

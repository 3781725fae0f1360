using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Specs;
using System.Windows.Forms;
using Welvoro.Comm.Gui.Utils;


namespace Welvoro.Comm.Gui.WinProxy
{
    /// <summary>
    /// Class PreferenceGroupWinProxy.
    /// Implements the <see cref="Welvoro.Comm.Gui.WinProxy.LineGroupWinProxy" />
    /// </summary>
    /// <seealso cref="Welvoro.Comm.Gui.WinProxy.LineGroupWinProxy" />
    public class PreferenceGroupWinProxy : LineGroupWinProxy
    {
        /// <summary>
        /// Gets a value indicating whether this <see cref="PreferenceGroupWinProxy" /> can have label.
        /// </summary>
        /// <value><c>true</c> if this instance can have label; otherwise, <c>false</c>.</value>
        public override bool CanHaveLabel
        {
            get
            {
                // Unlike GetCanAddLabelObject, which returns true; the two are separate overrides
                // and answer differently for this group.
                return false;
            }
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
            get { return false; }
        }

        /// <summary>
        /// Gets a value indicating whether [has checked].
        /// </summary>
        /// <value><c>true</c> if [has checked]; otherwise, <c>false</c>.</value>
        public override bool HasChecked
        {
            // Groups report no checked state, but HasSelected below is true, so selection is
            // tracked while checking is not.
            get { return false; }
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
        /// Gets if this instance can add label object.
        /// </summary>
        /// <returns><c>true</c> if this instance can add label object; otherwise, <c>false</c>.</returns>
        public override bool GetCanAddLabelObject()
        {
            // Returns true even though CanHaveLabel is false, so a label object may still be added
            // for the group.
            return true;
        }
    }
}

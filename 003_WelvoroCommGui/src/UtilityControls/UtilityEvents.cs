/*
 * Declares the message icon and text validation enums and the delegates the utility controls
 * raise, several of which pass the editing control itself.
 */
using System;
using System.Windows.Forms;

namespace Welvoro.Comm.Gui.UtilityControls {
    //--Enums
    public enum MessageIcon {
        None,
        Info,
        Question,
        Warning,
        Error,
        Success
    }
    public enum TextValidationMode {
        /// <summary>
        /// None is 0, so validation defaults to None.
        /// </summary>
        None,
        DisallowInput,
        AllowInput,
        AllowInputButHighlight
    }
    //~Enums

    //--Delegates
    public delegate void DelayOverHandler();
    public delegate void EnterEditor(ExtendedTextBox box);
    public delegate void LeaveEditor(ExtendedTextBox box);
    public delegate void EnterIntEditor(NumericUpDown box);
    public delegate void LeaveIntEditor(NumericUpDown box);
    public delegate void IntValueChanged(NumericUpDown box);
    public delegate void ResetClickHandler(Object sender, EventArgs ea);
    public delegate void SelectionChangeFollowingMouseDown();
    public delegate void SliderValueChanged();
    /// <summary>
    /// Same name and shape as ValueChanged in UserControls, so files importing both namespaces must
    /// qualify it.
    /// </summary>
    public delegate void ValueChanged();
    //~Delegates
}

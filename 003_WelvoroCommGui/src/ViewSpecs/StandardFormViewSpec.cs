/*
 * Describes a standard dialog form (size, buttons, layout, position, modality) and fires its
 * dialog events to the command system. The size presets in the shared static WindowSizes table
 * feed the start width and height whenever FormSizeType is set to anything but Manual. When
 * AuxCheckboxKey is set, activate reads that key's stored preference values under
 * General/DialogAuxKeys, and these decide whether the form becomes visible.
 * FireDialogAuxCheckboxChanged writes the new checkbox state back under the same key.
 * FireDialogClosingResults stores the results string, which DialogResults returns, before it
 * raises its event.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui.Interfaces;

namespace Welvoro.Comm.Gui.ViewSpecs
{
  public class StandardFormViewSpec : FormViewSpec, IStandardFormView
  {
    /// <summary>
    /// Returns a new instance with the constructor defaults, typed as the IStandardFormView
    /// interface.
    /// </summary>
    private static IStandardFormView CreateDialog()
    {
      return new StandardFormViewSpec();
    }

    /// <summary>
    /// Width in First and height in Second for each size preset, shared by every instance. Any
    /// change to an entry affects every form that sets FormSizeType afterwards.
    /// </summary>
    public static Dictionary<StandardFormSizeType, CBPair<int, int>> WindowSizes = new Dictionary<StandardFormSizeType, CBPair<int, int>>();

    /// <summary>
    /// Fills the preset table once per type before any instance is made. Manual also gets an entry,
    /// but the FormSizeType setter never reads it.
    /// </summary>
    static StandardFormViewSpec()
    {
      WindowSizes.Add(StandardFormSizeType.SmallSmall, new CBPair<int, int>(350, 150));
      WindowSizes.Add(StandardFormSizeType.Small, new CBPair<int, int>(450, 150));
      WindowSizes.Add(StandardFormSizeType.SmallMedium, new CBPair<int, int>(550, 180));
      WindowSizes.Add(StandardFormSizeType.Medium, new CBPair<int, int>(350, 300));
      WindowSizes.Add(StandardFormSizeType.LargeMedium, new CBPair<int, int>(500, 450));
      WindowSizes.Add(StandardFormSizeType.LargeMediumTall, new CBPair<int, int>(550, 550));
      WindowSizes.Add(StandardFormSizeType.Large, new CBPair<int, int>(700, 650));
      WindowSizes.Add(StandardFormSizeType.Manual, new CBPair<int, int>(500, 450));
    }

    /// <summary>
    /// Starts hidden; activate decides the real visibility from the aux checkbox preferences.
    /// </summary>
    public StandardFormViewSpec()
    {
      m_type = ControlTypes.StandardForm;
      Visible = false;      
      m_windowStartX = 100;
      m_windowStartY = 100;
      m_formType = StandardFormType.Input;
      m_formLayout = StandardFormLayout.AutoVertical;
      // Assigning the field rather than FormSizeType leaves the start size at the 500 by 500 set
      // below, not the Medium entry of 350 by 300.
      m_formSizeType = StandardFormSizeType.Medium;
      m_formButtonType = StandardFormButtonType.CancelOk;
      m_formPositionType = StandardFormPositionType.ApplicationCentered;
      m_windowStartWidth = 500;
      m_windowStartHeight = 500;
      m_windowStartBottomPercent = 0.0;
      m_windowStartLeftPercent = 0.0;
      m_windowStartRightPercent = 0.0;
      m_windowStartTopPercent = 0.0;
      // BottomMargin is not assigned here and keeps whatever the base class gives it.
      RightMargin = LeftMargin = LeftPadding = RightPadding = BottomPadding = TopPadding = TopMargin = 3;
    }

    #region Fields
    private bool m_isModal = false;
    private bool m_isResizable = true;
    private StandardFormType m_formType;
    private StandardFormLayout m_formLayout;
    private StandardFormSizeType m_formSizeType;
    private StandardFormButtonType m_formButtonType;
    private StandardFormPositionType m_formPositionType;
    private bool m_controlBox = true;
    private bool m_allowMinimize = true;
    protected string m_buttonLabels;
    protected string m_auxCheckboxKey;
    protected string m_auxCheckboxLabel;
    protected bool m_auxCheckboxIsChecked;
    protected bool m_takeOwnership;
    protected int m_auxCheckBoxAssocValue;
    private string m_dialogResult;
    #endregion Fields

    #region public members
    [StateProperty(FieldTypes.Boolean)]
    [Category("StandardFormViewSpec"), Description("If true, dialog is modal.")]
    public virtual bool IsModal
    {
      get
      {
        return m_isModal;
      }
      set
      {
        m_isModal = value;
      }
    }

    [StateProperty(FieldTypes.Boolean)]
    [Category("StandardFormViewSpec"), Description("If true, dialog can be resized.")]
    public virtual bool IsResizable
    {
      get
      {
        return m_isResizable;
      }
      set
      {
        m_isResizable = value;
      }
    }

    [StateProperty(FieldTypes.Boolean)]
    [Category("StandardFormViewSpec"), Description("If true, dialog has control box.")]
    public virtual bool ControlBox
    {
      get
      {
        return m_controlBox;
      }
      set
      {
        m_controlBox = value;
      }
    }

    [StateProperty(FieldTypes.Boolean)]
    [Category("StandardFormViewSpec"), Description("If true, dialog can be minimized.")]
    public virtual bool AllowMinimize
    {
      get
      {
        return m_allowMinimize;
      }
      set
      {
        m_allowMinimize = value;
      }
    }

    [StateProperty(FieldTypes.Boolean)]
    [Category("StandardFormViewSpec"), Description("If true, dialog can be .")]
    public virtual bool TakeOwnership
    {
      get
      {
        return m_takeOwnership;
      }
      set
      {
        m_takeOwnership = value;
      }
    }

    [StateProperty(FieldTypes.Text)]
    [Category("StandardFormViewSpec"), Description("The Form type.")]
    public virtual StandardFormType FormType
    {
      get
      {
        return m_formType;
      }
      set
      {
        m_formType = value;
      }
    }

    [StateProperty(FieldTypes.Text)]
    [Category("StandardFormViewSpec"), Description("The Form Layout type.")]
    public virtual StandardFormLayout FormLayout
    {
      get
      {
        return m_formLayout; 
      }
      set
      {
        m_formLayout = value;
      }
    }

    [StateProperty(FieldTypes.Text)]
    [Category("StandardFormViewSpec"), Description("The Form Layout type.")]
    public virtual StandardFormSizeType FormSizeType
    {
      get
      {
        return m_formSizeType;
      }
      // For every value except Manual, the setter also overwrites the start size from WindowSizes.
      // For example, Small gives WindowStartWidth 450 and WindowStartHeight 150, and Manual keeps
      // the current size. A non-Manual value with no table entry throws KeyNotFoundException.
      set
      {
        m_formSizeType = value;
        if (value != StandardFormSizeType.Manual)
        {
          WindowStartWidth = WindowSizes[m_formSizeType].First;
          WindowStartHeight = WindowSizes[m_formSizeType].Second;
        }
      }
    }

    [StateProperty(FieldTypes.Text)]
    [Category("StandardFormViewSpec"), Description("The Form Layout type.")]
    public virtual StandardFormButtonType FormButtonType
    {
      get
      {
        return m_formButtonType;
      }
      set
      {
        m_formButtonType = value;
      }
    }

    [StateProperty(FieldTypes.Text)]
    [Category("StandardFormViewSpec"), Description("The Form position starting type.")]
    public virtual StandardFormPositionType FormPositionType
    {
      get
      {
        return m_formPositionType;
      }
      set
      {
        m_formPositionType = value;
      }
    }

    [StateProperty(FieldTypes.Text)]
    [Category("StandardFormViewSpec"), Description("The form auxilary checkbox key.")]
    public virtual string AuxCheckboxKey
    {
      get
      {
        return m_auxCheckboxKey;
      }
      set
      {
        m_auxCheckboxKey = value;
      }
    }

    [StateProperty(FieldTypes.Boolean)]
    [Category("StandardFormViewSpec"), Description("The form auxilary checkbox is checked.")]
    public virtual bool AuxCheckboxIsChecked
    {
      get
      {
        return m_auxCheckboxIsChecked;
      }
      set
      {
        m_auxCheckboxIsChecked = value;
      }
    }

    [StateProperty(FieldTypes.Text)]
    [Category("StandardFormViewSpec"), Description("The form auxilary checkbox label.")]
    public virtual string AuxCheckBoxLabel
    {
      get
      {
        return m_auxCheckboxLabel;
      }
      set
      {
        m_auxCheckboxLabel = value;
      }
    }

    [StateProperty(FieldTypes.Integer)]
    [Category("StandardFormViewSpec"), Description("The form auxilary checkbox label.")]
    public virtual int AuxCheckBoxAssocValue
    {
      get
      {
        return m_auxCheckBoxAssocValue;
      }
      set
      {
        m_auxCheckBoxAssocValue = value;
      }
    }

    [StateProperty(FieldTypes.Text)]
    [Category("StandardFormViewSpec"), Description("The Form button labels.")]
    public virtual string ButtonLabels
    {
      get
      {
        // Never returns null: an unset label string reads as an empty string.
        if (m_buttonLabels != null)
          return m_buttonLabels;
        return string.Empty;
      }
      set
      {
        m_buttonLabels = value;
      }
    }

    [StateProperty(FieldTypes.Text)]
    [Category("StandardFormViewSpec"), Description("Dialog results")]
    public virtual string DialogResults
    {
      get
      {
        // Never returns null; holds the last value set here or passed to FireDialogClosingResults.
        if (m_dialogResult != null)
          return m_dialogResult;
        return string.Empty;
      }
      set
      {
        m_dialogResult = value;
      }
    }
    #endregion public members

    #region protected members

    #region Overrides
    /// <summary>
    /// Always returns true. Without an aux key the form is simply made visible before base.activate
    /// runs.
    /// </summary>
    protected override bool activate(ICommContext context)
    {
      bool isVisible = true;
      if (!string.IsNullOrEmpty(this.AuxCheckboxKey))
      {
        // Needs a "Preferences" entry in the current application that implements IPreferencesComm,
        // or the cast throws.
        IPreferencesComm preferencesComm = (IPreferencesComm)context.CurrentApplication["Preferences"];
        // Offers defaults for the shared "All Visible" flag (false), this key's checked state and
        // its associated integer, so the reads below have values to find.
        preferencesComm.AddPreferenceBooleanValue("General/DialogAuxKeys", "All Visible", false, false, context);
        preferencesComm.AddPreferenceBooleanValue("General/DialogAuxKeys", AuxCheckboxKey, AuxCheckboxIsChecked, false, context);
        preferencesComm.AddPreferenceIntegerValue("General/DialogAuxKeys", AuxCheckboxKey + "AssocValue", AuxCheckBoxAssocValue, false, context);
        // The values read back from the preferences, not the current property values, decide
        // visibility and then overwrite the properties.
        bool auxBool = preferencesComm.GetPreferenceAsBool("General/DialogAuxKeys", AuxCheckboxKey, context);
        int aux3Int = preferencesComm.GetPreferenceAsInt("General/DialogAuxKeys", AuxCheckboxKey + "AssocValue", context);
        // The form shows if either the global flag or this key's stored value is true. For
        // example, stored key false and All Visible false gives Visible false, so the dialog stays
        // hidden.
        isVisible = preferencesComm.GetPreferenceAsBool("General/DialogAuxKeys", "All Visible", context) | auxBool;
        AuxCheckboxIsChecked = auxBool;
        AuxCheckBoxAssocValue = aux3Int;
      }
      // Visible is set before base.activate so the base runs with the final visibility.
      Visible = isVisible;
      base.activate(context);
      return true;
    }

    protected override void reset(ICommContext context)
    {
      // The title is updated after the base reset so that it reflects the reset state.
      base.reset(context);
      this.UpdateCurrentTitle(context);
    }

    protected override void rebuild(ICommContext context)
    {
      base.rebuild(context);
    }
    #endregion Overrides
    #endregion protected members

    #region Communication interface
    /// <summary>
    /// Sends a targeted DialogPrepareForModal command with no arguments; whether it is actually
    /// raised is left to FireEvent with the fireEvent flag.
    /// </summary>
    public virtual void FireDialogPrepareForModal(bool fireEvent)
    {
      Dictionary<string, object> args = new Dictionary<string, object>() {  };
      CommandEventArgs newArgs = new CommandEventArgs("DialogPrepareForModal", buildTarget("DialogPrepareForModal", CurrentContext), CurrentContext, args, "", CommandMode.Targeted);
      FireEvent(newArgs, fireEvent);
    }

    public virtual void FireDialogWantsTopMost(bool wantsTop, bool fireEvent)
    {
      // Passes the requested top-most state in the "WantsTop" argument.
      Dictionary<string, object> args = new Dictionary<string, object>() { { "WantsTop", wantsTop } };
      CommandEventArgs newArgs = new CommandEventArgs("DialogWantsTopMost", buildTarget("DialogWantsTopMost", CurrentContext), CurrentContext, args, "", CommandMode.Targeted);
      FireEvent(newArgs, fireEvent);
    }

    public virtual void FireDialogClosingResults(string results, bool fireEvent)
    {
      // Stores the results before raising the event, so DialogResults holds them even when
      // fireEvent is false.
      m_dialogResult = results;
      Dictionary<string, object> args = new Dictionary<string, object>() { { "DialogResults", results } };
      CommandEventArgs newArgs = new CommandEventArgs("DialogClosingResults", buildTarget("DialogClosingResults", CurrentContext), CurrentContext, args, "", CommandMode.Targeted);
      FireEvent(newArgs, fireEvent);
    }


    public virtual void FireDialogButtonPressed(string label, bool fireEvent)
    {
      Dictionary<string, object> args = new Dictionary<string, object>() { { "DialogButton", label } };
      // Unlike the three methods above, this uses the shorter CommandEventArgs constructor,
      // without the empty string and the Targeted mode. The pressed button's label travels in
      // "DialogButton".
      CommandEventArgs newArgs = new CommandEventArgs("DialogButtonPressed", buildTarget("DialogButtonPressed", CurrentContext), CurrentContext, args);
      FireEvent(newArgs, fireEvent);
    }

    public virtual void FireDialogAuxCheckboxChanged(bool isChecked, bool fireEvent)
    {
      // Saves the new checked state under this form's AuxCheckboxKey before the event goes out. It
      // passes true as the fourth argument, where activate passes false. The next activate reads
      // this value to decide visibility.
      IPreferencesComm preferencesComm = (IPreferencesComm)this.CurrentContext.CurrentApplication["Preferences"];
      preferencesComm.AddPreferenceBooleanValue("General/DialogAuxKeys", this.AuxCheckboxKey, isChecked, true, this.CurrentContext);
      Dictionary<string, object> args = new Dictionary<string, object>() { { "AuxCheckboxChecked", isChecked } };
      CommandEventArgs newArgs = new CommandEventArgs("DialogAuxCheckboxChanged", buildTarget("DialogAuxCheckboxChanged", CurrentContext), CurrentContext, args);
      FireEvent(newArgs, fireEvent);
    }
    #endregion Communication interface
  }
}

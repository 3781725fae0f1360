/*
 * Label view whose text can be a format pattern filled from LabelData, aligned left-middle with 5
 * of left padding.
 */
using System;
using System.Linq;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Specs;
using ControlTypes = Welvoro.Comm.Gui.Interfaces.ControlTypes;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Gui.ViewSpecs
{
  public partial class LabelViewSpec : NodeViewSpec
  {
    private string m_labelData = null;

    [StatePropertyAttribute(FieldTypes.Text)]
    [System.ComponentModel.Category("LabelViewSpec")]
    [System.ComponentModel.Description(".")]
    public virtual string LabelData
    {
      get { return m_labelData; }
      set { m_labelData = value; }
    }

    public LabelViewSpec()
    {
      m_type = ControlTypes.Label;
      Alignment = AlignmentTypes.LeftMiddle;
      LeftPadding = 5;
    }

    [LaunchableMethod("Label")]
    public virtual string GetCurrentLabel(ICommContext context)
    {
      string label=base.Label;

      // LabelData is split on commas into format arguments, e.g. Label "{0} of {1}" with "3,10"
      // gives "3 of 10". A placeholder past the argument count, such as {2} here, raises
      // FormatException and yields an empty label. Empty LabelData returns Label unchanged.
      if (!string.IsNullOrEmpty(LabelData))
      {
        try
        {
          label = string.Format(label, LabelData.SplitByComma().ToArray());
        }
        catch (FormatException)
        {
          label = string.Empty;
        }
      }

      return label;
    }
  }
}

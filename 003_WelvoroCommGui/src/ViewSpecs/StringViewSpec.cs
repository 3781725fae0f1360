/*
 * String editor view spec that stores four display and validation options for a string value: rich
 * display, multi-line, masking and a validating regular expression. These are plain stored values;
 * nothing here applies the regex or the masking. The control type is set to StringEditor at
 * construction.
 */
using System.ComponentModel;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Containers;

namespace Welvoro.Comm.Gui.ViewSpecs
{
  public class StringViewSpec : AtomViewSpec<string>
  {
    public StringViewSpec()
    {
      m_type = ControlTypes.StringEditor;
    }

    #region Fields
    protected bool m_displayAsRich;
    protected bool m_multiLine;
    protected string m_regex;
    #endregion Fields

    #region public members
    [StateProperty(FieldTypes.Boolean)]
    [Category("StringViewSpec"), Description(".")]
    public virtual bool DisplayAsRich
    {
      get
      {
        return m_displayAsRich;
      }
      set
      {
        m_displayAsRich = value;
      }
    }

    [StateProperty(FieldTypes.Boolean)]
    [Category("StringViewSpec"), Description(".")]
    public virtual bool MultiLine
    {
      get
      {
        return m_multiLine;
      }
      set
      {
        m_multiLine = value;
      }
    }

    /// <summary>
    /// Unlike the other three options, Masked carries no StateProperty, Category or Description
    /// attributes.
    /// </summary>
    protected bool m_masked;

    public virtual bool Masked
    {
      get
      {
        return m_masked;
      }
      set
      {
        m_masked = value;
      }
    }

    [StateProperty(FieldTypes.Text)]
    [Category("StringViewSpec"), Description(".")]
    public virtual string ValidatingRegex
    {
      get
      {
        // Returns null until set; nothing in this type checks that the pattern is valid.
        return m_regex;
      }
      set
      {
        m_regex = value;
      }
    }
    #endregion public members
  }
}

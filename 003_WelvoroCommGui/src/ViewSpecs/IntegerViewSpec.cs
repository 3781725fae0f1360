
/*
 * Integer atom view whose range limits live on its control proxy. Each range property reads or
 * writes the proxy only when it implements IValueRange<int>, and the raw and string forms all
 * route through ProxyRangeMinimum and ProxyRangeMaximum.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Specs;
using CommBase = Welvoro.Comm.Base.CommBase;
using ControlTypes = Welvoro.Comm.Gui.Interfaces.ControlTypes;

namespace Welvoro.Comm.Gui.ViewSpecs
{
  public partial class IntegerViewSpec : AtomViewSpec<int>, IValueRangeSpec<int>
  {
    private bool m_allowOutOfRange = false;

    [StatePropertyAttribute(FieldTypes.Boolean)]
    [System.ComponentModel.Category("IValueRangeSpec")]
    [System.ComponentModel.Description("Allow out of range entry.")]
    public virtual bool AllowOutOfRange
    {
      get { return m_allowOutOfRange; }
      set { m_allowOutOfRange = value; }
    }

    public int ProxyRangeMinimum
    {
      get
      {
        // Without a range-capable proxy the getter reports int.MinValue and the setter does
        // nothing, so a value that is set and then read back yields int.MinValue.
        if (ControlProxy as IValueRange<int> != null)
          return ((IValueRange<int>)ControlProxy).RangeMinimum;

        return int.MinValue;
      }
      set
      {
        if (ControlProxy as IValueRange<int> != null)
          ((IValueRange<int>)ControlProxy).RangeMinimum = value;
      }
    }

    public int ProxyRangeMaximum
    {
      get
      {
        if (ControlProxy as IValueRange<int> != null)
          return ((IValueRange<int>)ControlProxy).RangeMaximum;

        return int.MaxValue;
      }
      set
      {
        if (ControlProxy as IValueRange<int> != null)
          ((IValueRange<int>)ControlProxy).RangeMaximum = value;
      }
    }

    public object ProxyRawMinimum
    {
      get { return ProxyRangeMinimum; }
      // The unboxing cast accepts only a boxed int; a boxed long or a string throws
      // InvalidCastException.
      set { ProxyRangeMinimum = (int)value; }
    }

    public object ProxyRawMaximum
    {
      get { return ProxyRangeMaximum; }
      set { ProxyRangeMaximum = (int)value; }
    }
    /// <summary>
    /// int.Parse turns "12" into 12 and throws on non-numeric text or null.
    /// </summary>
    public string ProxyMinimumAsString { get { return ProxyRangeMinimum.ToString(); } set { ProxyRangeMinimum = int.Parse(value); } }
    public string ProxyMaximumAsString { get { return ProxyRangeMaximum.ToString(); } set { ProxyRangeMaximum = int.Parse(value); } }

    public IntegerViewSpec()
    {
      m_type = ControlTypes.IntEditor;
    }
  }
}

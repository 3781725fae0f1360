
/*
 * Describes a floating form of the HoverForm control type that can be dragged unless IsDraggable
 * is turned off; everything else comes from FormViewSpec.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui.Interfaces;

namespace Welvoro.Comm.Gui.ViewSpecs
{
  public partial class HoverViewSpec : FormViewSpec
  {
    private bool m_isDraggable = true;

    [StatePropertyAttribute(FieldTypes.Boolean)]
    public virtual bool IsDraggable
    {
      get { return m_isDraggable; }
      set { m_isDraggable = value; }
    }
    public HoverViewSpec()
    {
      m_type = ControlTypes.HoverForm;
    }
  }
}

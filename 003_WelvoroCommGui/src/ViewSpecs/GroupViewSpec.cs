
/*
 * Describes a container of the Group control type, whose border is drawn by default unless
 * ShowBorder is set false.
 */
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Gui.ViewSpecs
{
  public partial class GroupViewSpec : NodeViewSpec
  {
    private bool m_showBorder = true;

    [StatePropertyAttribute(FieldTypes.Boolean)]
    public virtual bool ShowBorder
    {
      get { return m_showBorder; }
      set { m_showBorder = value; }
    }

    public GroupViewSpec()
    {
      m_type = Gui.Interfaces.ControlTypes.Group;
    }
  }

}

/*
 * Grid layout fixed at a single row by its constructor, leaving the column count and
 * ColumnsAreFixed as the base set them.
 */
using Welvoro.Comm.Base;


using Welvoro.Comm.Context;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Gui.ViewSpecs
{
  public partial class HorizontalLayoutViewSpec : GridLayoutViewSpec
  {
    public HorizontalLayoutViewSpec()
    {
      m_type = Gui.Interfaces.ControlTypes.HorizontalLayout;
      NumRows = 1;
      RowsAreFixed = true;
    }
  }

}

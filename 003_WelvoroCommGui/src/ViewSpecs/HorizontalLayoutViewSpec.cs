using Welvoro.Comm.Base;

using Ai.Utils;

using Archive = Welvoro.Comm.Xml.Archive;
using Welvoro.Comm.Context;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Utils;
using FileScanner = Welvoro.Comm.Xml.FileScanner;

namespace Welvoro.Comm.Gui.ViewSpecs
{
  public partial class HorizontalLayoutViewSpec : GridLayoutViewSpec
  {
    /// <summary>
    /// A single fixed row, so children are placed side by side in columns.
    /// </summary>
    public HorizontalLayoutViewSpec()
    {
      m_type = Gui.Interfaces.ControlTypes.HorizontalLayout;
      NumRows = 1;
      RowsAreFixed = true;
    }
  }

}

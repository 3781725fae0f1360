/*
 * Atom view whose value is a byte array, shown with the ImageEditor control type.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Specs;
using CommBase = Welvoro.Comm.Base.CommBase;
using ControlTypes = Welvoro.Comm.Gui.Interfaces.ControlTypes;

namespace Welvoro.Comm.Gui.ViewSpecs
{
  public partial class ImageViewSpec : AtomViewSpec<byte[]>
  {
    public ImageViewSpec()
    {
      m_type = ControlTypes.ImageEditor;
    }
  }
}

/*
 * Declares a ControlProxy subclass whose only member is a constructor that calls the base.
 */
using System.Windows.Forms;

using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;

namespace Welvoro.Comm.Gui.Extensions
{
  public class ASPNetProxy : ControlProxy
  {
    public ASPNetProxy()
      : base()
    {
    }
  }
}

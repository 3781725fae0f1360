/*
 * Represents a selection of several objects as a GeometryComm subclass that adds no members. Its
 * constructor only calls the base constructor.
 */
using Welvoro.Comm.Containers;
using Welvoro.Comm.Base;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.AtomLists;

namespace Welvoro.Comm.Graphics.Setup
{
   public class MultiselectionComm : GeometryComm
   {
      public MultiselectionComm():
      base ()
		{
		}

   }
}

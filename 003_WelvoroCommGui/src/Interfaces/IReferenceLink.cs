/*
 * Exposes the referenced document object as a read-write property.
 */
using Welvoro.Comm.Containers;

namespace Welvoro.Comm.Gui.Interfaces
{
	public interface IReferenceLink
	{
		IDocumentComm ReferenceObject { get; set; }
	}
}

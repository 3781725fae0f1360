namespace Welvoro.Comm.Gui.Interfaces
{
	/// <summary>
	/// Proxy side of an editor; AcceptedNameRequest answers FireEditorNameReserveRequest on the
	/// spec.
	/// </summary>
	public interface IEditorProxy : IControlProxy
	{
		// manage if the document was embedded or not
		bool IsEmbedded { get; set; }

		// manage if is default or not
		bool IsDefault { get; set; }
		bool IsDefaultAvailable { get; set; }

		// manage if is synchronized or not
		bool IsSynchronize { get; set; }

		// the name reservation request has come back, allow or deny creating it
		void AcceptedNameRequest( bool accepted, string name );

		// forcefully close the document
		void ForceCancel();

		// hide the document
		void Hide();
	}
}

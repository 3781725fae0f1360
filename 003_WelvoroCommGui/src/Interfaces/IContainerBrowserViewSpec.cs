using System.Collections.Generic;

namespace Welvoro.Comm.Gui.Interfaces
{
	/// <summary>
	/// Browser limited to the listed object types when BrowsableObjectTypes is set.
	/// </summary>
	public interface IContainerBrowserViewSpec
	{
		/// explicitly define which object types you are interested browsing
		List<string> BrowsableObjectTypes { get; set; }

		/// applies if explicitly defining which object types you want to browse. Prevents users from selecting whether that type is desired.
		bool CanSelectType { get; set; }
	}
}

using System.ComponentModel;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Base
{
	/// <summary>
	/// This class acts as an abstract interface for the ICommBase interface. It provides the guts for the ICommBase interface,
	/// but can only be derived from.
	/// 
	/// This class only handles the most basic elements of the ICommBase interface.
	/// </summary>
	public abstract class CommBaseInternal
	{
		/// <summary>
		/// Set only by permanentlyDisable; nothing in this class ever clears it, so disabling is
		/// one-way.
		/// </summary>
		private bool m_isNoLongerUsable = false;

		/// <summary>
		/// Returns true if this comm has received the Terminate() command and is no longer usable.
		/// </summary>
		[Category("Base"), Description("If true, this object is no longer usable.")]
		public virtual bool HasBeenDisarmed
		{
			get { return m_isNoLongerUsable; }
		}

		/// <summary>
		/// This will completely disable the usability of this Comm, and no methods will function afterwards.
		/// </summary>
		/// <param name="context">The current CommContext.</param>
		protected void permanentlyDisable(ICommContext context)
		{
			// The context argument is not used here; only the flag changes.
			m_isNoLongerUsable = true;
		}
	}
}

/*
 * Declares a preference group with a visibility flag, a verified flag and a read-only list of
 * verified child names, plus MarkAsVerified and MarkAsUnverified, which each take a child by name.
 */
using System.Collections.Generic;

using Welvoro;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Containers
{
	public interface IPreferencesGroupComm : IContainerComm
	{
		bool Visible { get; set; }

		bool IsVerified { get; set; }

	    List<string> VerifiedChildren { get; }

		string ListOfLabelOnly { get; set; }

	    string ListOfShowExpandedValue { get; set; }

		void MarkAsVerified(string name, ICommContext context);

		void MarkAsUnverified(string name, ICommContext context);

		bool GetIsAvailableForViewer(ICommContext context);
	}
}

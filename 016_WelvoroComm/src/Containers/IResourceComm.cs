/*
 * Declares a resource container described by its type, store, MIME type, lookup path and id, along
 * with availability, a user list, an access count and a DontCache flag.
 */
using Welvoro;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;

namespace Welvoro.Comm.Containers
{
	public interface IResourceComm : IContainerComm
	{
		bool IsAvailable { get; set; }

		GeneralResourceTypes ResourceType { get; set; }

		GeneralResourceStore ResourceStore { get; set; }

		string MIME { get; set; }

		string LookupPath { get; set; }

		string ResourceId { get; set; }

		string Users { get; set; }

		int AccessCount { get; set; }

		bool DontCache { get; set; }
		
		string TypeAssociation { get; set; }
	}
}

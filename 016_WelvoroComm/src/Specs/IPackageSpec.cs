/*
 * Describes a package spec: an ISpecBase with a filter string and the application's name, author,
 * date and version, each held as a string.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;

#pragma warning disable 1591

namespace Welvoro.Comm.Specs
{
	public interface IPackageSpec : ISpecBase
	{
		string Filter { get; set; }

		string ApplicationName { get; set; }
		string ApplicationAuthor { get; set; }
		string ApplicationDate { get; set; }
		string ApplicationVersion { get; set; }
	}
}

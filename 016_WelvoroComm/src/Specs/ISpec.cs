using System;
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Utils;

#pragma warning disable 1591

namespace Welvoro.Comm.Specs
{
	/// <summary>
	/// Spec parent interface. 
	/// Used to access the actual spec.
	/// The spec is a specification for how something should be structured. The exact form of the spec depends on the object attached to it.
	/// </summary>
	public interface ISpec
	{
		/// <summary>
		/// Settable, so the spec object behind a holder can be swapped at runtime.
		/// </summary>
		ISpecBase Spec { get; set; }
	}

	/// <summary>
	/// Spec interface for basic settings.
	/// </summary>
	public interface ISpecBase : ICommandBase, IGuidComm, IVersionedComm, IContainerComm, ICommBase, ICloneable, IEnumerable<ICommBase>, IFileConnect, ICommandHandler, IBasicCommandHandler
	{
		/// <summary>
		/// Label is for display, DataPath locates the data the spec is bound to.
		/// </summary>
		string Label { get; set; }
		string DataPath { get; set; }

		/// <summary>
		/// Initialize, Build and Update are separate steps; recurse decides whether children get
		/// the same call.
		/// </summary>
		void InitializeSpec(ICommContext context, bool recurse);
		void BuildSpec(ICommContext context, bool recurse);
		void UpdateSpec(ICommContext context, bool recurse);
	}
}

/*
 * Declares the contract for a block: all members of the listed geometry, document, container and
 * file interfaces, plus a settable BlockType and a settable AvailableBlockTypes string.
 */
using System;
using System.Collections;
using System.Collections.Generic;

using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Gui.Interfaces;

namespace Welvoro.CoolSim.Comms
{
	public interface IBlock : IGeometryComm, IDocumentComm, IGuidComm, IVersionedComm, IContainerComm, ICommBase, ICloneable, IEnumerable<ICommBase>, IEnumerable, IFileConnect, ISideHierarchy, IDefaultId
	{
		BlockTypes BlockType
		{
			get;
			set;
		}
		string AvailableBlockTypes
		{
			get;
			set;
		}
	}
}

/*
 * Untyped base of atom lists: atoms and values are exposed as IAtomComm and object lists, so code
 * can handle a list without knowing its value type, and IsEmpty tests it.
 */
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;
using System;
using System.Collections;
using System.Collections.Generic;

namespace Welvoro.Comm.Containers
{
	public interface IAtomList : IPropertyContainerComm, IContainerComm, ICommBase, ICloneable, IEnumerable<ICommBase>, IEnumerable
	{
		List<IAtomComm> RawAtoms { get; }

		List<object> RawValues { get; set; }

		bool IsEmpty();
	}
}

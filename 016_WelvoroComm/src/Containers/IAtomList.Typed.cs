/*
 * Typed view of an atom list, where each T atom holds a U value. It exposes ranges as pairs of U,
 * a settable Values list, a change event typed on U, and CreateAndAppend, which returns a T.
 */
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;
using System;
using System.Collections;
using System.Collections.Generic;

namespace Welvoro.Comm.Containers
{
	public interface IAtomList<T, U> : IAtomList, IPropertyContainerComm, IContainerComm, ICommBase, ICloneable, IEnumerable<ICommBase>, IEnumerable where T : IAtomComm<U>
	{
		List<CBPair<U, U>> Ranges { get; set; }

		List<T> Atoms { get; }

		List<U> Values { get; set; }

		event AtomListValueChanged<U> OnAtomListValueChanged;

		T CreateAndAppend();
	}
}

/*
 * Declares a list of atom lists in two forms. RawList gives untyped access. The three-parameter
 * form is typed: T is an atom list of U atoms, and each U carries V values.
 */
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;
using System;
using System.Collections;
using System.Collections.Generic;

namespace Welvoro.Comm.Containers
{
	public interface IAtomListList : IPropertyContainerComm, IContainerComm, ICommBase, ICloneable, IEnumerable<ICommBase>, IEnumerable
	{
		List<IAtomList> RawList { get; }
	}

	public interface IAtomListList<T, U, V> : IAtomListList, IPropertyContainerComm, IContainerComm, ICommBase, ICloneable, IEnumerable<ICommBase>, IEnumerable where T : IAtomList<U, V> where U : IAtomComm<V>
	{
		/// <summary>
		/// Unlike the getter-only RawList, the typed List can be replaced wholesale.
		/// </summary>
		List<T> List { get; set; }

		T CreateAndAppend();
	}
}

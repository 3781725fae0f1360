/*
 * Contracts for a single field value. The non-generic IAtomComm exposes the value, default and
 * range as object and as strings. IAtomComm<T> layers strongly typed counterparts, value lists and
 * a change event on top of it.
 */
#region "Using Declarations"

using System;
using System.Collections.Generic;
using Welvoro.Comm.Containers;
#endregion

namespace Welvoro.Comm.Base
{
    public interface IAtomComm : ICommBase, ICloneable, IComparable
    {
        FieldTypes FieldType { get; }
        string DisplayValue { get; }

        string FieldName { get; set; }

        bool IsDatabaseField { get; set; }
        bool IsIndexedField { get; set; }
        string AcceptableValuesAsString { get; set; }
        string UnacceptableValuesAsString { get; set; }

        /// <summary>
        /// The raw members are typed object, so value-type data passes through them boxed and
        /// callers must cast on read.
        /// </summary>
        object RawValue { get; set; }
        object RawDefault { get; set; }
        object RawRangeMin { get; set; }
        object RawRangeMax { get; set; }

        void ValueFromString(String str);
        String ValueAsString();

        void DefaultFromString(String str);
        String DefaultAsString();
    }

    public interface IAtomComm<T> : IAtomComm, ICommBase, ICloneable, IComparable
    {
        T Value { get; set; }
        T Default { get; set; }
        T RangeMin { get; set; }
        T RangeMax { get; set; }
        List<T> AcceptableValues { get; set; }
        List<T> UnacceptableValues { get; set; }

        event AtomValueChanged<T> OnAtomValueChanged;

        /// <summary>
        /// StringFromRaw and RawFromString take the value to convert as an argument rather than
        /// reading Value.
        /// </summary>
        string StringFromRaw(T value);
        T RawFromString(string value);
    }
}

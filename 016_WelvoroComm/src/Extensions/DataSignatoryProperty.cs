/*
 * Binds one named value between a local and a remote place in the object tree, and copies, reads
 * and writes it. The remote side comes from RemoteDataPath or, for a value-only property, from the
 * RemoteDataPath of its parent property or group. The local side comes from LocalDataPath or, when
 * that is empty, from the child stored under NameSegment, which InitializeData fills from the
 * remote side. IsAtom or IsValueOnlyProperty works on one property or atom named NameSegment,
 * IsAtomList works on an atom list's RawValues, and with neither set the whole object is returned.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;
using System.ComponentModel;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Extensions
{
    public class DataSignatoryProperty : PropertyContainerComm, IDataSignatoryProperty
    {
        string m_localDataPath;
        string m_remoteDataPath;
        string m_nameSegment;
        bool m_isAtom;
        bool m_isAtomList;
        bool m_isValueOnlyProperty;

        //-----
        [Category("DataSignatoryProperty")]
        [Description(".")]
        public string LocalDataPath
        {
            get { return m_localDataPath; }
            set { m_localDataPath = value; }
        }

        //-----
        [Category("DataSignatoryProperty")]
        [Description(".")]
        public string RemoteDataPath
        {
            get { return m_remoteDataPath; }
            set { m_remoteDataPath = value; }
        }

        //-----
        [Category("DataSignatoryProperty")]
        [Description(".")]
        public string NameSegment
        {
            get { return m_nameSegment; }
            set { m_nameSegment = value; }
        }

        //-----
        [Category("DataSignatoryProperty")]
        [Description(".")]
        public bool IsAtom
        {
            get { return m_isAtom; }
            set { m_isAtom = value; }
        }

        //-----
        [Category("DataSignatoryProperty")]
        [Description(".")]
        public bool IsAtomList
        {
            get { return m_isAtomList; }
            set { m_isAtomList = value; }
        }

        //-----
        [Category("DataSignatoryProperty")]
        [Description(".")]
        public bool IsValueOnlyProperty
        {
            get { return m_isValueOnlyProperty; }
            set { m_isValueOnlyProperty = value; }
        }

        //-----
        public virtual void InitializeData(ICommContext context)
        {
            // Children are copied into a new list first because items are removed during the loop.
            // Every child that is not a nested property is removed, so a repeat call drops the
            // copy made by the previous one while nested properties stay.
            foreach (ICommBase item in new List<ICommBase>(this.Children))
            {
                if (!(item is IDataSignatoryProperty)) Remove(item);
            }

            //-----
            if (IsValueOnlyProperty)
            {
                // The remote value is wrapped in an atom by its runtime type: float becomes a
                // DoubleComm, short and long become an IntegerComm, and any other type is stored
                // as its ToString text. A long outside the int range makes Convert.ChangeType
                // throw an OverflowException.
                object testObject = GetRemoteValue(context);
                IAtomComm atom = null;
                if (testObject is double) atom = new DoubleComm((double)testObject);
                else if (testObject is float) atom = new DoubleComm((double)Convert.ChangeType(testObject, typeof(double)));
                else if (testObject is int) atom = new IntegerComm((int)testObject);
                else if (testObject is short) atom = new IntegerComm((int)Convert.ChangeType(testObject, typeof(int)));
                else if (testObject is long) atom = new IntegerComm((int)Convert.ChangeType(testObject, typeof(int)));
                else if (testObject is bool) atom = new BoolComm((bool)testObject);
                else atom = new StringComm(testObject.ToString());
                // Example: NameSegment Speed with a remote float 2.5 leaves a DoubleComm holding
                // 2.5 under the child name Speed.
                this[this.NameSegment] = atom;
            }
            else
            {
                // Otherwise the remote object is duplicated shallowly under NameSegment, with this
                // object as its parent.
                ICommBase subObject = GetRemoteObject(context);
                this[this.NameSegment] = subObject.DuplicateShallow(this.NameSegment, this, null, null, context);
            }
        }

        //-----
        public virtual List<string> GetLocalPathNames(ICommContext context)
        {
            // Each name is this NameSegment followed by the names of nested properties, with a
            // period between. Example: A holding B, which holds C, gives A, A.B and A.B.C, since B
            // returns B and B.C and A prefixes each with "A.". An empty NameSegment adds no entry
            // and no prefix, so nested names pass up unchanged.
            List<string> nameList = new List<string>();

            List<IDataSignatoryProperty> propertyList = GetCommChildren<IDataSignatoryProperty>(false);

            if (!string.IsNullOrEmpty(this.NameSegment)) nameList.Add(this.NameSegment);

            if (propertyList.Count > 0)
            {
                foreach (IDataSignatoryProperty subProperty in propertyList)
                {
                    string prefix = "";
                    if (!string.IsNullOrEmpty(this.NameSegment)) prefix = this.NameSegment + ".";
                    foreach (string subName in subProperty.GetLocalPathNames(context))
                    {
                        nameList.Add(prefix + subName);
                    }
                }
            }

            return nameList;
        }

        //-----
        [LaunchableMethod("DataSignatoryProperty")]
        public ICommBase GetLocalObject(ICommContext context)
        {
            // With LocalDataPath set, the object found there is returned, or its child named
            // NameSegment when it is a container and NameSegment is set. Without LocalDataPath,
            // the child stored under NameSegment by InitializeData is returned, so that call has
            // to come first.
            if (!string.IsNullOrEmpty(LocalDataPath))
            {
                ICommBase result = FindObject<ICommBase>(LocalDataPath, context);
                if (!string.IsNullOrEmpty(NameSegment) && result is IContainerComm)
                {
                    return result.AsContainer[NameSegment];
                }
                else return result;
            }
            else
            {
                return this[NameSegment];
            }
        }

        //-----
        [LaunchableMethod("DataSignatoryProperty")]
        public ICommBase GetRemoteObject(ICommContext context)
        {
            // This branch resolves RemoteDataPath and steps into the child named NameSegment, just
            // as GetLocalObject does.
            if (!IsValueOnlyProperty)
            {
                ICommBase result = FindObject<ICommBase>(RemoteDataPath, context);
                if (!string.IsNullOrEmpty(NameSegment) && result is IContainerComm)
                {
                    return result.AsContainer[NameSegment];
                }
                else return result;
            }
            else if (IsValueOnlyProperty)
            {
                // A value-only property reads from its parent's remote object as a whole, leaving
                // NameSegment to the value readers. With any other kind of parent, null is
                // returned.
                if (this.Parent is IDataSignatoryProperty || this.Parent is IDataSignatoryGroup)
                {
                    string path = (this.Parent is IDataSignatoryProperty) ?
                        (this.Parent as IDataSignatoryProperty).RemoteDataPath :
                        (this.Parent as IDataSignatoryGroup).RemoteDataPath;
                    return FindObject<ICommBase>(path, context);
                }
            }

            return null;
        }

        //-----
        [LaunchableMethod("DataSignatoryProperty")]
        public object GetLocalValue(ICommContext context)
        {
            // IsAtom and IsValueOnlyProperty are checked before IsAtomList, so with both set the
            // value is read as a single property or atom. With no object, an empty NameSegment or
            // neither flag set, the object itself, possibly null, is returned.
            ICommBase local = GetLocalObject(context);
            if (local != null && !string.IsNullOrEmpty(NameSegment))
            {
                if (IsAtom || IsValueOnlyProperty)
                {
                    return local.GetPropertyOrAtomValue(NameSegment);
                }
                else if (IsAtomList)
                {
                    return (local as IAtomList).RawValues;
                }
            }

            return local;
        }

        //-----
        [LaunchableMethod("DataSignatoryProperty")]
        public object GetRemoteValue(ICommContext context)
        {
            // Follows the same rules as GetLocalValue, applied to the object from GetRemoteObject.
            ICommBase remote = GetRemoteObject(context);
            if (remote != null && !string.IsNullOrEmpty(NameSegment))
            {
                if (IsAtom || IsValueOnlyProperty)
                {
                    return remote.GetPropertyOrAtomValue(NameSegment);
                }
                else if (IsAtomList)
                {
                    return (remote as IAtomList).RawValues;
                }
            }

            return remote;
        }

        //-----
        [LaunchableMethod("DataSignatoryProperty")]
        public string GetLocalValueAsString(ICommContext context)
        {
            // Unlike GetLocalValue, any case that matches no flag yields string.Empty rather than
            // the object. List values are turned into text by
            // StringUtilities.ConvertObjectToString.
            ICommBase local = GetLocalObject(context);
            if (local != null && !string.IsNullOrEmpty(NameSegment))
            {
                if (IsAtom || IsValueOnlyProperty)
                {
                    return (string)local.GetPropertyOrAtomValue(NameSegment, true);
                }
                else if (IsAtomList)
                {
                    return StringUtilities.ConvertObjectToString((local as IAtomList).RawValues);
                }
            }

            return string.Empty;
        }

        //-----
        [LaunchableMethod("DataSignatoryProperty")]
        public string GetRemoteValueAsString(ICommContext context)
        {
            // Mirrors GetLocalValueAsString on the remote object.
            ICommBase remote = GetRemoteObject(context);
            if (remote != null && !string.IsNullOrEmpty(NameSegment))
            {
                if (IsAtom || IsValueOnlyProperty)
                {
                    return (string)remote.GetPropertyOrAtomValue(NameSegment, true);
                }
                else if (IsAtomList)
                {
                    return StringUtilities.ConvertObjectToString((remote as IAtomList).RawValues);
                }
            }

            return string.Empty;
        }

        //-----
        [LaunchableMethod("DataSignatoryProperty")]
        public void SetLocalValue(object value, ICommContext context)
        {
            // Nothing is written when the object is missing, NameSegment is empty or neither flag
            // is set. An atom list only takes a value that is a List<object>; any other value is
            // ignored without error.
            ICommBase local = GetLocalObject(context);
            if (local != null && !string.IsNullOrEmpty(NameSegment))
            {
                if (IsAtom || IsValueOnlyProperty)
                {
                    local.SetPropertyOrAtomValue(NameSegment, value);
                }
                else if (IsAtomList)
                {
                    if (value is List<object>)
                        (local as IAtomList).RawValues = (List<object>)value;
                }
            }
        }

        //-----
        [LaunchableMethod("DataSignatoryProperty")]
        public void SetRemoteValue(object value, ICommContext context)
        {
            // Follows the same write rules as SetLocalValue, on the object from GetRemoteObject.
            ICommBase remote = GetRemoteObject(context);
            if (remote != null && !string.IsNullOrEmpty(NameSegment))
            {
                if (IsAtom || IsValueOnlyProperty)
                {
                    remote.SetPropertyOrAtomValue(NameSegment, value);
                }
                else if (IsAtomList)
                {
                    if (value is List<object>)
                        (remote as IAtomList).RawValues = (List<object>)value;
                }
            }
        }

        //-----
        [LaunchableMethod("DataSignatoryProperty")]
        public void SetLocalValueAsString(string value, ICommContext context)
        {
            setValueAsString(GetLocalObject(context), value);
        }

        //-----
        [LaunchableMethod("DataSignatoryProperty")]
        public void SetRemoteValueAsString(string value, ICommContext context)
        {
            setValueAsString(GetRemoteObject(context), value);
        }

        /// <summary>
        /// Atoms and value properties take the text as it is; an atom list takes it comma
        /// separated, one value for each atom in turn.
        /// </summary>
        private void setValueAsString(ICommBase target, string value)
        {
            if (target == null || string.IsNullOrEmpty(NameSegment))
                return;
            if (IsAtom || IsValueOnlyProperty)
            {
                target.SetPropertyOrAtomValue(NameSegment, value);
            }
            else if (IsAtomList && target is IAtomList)
            {
                // A null value counts as empty text. Atoms are addressed by index names: 1,2,3
                // sets child 0 to 1, child 1 to 2 and child 2 to 3, all as strings. Text for an
                // atom list is ignored when the target is not an IAtomList.
                List<string> values = StringUtilities.SplitByComma(value ?? string.Empty);
                for (int i = 0; i < values.Count; i++)
                    target.SetPropertyOrAtomValue(i.ToString(), values[i]);
            }
        }
    }
}

/*
 * Describes a group of data signatories by two path strings, a local and a remote one, shown in a
 * property grid under the DataSignatoryGroup category. GetRemoteContainer resolves the remote path
 * into a property container through FindObject within the given context. A value-only
 * DataSignatoryProperty whose parent is such a group reads its remote object from this group's
 * RemoteDataPath.
 */
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using System.ComponentModel;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Extensions
{
    public class DataSignatoryGroup : PropertyContainerComm, IDataSignatoryGroup
    {
        string m_localDataPath;
        string m_remoteDataPath;

        //-----
        [Category("DataSignatoryGroup")]
        [Description(".")]
        public virtual string LocalDataPath
        {
            get { return m_localDataPath; }
            set { m_localDataPath = value; }
        }

        //-----
        [Category("DataSignatoryGroup")]
        [Description(".")]
        public string RemoteDataPath
        {
            get { return m_remoteDataPath; }
            set { m_remoteDataPath = value; }
        }

        //-----
        public virtual IPropertyContainerComm GetRemoteContainer(ICommContext context)
        {
            // A null or empty RemoteDataPath returns null without a lookup, so FindObject never
            // sees an empty path.
            if (string.IsNullOrEmpty(RemoteDataPath))
                return null;
            return FindObject<IPropertyContainerComm>(RemoteDataPath, context);
        }

        //-----
        public virtual void InitializeData(string prefix, ICommContext context)
        {
        }

        //-----
        public virtual List<string> GetLocalPathNames(ICommContext context)
        {
            List<string> nameList = new List<string>();

            List<IDataSignatoryGroup> subGroupList = GetCommChildren<IDataSignatoryGroup>(false);
            List<IDataSignatoryProperty> propertyList = GetCommChildren<IDataSignatoryProperty>(false);

            int subGroupCount = subGroupList.Count;
            int propertyCount = propertyList.Count;

            return nameList;
        }
    }
}

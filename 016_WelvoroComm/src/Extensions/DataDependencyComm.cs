using System;
using System.Collections;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Extensions
{
    public class DataDependencyComm<T> : DocumentComm, IDataDependencyComm<T> where T : IDocumentComm
    {
        protected int m_dependencyPollingFrequency;
        protected DateTime m_dependencyLastVerified;
        protected DateTime m_dependencyLastUpdated;
        protected DataDependencyStatus m_dependencyStatus;
        protected int m_dependencyNotificationFrequency;
        protected DataDependencyListeningType m_dependencyListeningType;
        protected bool m_isTightConnection = true;
        protected string m_dependencyListeningCustomPropertyCollection;
        protected string m_channelName;
        [System.ComponentModel.Category("Dependency"),
        System.ComponentModel.Description(""),
        StateProperty(FieldTypes.Integer)]
        public virtual int DependencyPollingFrequency { get { return m_dependencyPollingFrequency; } set { m_dependencyPollingFrequency = value; } }
        [System.ComponentModel.Category("Dependency"),
        System.ComponentModel.Description(""),
        StateProperty(FieldTypes.Date)]
        public virtual DateTime DependencyLastVerified { get { return m_dependencyLastVerified; } set { m_dependencyLastVerified = value; } }
        [System.ComponentModel.Category("Dependency"),
        System.ComponentModel.Description(""),
        StateProperty(FieldTypes.Date)]
        public virtual DateTime DependencyLastUpdated { get { return m_dependencyLastUpdated; } set { m_dependencyLastUpdated = value; } }
         [System.ComponentModel.Category("Dependency"),
        System.ComponentModel.Description(""),
        StateProperty(FieldTypes.String255)]
        public virtual DataDependencyStatus DependencyStatus { get { return m_dependencyStatus; } set { m_dependencyStatus = value; } }
         [System.ComponentModel.Category("Dependency"),
        System.ComponentModel.Description(""),
        StateProperty(FieldTypes.Integer)]
        public virtual int DependencyNotificationFrequency { get { return m_dependencyNotificationFrequency; } set { m_dependencyNotificationFrequency = value; } }
         [System.ComponentModel.Category("Dependency"),
        System.ComponentModel.Description(""),
        StateProperty(FieldTypes.String255)]
        public virtual DataDependencyListeningType DependencyListeningType { get { return m_dependencyListeningType; } set { m_dependencyListeningType = value; } }
         [System.ComponentModel.Category("Dependency"),
        System.ComponentModel.Description(""),
        StateProperty(FieldTypes.Boolean)]
        public virtual bool IsTightConnection { get { return m_isTightConnection; } set { m_isTightConnection = value; } }
         [System.ComponentModel.Category("Dependency"),
        System.ComponentModel.Description(""),
        StateProperty(FieldTypes.Text)]
        public virtual string DependencyListeningCustomPropertyCollection { get { return m_dependencyListeningCustomPropertyCollection; } set { m_dependencyListeningCustomPropertyCollection = value; } }
        [System.ComponentModel.Category("Dependency"),
        System.ComponentModel.Description(""),
        StateProperty(FieldTypes.String255)]
        public virtual string ChannelName { get { return m_channelName; } set { m_channelName = value; } }

        public event DataDependencyChangeNotify OnDataDependencyChange;
        public virtual void HandleDataChange(IDataDependencyComm sender, DataChangeDependencyArgs args)
        {
            if (OnDataDependencyChange != null)
            {
                args.Handlers.Push((IDocumentComm)sender);
                OnDataDependencyChange.Invoke(this, args);
            }
        }

        public virtual void Update(ICommContext context)
        {

        }

        public IEnumerator GetEnumerator()
        {
            return m_dataList.GetEnumerator();
        }
    }
}

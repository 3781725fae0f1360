using System.Collections.Generic;
using System.ComponentModel;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Extensions
{
    public class DataSignatory : DocumentComm, IDataSignatory
    {
        protected string m_dataHolderPath;
        protected string m_checkoutId;
        [Category("DataSignatory"),
        Description(".")]
        public virtual string DataHolderPath { get { return m_dataHolderPath; } set { m_dataHolderPath = value; } }
        [Category("DataSignatory"),
        Description(".")]
        public virtual string CheckoutId { get { return m_checkoutId; } set { m_checkoutId = value; } }

        public virtual void InitializeData(ICommContext context)
        {
            
        }

        public virtual List<string> GetLocalPathNames(ICommContext context)
        {
            var retVal = new List<string>();
            foreach (var dataGroup in GetCommChildren<IDataSignatoryGroup>(false))
            {
            }

            return retVal;
        }

        public virtual void ApplyData(ICommContext context)
        {
            var target = FindObject<ICommBase>(DataHolderPath, context);
            foreach (var localPath in GetLocalPathNames(context))
            {
                target.SetPropertyOrAtomValue(localPath, GetPropertyOrAtomValue(localPath));
            }
        }
        public virtual void RefreshData(ICommContext context)
        {
            var target = FindObject<ICommBase>(DataHolderPath, context);
            foreach (var localPath in GetLocalPathNames(context))
            {
                SetPropertyOrAtomValue(localPath, target.GetPropertyOrAtomValue(localPath));
            }
        }
    }
}

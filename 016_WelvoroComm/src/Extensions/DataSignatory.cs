/*
 * Guards edits to data held elsewhere with a timed checkout. Checkout issues a new GUID id when no
 * checkout is active or the last one is older than the timeout, then copies values in from the
 * object at DataHolderPath. Commit copies them back only for the matching id within the timeout,
 * then clears the checkout. Values move one at a time for each name that GetLocalPathNames
 * returns.
 */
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

        protected System.DateTime m_signedOutTime;
        [Category("DataSignatory"),
        Description("When the data was last checked out.")]
        public virtual System.DateTime SignedOutTime { get { return m_signedOutTime; } set { m_signedOutTime = value; } }

        /// <summary>
        /// Checks the data out under a new id when it is not checked out, or when the last checkout
        /// is older than timeout seconds, and refreshes it from its holder.
        /// </summary>
        public virtual bool Checkout(out string newId, int timeout, ICommContext context)
        {
            // Example: with timeout 60 and a checkout taken at time t, a new Checkout fails before
            // t+60 s and succeeds from then on, replacing the old id.
            if (!string.IsNullOrEmpty(m_checkoutId) && System.DateTime.Now < m_signedOutTime.AddSeconds(timeout))
            {
                // newId is null on failure, so only the return value tells success.
                newId = null;
                return false;
            }
            // The id and time are set before RefreshData runs, so if the refresh throws, the
            // checkout stays taken.
            newId = System.Guid.NewGuid().ToString();
            m_checkoutId = newId;
            m_signedOutTime = System.DateTime.Now;
            RefreshData(context);
            return true;
        }

        /// <summary>
        /// Applies the data to its holder when newId is the current checkout and it is not older
        /// than timeout seconds, and ends the checkout.
        /// </summary>
        public virtual bool Commit(string newId, int timeout, ICommContext context)
        {
            // The timeout is counted from the checkout time, so a commit at exactly t+timeout is
            // refused. An older id fails even while a newer checkout is live.
            if (string.IsNullOrEmpty(newId) || newId != m_checkoutId || System.DateTime.Now >= m_signedOutTime.AddSeconds(timeout))
                return false;
            ApplyData(context);
            // Clearing the id lets the next Checkout succeed at once.
            m_checkoutId = null;
            return true;
        }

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
            // Values flow from this object to the holder; RefreshData runs the same loop in the
            // other direction.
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

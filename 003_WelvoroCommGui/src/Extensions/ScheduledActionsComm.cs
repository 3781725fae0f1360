using Welvoro.Comm.Base;
using System.ComponentModel;
using System.Threading;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Gui.Extensions
{
    public class ScheduledActionsComm : ThreadComm
    {
        #region Main run

        /// <summary>
        /// Posts progress through the AsyncOperation until the task is cancelled. Post delivers
        /// each event on the operation's captured context.
        /// </summary>
        protected override void doWork(IContainerComm data, AsyncOperation asyncOp)
        {
            string resultMessage = string.Empty;
            while (!isTaskCancelled(asyncOp.UserSuppliedState))
            {
                    ProgressChangedEventArgs e = null;
                    int percent= 0;
                    // Pass the progress to AsyncOperation object.
                    if (percent > 100000)
                    {
                        percent = 100000;
                    }
                    else if (percent < 0)
                    {
                        percent = 0;
                    }                    
                    // Multiplying before dividing keeps integer precision, e.g. 50 becomes 50 *
                    // 100000 / 100 = 50000.
                    e = new CalculationProgressChangedEventArgs(data, percent * 100000/100, resultMessage, GUID);
                    asyncOp.Post(this.onProgressChangedDelegate, e);
                //Give UI a chance to do work unless it has been cancelled
                Thread.Sleep(0);
            }

            //Or the task may have been completed and this is a cancel
            //Check one last time before concluding
            isTaskCancelled(asyncOp.UserSuppliedState);
        }


        #endregion
    }
}

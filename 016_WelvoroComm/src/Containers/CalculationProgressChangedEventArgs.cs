/*
 * Progress event data that carries an IContainerComm and an error string next to the percentage
 * and user token of ProgressChangedEventArgs.
 */
using Welvoro.Comm.Base;
using System.ComponentModel;
using System.Resources;


namespace Welvoro.Comm.Containers
{
    public class CalculationProgressChangedEventArgs : ProgressChangedEventArgs
    {
        private IContainerComm data;
        private string error;
        public IContainerComm Data
        {
            get { return data; }
        }

        /// <summary>
        /// Unlike Data, Error can be replaced after construction.
        /// </summary>
        public string Error
        {
            get { return error; }
            set { error = value; }
        }

        /// <summary>
        /// The percentage and the token are passed to the base class unchanged.
        /// </summary>
        public CalculationProgressChangedEventArgs(IContainerComm data, int progressPercentage, string errorStr, object userToken)
            : base(progressPercentage, userToken)
        {
            this.data = data;
            error = errorStr;
        }
    }
    //;// Ending class CalculationProgressChangedEventArgs
}

/*
 * Completion event data that carries an IContainerComm alongside the error, cancelled flag and
 * user state held by AsyncCompletedEventArgs.
 */
using Welvoro.Comm.Base;
using System;
using System.ComponentModel;
using System.Resources;

namespace Welvoro.Comm.Containers
{
    public class CalculationCompletedEventArgs : AsyncCompletedEventArgs
    {
        private IContainerComm data;
        public IContainerComm Data
        {
            get { return data; }
        }

        /// <summary>
        /// Data is read-only once constructed.
        /// </summary>
        public CalculationCompletedEventArgs(IContainerComm data, Exception e, bool canceled, object state)
            : base(e, canceled, state)
        {
            this.data = data;
        }
    }
    //;// Ending class CalculationCompletedEventArgs
}

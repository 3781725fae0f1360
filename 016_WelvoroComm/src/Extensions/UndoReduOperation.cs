/*
 * Carries an operation ID that each new instance sets to a fresh GUID string.
 */
using System;

namespace Welvoro.Comm.Extensions
{
    public class UndoReduOperation
    {
        public String OperationID;


        public UndoReduOperation()
        {
            OperationID = Guid.NewGuid().ToString();
        }

    }
}

/*
 * Application container created from a thread id passed to the base constructor; its close-out
 * defers entirely to ApplicationComm.
 */
using System.ComponentModel.Design.Serialization;
using System.Runtime.Serialization.Formatters;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Containers
{
    public class ThreadApplicationComm : ApplicationComm, IThreadApplicationComm
    {
        public ThreadApplicationComm(string threadId) : base(threadId)
        {


        }
        public override void CloseOut(ICommContext context)
        {
             
                base.CloseOut(context);

               
        }
    }
}

/*
 * Spec system that plays or cancels a workflow by id; IsDone takes only a context, with no id.
 */
using System;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;

namespace Welvoro.Comm.Extensions
{
    public interface IWorkflowSystem : ISpecSystem
    {
        void Play(String id, ICommContext context);

        void Cancel(String id, ICommContext context);

        bool IsDone(ICommContext context);
    }
}

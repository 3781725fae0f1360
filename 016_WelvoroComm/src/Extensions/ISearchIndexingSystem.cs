/*
 * Spec system that registers a guid object as searchable under a section key, within a context.
 */
using System;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Atoms;

namespace Welvoro.Comm.Extensions
{
    public interface ISearchIndexingSystem : ISpecSystem
    {
        void AddSearchableItem(String sectionKey, IGuidComm guid, ICommContext context);
    }
}

/*
 * A document that manages a data set through string paths for data, recorder, transformers and
 * defaults, a status, and get-only containers for validations, defaults, a data copy, transforms,
 * temporary items and a log. Typed calls get, set and check atoms by name, with a separate pair
 * for the temporary store, and lifecycle calls load, reset, apply, rename and clean that data in a
 * context.
 */
using System;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Commands;

namespace Welvoro.Comm.Extensions
{

    public interface IVirtualDataHandlerComm : IDocumentComm
    {
        String DataPath { get; set; }

        String RecorderPath { get; set; }

        String TransformersPath { get; set; }

        String DefaultsPath { get; set; }

        DataHandlerStatus Status { get; set; }

        IContainerComm Validations { get; }

        IContainerComm Defaults { get; }

        IContainerComm DataCopy { get; }

        IContainerComm Transforms { get; }

        ITemporaryContainer Temporary { get; }

        IContainerComm Log { get; }

        T GetDI<T>(String name, CommandEventArgs args) where T : IAtomComm;

        void SetDI<T>(String name, T value, CommandEventArgs args) where T : IAtomComm;

        /// <summary>
        /// Returns a pair instead of a bare bool: the first half is a bool, the second a String,
        /// both filled in by implementations.
        /// </summary>
        CBPair<bool, String> IsValid<T>(String name, T value, CommandEventArgs args) where T : IAtomComm;

        T GetTemp<T>(String name, CommandEventArgs args) where T : IAtomComm;

        void SetTemp<T>(String name, T value, CommandEventArgs args) where T : IAtomComm;

        IDocumentComm GetRecorder(ICommContext context);

        void Initialize(ICommContext context);

        void ReloadData(ICommContext context);

        void UpdateDefaults(ICommContext context);

        void ApplyData(ICommContext context);

        void LoadTransformers(ICommContext context);

        void CleanTemporary(ICommContext context);

        void ResetData(ICommContext context);

        void AddToTemp(ICommBase comm, bool remove, ICommContext context);

        bool RenameDataLocally(string names, ICommContext context);

        void ApplyReservedDataNames(ICommContext context);
    }
}

/*
 * Declares the root geometry document, combining IRootDocumentComm with IEngineHolder. It covers
 * the engine lifecycle: InitializeEngine, with or without a supplied IGraphicsEngineWithEvents,
 * and RemoveEngine. It also covers creation from legacy data, adding and removing IGeometryComm
 * objects, pending refreshes, and typed child queries under the root. AddGeometryObjectFromType
 * takes a string id and a position and returns the new object. RefreshGeometry exists with and
 * without a context, both returning bool.
 */
namespace Welvoro.Comm.Graphics.Interfaces
{
    using Welvoro.Comm.Base;
    using Welvoro.Comm.Containers;
    using Welvoro.Comm.Context;
    using Welvoro.Graphics.Interfaces;
    using System.Collections.Generic;

    public interface IGeometryDocument : IRootDocumentComm, IEngineHolder
    {
        bool IncludeHidden { get; set; }

        bool CreateFromLegacy(bool keepLegacy, ICommContext context);

        bool RefreshGeometry();

        void InitializeEngine(ICommContext context);

        void InitializeEngine(IGraphicsEngineWithEvents engine, ICommContext context);

        void RemoveEngine(ICommContext context);

        bool RefreshGeometry(ICommContext context);

        IGeometryComm GetGeometrictRoot(ICommContext context);

        void AddGeometryObject(IGeometryComm geom, bool addToRoot, bool autoFix, ICommContext context);

        void AddGeometryObject(IGeometryComm geom, bool addToRoot, bool autoFix, bool isCopy, ICommContext context);

        IGeometryComm AddGeometryObjectFromType(string id, CBTriplet<double, double, double> position, bool addToRoot, bool autoFix, ICommContext context);

        IGeometryComm GetGeometricRoot(ICommContext context);

        void RemoveObject(IGeometryComm geom, ICommContext context);

        void AddPendingRefresh(IGeometryComm geom, ICommContext context);

        List<T> GetGeometryChildrenUnderRoot<T>(ICommContext context) where T : IGeometryComm;

        List<T> GetActiveGeometryChildrenUnderRoot<T>(ICommContext context) where T : IGeometryComm;
    }
}

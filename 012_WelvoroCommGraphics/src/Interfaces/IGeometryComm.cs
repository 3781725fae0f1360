/*
 * Declares the contract for a geometry node. It joins the document, container, versioning and
 * enumeration roles of its bases with graphics state: transform, colors, size, snap settings and
 * visibility flags. Parent and child state is exposed as plain strings. The context-taking methods
 * return IGeometryComm objects instead, so calls such as GetGeometryParent or
 * GetGeometryChildren<T> need an ICommContext. Engine-facing members such as UpdateEngine,
 * UpdateGraphics, CreateObject and the CanCreate/CanDelete checks sit beside the IGraphicsEngine
 * exposed through GraphicsEngine. The file also declares the delegate used by the child-removal
 * event.
 */
namespace Welvoro.Comm.Graphics.Interfaces
{
    using Welvoro.Comm.Atoms;
    using Welvoro.Comm.AtomLists;
    using Welvoro.Comm.Base;
    using Welvoro.Comm.Containers;
    using Welvoro.Comm.Context;
    using Welvoro.Comm.Extensions;
    using Welvoro.Comm.Graphics.Geometry;
    using Welvoro.Comm.Graphics.Utility;
    using Welvoro.Comm.Gui.Interfaces;
    using Welvoro.Comm.Utils;
    using Welvoro.Graphics.Base;
    using Welvoro.Graphics.Interfaces;
    using System;
    using System.Collections.Generic;

    /// <summary>
    /// Because it inherits ICloneable and IEnumerable&lt;ICommBase&gt;, every implementation must
    /// also supply Clone and an enumerator over ICommBase items, on top of the geometry members
    /// below.
    /// </summary>
    public interface IGeometryComm : IDocumentComm, IGuidComm, IVersionedComm, IContainerComm, ICommBase, ICloneable, IEnumerable<ICommBase>, IFileConnect, ISideHierarchy, IDefaultId
    {
        /// <summary>
        /// These are plain strings. Object-typed access to parent and children goes through
        /// GetGeometryParent and the GetGeometryChildren methods, which need a context.
        /// </summary>
        string GeometryParent { get; set; }
        string ChildGeometries { get; set; }
        /// <summary>
        /// A separate Editing set of string properties. GetEditingGeometryChildren&lt;T&gt; is the
        /// typed query with the matching Editing name.
        /// </summary>
        string EditingGeometryParent { get; set; }
        string EditingChildGeometries { get; set; }
        string EditingGeometry { get; set; }

        /// <summary>
        /// Get-only: callers can change the list's contents but cannot replace the list itself.
        /// </summary>
        List<string> MethodsRunList { get; }
        ILegacyContainer Legacy { get; }
        TransformComm Transform { get; }
        ColorComm Color { get; }
        ColorComm LineColor { get; }
        GraphicsObjectType GraphicsType { get; }
        
        DoubleComm Highlight { get; }

        TripletComm SnapSegmentSize { get; }
        TripletComm SnapStartOffset { get; }
        bool UsePreferencesForSnap { get; set; }
        bool IsAutoSnap { get; set; }
        
        bool IsGeometryVisible { get; set; }
        bool IsGeometryActive { get; set; }
        bool CanBeSelectedInViewer { get; set; }
        bool IsGeometryCachingEnabled { get; set; }
        bool IsParentableNode { get; set; }
        bool IsParentableGeom { get; set; }
        bool doSnap { get; set; }

        /// <summary>
        /// The new modifier redeclares Size and LocalOffset as get-only TripletComm. For callers
        /// typed as IGeometryComm, this hides any same-named member of the base interfaces.
        /// </summary>
        new TripletComm Size { get; }
        new TripletComm LocalOffset { get; }
        
        /// <summary>
        /// Settable, unlike the get-only TripletComm positions, and typed as a CBTriplet of three
        /// doubles rather than TripletComm.
        /// </summary>
        CBTriplet<double, double, double> CurrentClickedPosition { get; set; }

        TripletComm OldTranslation { get; }
        TripletComm OldSize { get; }

        bool UseDirectEditDialog { get; set; }

        IGeometryDocument RootDocument { get; }
        IGraphicsEngine GraphicsEngine { get; }

        /// <summary>
        /// Handlers for these two events receive one AxisDirection and that axis's old double
        /// value, not a whole triplet.
        /// </summary>
        event TranslationChanged OnTranslationChange;
        event SizeChanged OnSizeChange;

        event AddGeometryChildHandler OnAddGeometryChild;
        /// <summary>
        /// RemoveGeometryChildHandler, declared at the end of this file, passes the removed child
        /// as IGeometryComm.
        /// </summary>
        event RemoveGeometryChildHandler OnRemoveGeometryChild;

        CBPair<bool, CBTuple<CBTriple<double>>> GetSnapPreferencesValues(ICommContext context);
        /// <summary>
        /// Returns a pair of bools rather than a single flag, so callers must pick the component
        /// they need.
        /// </summary>
        CBPair<bool, bool> GetIsSnapEnabled(ICommContext context);
        void RefreshSnapInformation(ICommContext context);

        IGeometryComm GetGeometryParent(ICommContext context);

        List<IGeometryComm> GetAllGeometryChildren(ICommContext context);

        /// <summary>
        /// Keyed by string. T only constrains which children are requested; the values stay typed
        /// as IGeometryComm, so callers must cast to reach T's members.
        /// </summary>
        Dictionary<string, IGeometryComm> GetGeometryChildrenNameMap<T>(ICommContext context) where T : IGeometryComm;

        List<string> GetGeometryChildrenNames<T>(ICommContext context) where T : IGeometryComm;

        /// <summary>
        /// Unlike the name map, this returns List&lt;T&gt;, so the caller receives children already
        /// typed as T.
        /// </summary>
        List<T> GetGeometryChildren<T>(ICommContext context) where T : IGeometryComm;

        List<T> GetEditingGeometryChildren<T>(ICommContext context) where T : IGeometryComm;

        /// <summary>
        /// Takes a guid string and no context, as does RemoveChildGeometry, unlike most members
        /// here.
        /// </summary>
        void AddChildGeometry(string guid);

        void RemoveChildGeometry(string guid);

        void SetTranslation(double x, double y, double z);

        int GetChildGeometryIndex(string childGUID, ICommContext context);

        int GetGeometryIndexInParent(ICommContext context);

        void RemoveFromGeometryParent(ICommContext context);

        void SetParentGeometryComm(IGeometryComm parent);

        List<LineSeg> GetLineSegments(ICommContext context);

        bool MoveOject(CBTriple<double> lowcorner, ICommContext context);

        void PerformSnap(ICommContext context);

        void InvalidateLocalGeometry(ICommContext context);

        void InvalidateLocalColoring(ICommContext context);

        void RefreshFromLegacy(ICommContext context);

        void RefreshObject(ICommContext context);

        void UpdateEngine(ICommContext context, bool recurse);

        void UpdateGraphics(ICommContext context);

        void CreateObject(GraphicsObject go);
        void CreateObject(GraphicsObject go, bool set_as_parent);

        CBTuple<DoubleTriple> GetBounds(ICommContext context);

        void Repair(Dictionary<string, object> data, ICommContext context);

        void Repair(ICommContext context);

        void RotateObject(CBTriple<double> rotVec, double degrees, ICommContext context);

        /// <summary>
        /// GetIntersections and IntersectsWith both take an untyped info dictionary. Its keys and
        /// value types are an agreement between caller and implementation that the compiler does
        /// not check.
        /// </summary>
        List<IGeometryComm> GetIntersections(Dictionary<string, object> info, ICommContext context);

        bool IntersectsWith(List<IGeometryComm> geoms, Dictionary<string, object> info, ICommContext context);

        CBTriple<double> GetVisualTranslationOffset(ICommContext context);

        CBTriple<double> GetUpperLeftSnapPos(CBTriple<double> pos, bool byWeight, ICommContext context);

        CBTriple<double> GetSnapPosition(CBTriple<double> pos, bool weight, ICommContext context);

        IGeometryDocument GetCurrentActiveGeometryDocument(ICommContext context);

        void ReparentObject(ICommContext context);

        void ReparentObject(IGeometryDocument rootDoc, ICommContext context);

        int GetTotalGeometryChildren(bool recurse, ICommContext context);

        /// <summary>
        /// numChildren is a long while GetTotalGeometryChildren returns int, so passing that count
        /// here widens implicitly with no loss.
        /// </summary>
        void InitializeReporting(long numChildren, ICommContext context);

        void EndReporting(ICommContext context);

        void IncrementReporter(ICommContext context);

        void ResetUnits(bool recurse, ICommContext context);

        void PopParent(ICommContext context);

        bool CanCreateEngineObject(ICommContext context);

        bool CanDeleteEngineObject(ICommContext context);

        /// <summary>
        /// Both overloads name the parameter contNames, but only this one takes strings. The next
        /// one takes IGeometryContainer objects, the type GetGeometryContainers returns.
        /// </summary>
        void RefreshGeometriesFromContainers(List<string> contNames, IGeometryComm parent, ICommContext context);

        void RefreshGeometriesFromContainers(List<IGeometryContainer> contNames, IGeometryComm parent, ICommContext context);

        void RefreshChildLocations(ICommContext context);

        void UpdateBounds(ICommContext context);

        /// <summary>
        /// insertMtd takes one of the nine ObjectInsertPlacementAdjustment values. position uses
        /// the same CBTriplet type as CurrentClickedPosition.
        /// </summary>
        void DoPlacementReadjustment(ObjectInsertPlacementAdjustment insertMtd, CBTriplet<double, double, double> position, bool ignoreY, ICommContext context);

        void InvalidateLocalChildGeometry(ICommContext context);

        List<IGeometryContainer> GetGeometryContainers(ICommContext context);
    }

    /// <summary>
    /// Handlers receive the child as IGeometryComm and return nothing.
    /// </summary>
    public delegate void RemoveGeometryChildHandler(IGeometryComm geom);
}

/*
 * Declares a container of geometry documents that also carries document, versioning and
 * enumeration roles, plus a GroupBy string. Its methods tie the contents to an IGeometryComm
 * parent: setting it, querying it and reattaching children to it. They also repair geometries
 * under a recurse flag.
 */
namespace Welvoro.Comm.Graphics.Interfaces
{
    using Welvoro.Comm.Base;
    using Welvoro.Comm.Containers;
    using Welvoro.Comm.Context;
    using Welvoro.Comm.Extensions;
    using System;
    using System.Collections.Generic;

    public interface IGeometryContainer : IContainerOfDocuments, IDocumentComm, IGuidComm, IVersionedComm, IContainerComm, ICommBase, ICloneable, IEnumerable<ICommBase>, IFileConnect
    {
        string GroupBy { get; set; }

        void SetParentGeometries(IGeometryComm parent, ICommContext context);

        void RepairGeometries(bool recurse, ICommContext context);

        void RefreshFromLegacy(ICommContext context);

        void InitializeNaming(ICommContext context);

        void ReattachChildrenToGeometryParent(ICommContext context);

        IGeometryComm GetParentGeometry(ICommContext context);
    }
}

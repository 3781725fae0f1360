/*
 * Wraps a root document so it can also own a graphics engine and the geometry objects under it. An
 * engine is either built and registered by InitializeEngine(context) or passed in by the caller.
 * InitializeDocument builds one only when none is set, before it initializes the base document and
 * each geometry container. Geometry objects queue themselves through AddPendingRefresh.
 * RefreshPending refreshes and then empties that queue, while RefreshGeometry empties it and
 * refreshes from the geometric root. The root-children queries walk every geometry child under the
 * root and filter by type; the active variant also filters by activity and visibility.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Graphics.Setup;
using Welvoro.Graphics.Interfaces;
using Welvoro.Graphics.Web;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Welvoro.Comm.Graphics.Geometry
{
    /// <summary>
    /// Utility class to provide comm interface to the root of a document, including geomtry and settings.
    /// </summary>
    public abstract class GeometryDocumentComm : RootDocumentComm, IGeometryDocument
    {
        private IGraphicsEngineWithEvents m_graphicsEngine;

        /// <summary>
        /// using direct reference instead of ctx as dd/ud cannot guarantee same root document to access pending refresh stack
        /// </summary>
        List<IGeometryComm> m_pendingRefresh;

        /// <summary>
        /// Read by getActiveRootChildren: when true, active objects are returned even if they are
        /// not visible.
        /// </summary>
        bool m_includeHidden;

        [StateProperty(FieldTypes.Boolean)]
        public bool IncludeHidden
        {
            get { return m_includeHidden; }
            set { m_includeHidden = value; }
        }

        public IGraphicsEngineWithEvents GraphicsEngine
        {
            get { return m_graphicsEngine; }
        }

        public GeometryDocumentComm() : base()
        {
            // The pending list exists from construction, so queueing never meets a null list.
            m_pendingRefresh = new List<IGeometryComm>();
        }


        [LaunchableMethod("Geometry Root")]
        public virtual void InitializeEngine(ICommContext context)
        {
            // A new web engine replaces any engine already held. The link is added to the
            // application's "GraphicsEngine" entry under this document's GUID before the engine is
            // initialized.
            m_graphicsEngine = new WebGraphicsEngine();
            // Registration is skipped when there is no current application or it has no
            // "GraphicsEngine" entry, but the engine is still created and initialized.
            if (null != context.CurrentApplication && context.CurrentApplication.Contains("GraphicsEngine"))
            {
                ((GraphicsComm)context.CurrentApplication["GraphicsEngine"]).Add(new GraphicsEngineLink(m_graphicsEngine, GUID));
            }
            m_graphicsEngine.Initialize();
        }

        public virtual void InitializeEngine(IGraphicsEngineWithEvents engine, ICommContext context)
        {
            // Lets a caller supply its own engine; unlike the one-argument overload, nothing is
            // registered with the application.
            m_graphicsEngine = engine;
            m_graphicsEngine.Initialize();
        }

        [LaunchableMethod("Geometry Root")]
        public override void InitializeDocument(ICommContext context)
        {
            // An engine supplied earlier is kept. One is built here only when none is set, and
            // this happens before the base document and the containers are initialized.
            if (null==m_graphicsEngine)
            {
                InitializeEngine(context);
            }
            base.InitializeDocument(context);
            foreach (IGeometryContainer container in this.GetCommChildren<IGeometryContainer>(true))
            {
                container.InitializeContainer(context);
            }
        }

        [LaunchableMethod("Geometry Root")]
        public virtual void RemoveEngine(ICommContext context)
        {
            if (null!=m_graphicsEngine)
            {
                m_graphicsEngine = null;
            }
        }

        public virtual void RemoveObject(IGeometryComm geom, ICommContext context)
        {
            // The object is first removed from its geometry parent's child list by GUID, then
            // detached from its comm parent. Last, its drawn object is deleted from the engine,
            // which needs GraphicsEngine to be set.
            IGeometryComm parent = geom.GetGeometryParent(context);
            if (null != parent)
            {
                parent.RemoveChildGeometry(geom.GUID);
            }
            geom.RemoveFromParent();

            GraphicsEngine.Delete(geom.GUID);
        }

        public virtual void AddPendingRefresh(IGeometryComm geom, ICommContext context)
        {
            // Contains prevents duplicates, so an object queued twice before RefreshPending is
            // refreshed only once.
            if (!m_pendingRefresh.Contains(geom)) m_pendingRefresh.Add(geom);
        }

        [LaunchableMethod("Geometry Root")]
        public virtual bool CreateFromLegacy(bool keepLegacy, ICommContext context)
        {
            return false;
        }

        public virtual bool RefreshGeometry()
        {
            // Uses the document's CurrentContext for callers that have no context.
            return RefreshGeometry(CurrentContext);
        }

        [LaunchableMethod("Geometry Root")]
        public virtual bool RefreshGeometry(ICommContext context)
        {
            // The queue is emptied before the root refresh, and it is also emptied when there is
            // no geometric root and false is returned.
            m_pendingRefresh.Clear();
            IGeometryComm geometricRoot = GetGeometricRoot(context);
            if (null != geometricRoot)
            {
                geometricRoot.RefreshObject(context);
                return true;
            }
            return false;
        }

        [LaunchableMethod("Geometry Root")]
        public override void RefreshPending(ICommContext context)
        {
            // Objects are refreshed in the order they were queued, and the list is cleared only
            // after the loop finishes.
            foreach (IGeometryComm igm in m_pendingRefresh)
            {
                igm.RefreshObject(context);
            }
            m_pendingRefresh.Clear();
        }

        public virtual void AddGeometryObject(IGeometryComm geom, bool addToRoot, bool autoFix, ICommContext context)
        {
            AddGeometryObject(geom, addToRoot, autoFix, false, context);
        }

        [LaunchableMethod("Geometry Root")]
        public virtual void AddGeometryObject(IGeometryComm geom, bool addToRoot, bool autoFix, bool isCopy, ICommContext context)
        {
            //just an interface definition
        }

        [LaunchableMethod("Geometry Root")]
        public virtual IGeometryComm AddGeometryObjectFromType(string id, CBTriplet<double, double, double> position, bool addToRoot, bool autoFix, ICommContext context)
        {
            //just an interface definition - non implemented
            return null;
        }

        [LaunchableMethod("Geometry Root")]
        public virtual IGeometryComm GetGeometricRoot(ICommContext context)
        {
            // Delegates to GetGeometrictRoot, which casts the base root to IGeometryComm.
            return GetGeometrictRoot(context);
        }

        [LaunchableMethod("Geometry Root")]
        public virtual void ReassignNewGeometryGuids(ICommContext context)
        {
        }


        protected override List<T> getRootChildren<T>(ICommContext context)
        {
            List<T> results = new List<T>();
            // Requires a geometric root. Each geometry child under it is kept when it is of type
            // T, so asking for IGeometryLineComm returns only the line objects.
            foreach (IGeometryComm geom in GetGeometricRoot(context).GetAllGeometryChildren(context))
            {
                if (geom is T) results.Add((T)geom);
            }
            return results;
        }

        protected override List<T> getActiveRootChildren<T>(ICommContext context)
        {
            List<T> results = new List<T>();
            foreach (IGeometryComm geom in GetGeometricRoot(context).GetAllGeometryChildren(context))
            {
                // An object must be active, and it is then kept if it is visible or if
                // IncludeHidden is true. For example, an active hidden object is returned only
                // when IncludeHidden is set, and an inactive visible one is never returned.
                if (geom is T && geom.IsGeometryActive)
                {
                    if (IncludeHidden || geom.IsGeometryVisible) results.Add((T)geom);
                    //hidden vs IsGeometryVisible(on some flag) are somewhat interrelated.
                }
            }
            return results;
        }

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
        {
            // The non-generic enumeration goes over m_dataList, not over the geometry children.
            return m_dataList.GetEnumerator();
        }

        public IGeometryComm GetGeometrictRoot(ICommContext context)
        {
            // This is an explicit cast, so a root that is not an IGeometryComm throws
            // InvalidCastException, while a null root is returned as null.
            return (IGeometryComm)GetRoot(context);
        }

        public List<T> GetGeometryChildrenUnderRoot<T>(ICommContext context) where T : IGeometryComm
        {
            return GetChildrenUnderRoot<T>(context);
        }

        public List<T> GetActiveGeometryChildrenUnderRoot<T>(ICommContext context) where T : IGeometryComm
        {
            return GetActiveChildrenUnderRoot<T>(context);
        }


    }
}

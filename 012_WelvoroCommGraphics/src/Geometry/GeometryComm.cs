using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using Welvoro.Comm.Base;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Atoms;
using Welvoro.Graphics.Base;
using Welvoro.Graphics.Interfaces;
using System.Globalization;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Extensions;
using Welvoro.Graphics;
using System.Drawing;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Utility;

namespace Welvoro.Comm.Graphics.Geometry
{
    /// <summary>
    /// Subclasses fill in the hooks that are empty or throw here: updateEngine builds the engine
    /// objects, and repair, rotateObject, getRange, getIntersections and getChildrenBoundingBox
    /// supply the rest. Every atom read below through this[...] (Size, Transform, Color, Highlight,
    /// the snap triplets and the rest) is added in the constructor, so those getters cast entries
    /// that exist from construction on.
    /// </summary>
    public abstract class GeometryComm : DocumentComm, IGeometryComm
    {
        static List<GeometryComm> m_attachedObjectsList;
        #region members
        /// <summary>
        /// For debugging.
        /// </summary>
        [Category("Geometry")]
        [Description("For debugging.")]
        public virtual List<String> MethodsRunList { get { return m_methodsRun; } }
       
        /// <summary>
        /// Added in the constructor with a starting value of 0 and a range fixed at -1 to 1.
        /// </summary>
        [Category("Geometry")]
        [Description(".")]
        public virtual DoubleComm Highlight { get { return (DoubleComm)this["Highlight"]; } }
        /// <summary>
        /// Per-axis snap step used by GetUpperLeftSnapPos unless preferences replace it; a step of
        /// 0 on an axis turns snapping off on that axis.
        /// </summary>
        [Category("Geometry")]
        [Description(".")]
        public virtual TripletComm SnapSegmentSize { get { return (TripletComm)this["SnapSegmentSize"]; } }
        /// <summary>
        /// Grid origin for snapping; when AddParentToSnapOffset is true the parent's own value is
        /// added to it.
        /// </summary>
        [Category("Geometry")]
        [Description(".")]
        public virtual TripletComm SnapStartOffset { get { return (TripletComm)this["SnapStartOffset"]; } }
        /// <summary>
        /// Backed by the list m_geometryContainers: the getter joins it with commas and the setter
        /// splits a comma string back into it, so "a,b" becomes two entries.
        /// </summary>
        [Category("Geometry")]
        [Description("If true, this is an archival item.")]
        [StateProperty(FieldTypes.Text)]
        public virtual string GeometryFolders { get { return StringUtilities.JoinByComma(m_geometryContainers); } set { m_geometryContainers = StringUtilities.SplitByComma(value); } }
        protected Welvoro.Graphics.Base.Color m_baseColor;
        protected Welvoro.Graphics.Base.Color m_lineColor;
        [Category("Geometry")]
        [Description("If true, this object can be selected in viewer.")]
        [StateProperty(FieldTypes.Boolean)]
        public virtual bool CanBeSelectedInViewer { get { return m_canBeSelectedInViewer; }
            set { m_canBeSelectedInViewer = value; }
        }
        /// <summary>
        /// Together with UsePreferencesForSnap this gates snapping: GetUpperLeftSnapPos,
        /// PerformSnap and GetIsSnapEnabled do nothing useful when both are false. Starts true.
        /// </summary>
        [Category("Geometry")]
        [Description("If true, automatic snap is enabled.")]
        [StateProperty(FieldTypes.Boolean)]
        public virtual bool IsAutoSnap
        {
            get
            {
                return m_isAutoSnap;
            }
            set
            {
                m_isAutoSnap = value;
            }
        }

        /// <summary>
        /// When true, the "Graphics/Snap" preferences decide whether snapping runs and their
        /// precision values replace SnapSegmentSize; SnapStartOffset is still read from this
        /// object. Starts true.
        /// </summary>
        [Category("Geometry")]
        [Description("If true, automatic snap is enabled.")]
        [StateProperty(FieldTypes.Boolean)]
        public virtual bool UsePreferencesForSnap
        {
            get
            {
                return m_usePreferencesForSnap;
            }
            set
            {
                m_usePreferencesForSnap = value;
            }
        }
        /// <summary>
        /// If true, add parent snap offset to this.
        /// </summary>
        [Category("Geometry")]
        [Description("If true, add parent snap offset to this.")]
        [StateProperty(FieldTypes.Boolean)]
        public virtual bool AddParentToSnapOffset
        {
            // When true, GetUpperLeftSnapPos adds the geometry parent's SnapStartOffset to this
            // object's own, so the grid origin follows the parent. Starts true.
            get { return m_addParentToSnapOffset; }
            set { m_addParentToSnapOffset = value; }
        }

        /// <summary>
        /// If true, objects will not be clipped and repositioned
        /// </summary>
        [Category("Geometry")]
        [Description("If true, objects will not be clipped or repositioned.")]
        [StateProperty(FieldTypes.Boolean)]
        public virtual bool AllowObjectOutOfBounds
        {
            // When true, both ClipObject overloads return without touching size or position.
            get { return m_allowObjectOutOfBounds; }
            set { m_allowObjectOutOfBounds = value; }
        }

        /// <summary>
        /// With caching off, CanCreateEngineObject is true whenever the object is not being edited,
        /// so every UpdateEngine rebuilds the engine object; with it on, a rebuild waits for an
        /// invalidation flag or a flagged engine object.
        /// </summary>
        [Category("Geometry")]
        [Description("If true, caching is enabled.")]
        [StateProperty(FieldTypes.Boolean)]
        public virtual bool IsGeometryCachingEnabled { get { return m_isGeometryCachingEnabled; } set { m_isGeometryCachingEnabled = value; } }
        /// <summary>
        /// A parentable node is pushed as the engine's current parent while its children are
        /// updated and popped afterwards in UpdateEngine; CreateObject(go) also passes this flag as
        /// set_as_parent.
        /// </summary>
        [Category("Geometry")]
        [Description("If true, this node is parentable.")]
        [StateProperty(FieldTypes.Boolean)]
        public virtual bool IsParentableNode { get { return m_isParentableNode; } set { m_isParentableNode = value; } }
        public virtual bool doSnap { get { return m_doSnap; } set { m_doSnap = value; } }
        public virtual bool IsParentableGeom { get { return m_isParentableGeom; } set { m_isParentableGeom = value; } }
        public List<GeometryComm> AttachedLinesGUID { get; set; }

        [Category("Geometry")]
        [Description(".")]               
        public List<GeometryComm> AttachedObjectGUID { get; set; }


        public List<GeometryComm> AttachedObjectsListForEP { get; set; }


        /// <summary>
        /// Backed by the "Connected Objects List" atom added in the constructor; the setter
        /// replaces that entry in the data map.
        /// </summary>
        public StringListComm AttachedObjectsList { get { return (StringListComm)this["Connected Objects List"]; } set { this["Connected Objects List"] = value; } }
        /// <summary>
        /// If true, engine updates are on hold, and flagged for update.
        /// </summary>
        [Category("Geometry")]
        [Description("If true, engine updates are on hold, and flagged for update.")]
        [StateProperty(FieldTypes.Boolean)]
        public virtual bool IsSuspendingEngineUpdates { get { return m_isSuspendingEngineUpdates; } set { m_isSuspendingEngineUpdates = value; } }
        /// <summary>
        /// If true, engine has pending updates.
        /// </summary>
        [Category("Geometry")]
        [Description("If true, engine has pending updates.")]
        [StateProperty(FieldTypes.Boolean)]
        public virtual bool IsEngineUpdatePending { get { return m_isEngineUpdatePending; } set { m_isEngineUpdatePending = value; } }
        /// <summary>
        /// Checks the data map first, so an object without a "Legacy" entry yields null instead of
        /// going through the indexer.
        /// </summary>
        [Browsable(false)]
        public virtual ILegacyContainer Legacy
        {
            get
            {
                if (m_dataMap.ContainsKey("Legacy"))
                    return (ILegacyContainer)this["Legacy"];
                return null;
            }
        }

        [Category("Geometry")]
        [Description(".")]               
        public virtual TransformComm Transform { get { return (TransformComm)this["Transform"]; } }
        [Category("Geometry")]
        [Description(".")]               
        public virtual ColorComm Color { get { return (ColorComm)this["Color"]; } }
        [Category("Geometry")]
        [Description(".")]               
        public ColorComm TemporaryColor { get { return (ColorComm)this["TemporaryColor"]; } }
        [Category("Geometry")]
        [Description(".")]               
        public virtual ColorComm LineColor { get { return (ColorComm)this["LineColor"]; } }
        [Category("Geometry")]
        [Description(".")]               
        public virtual TripletComm Size { get { return (TripletComm)this["Size"]; } }
        [Category("Geometry")]
        [Description(".")]               
        public virtual TripletComm LocalOffset { get { return (TripletComm)this["LocalOffset"]; } }
        /// <summary>
        /// Snapshot written by UpdateFromEditor and DoPlacementAdjustmentManual just before
        /// positions change; within this class it is only written.
        /// </summary>
        [Category("Geometry")]
        [Description(".")]               
        public TripletComm OldTranslation { get { return m_oldTranslation; } }
        [Category("Geometry")]
        [Description(".")]               
        public TripletComm OldSize { get { return m_oldSize; } }
        [Category("Geometry")]
        [Description(".")]     

        public bool UseDirectEditDialog { get { return m_useDirectEditDialog; } set { m_useDirectEditDialog = value; } }
        [Category("Geometry")]
        [Description(".")]
        public CBTriplet<double, double, double> CurrentClickedPosition { get; set; }
        /// <summary>
        /// Cached by RootDocument and overwritten by GetCurrentActiveGeometryDocument.
        /// </summary>
        protected IGeometryDocument m_rootDocument;
        [Browsable(false)]
        public new virtual IGeometryDocument RootDocument
        {
            get
            {
                // Resolved once: the nearest comm ancestor that is a geometry document, else the
                // context's current root document. Once non-null it is never looked up again, and
                // the engine is cached alongside it when the document has one.
                if (m_rootDocument == null)
                {
                    m_rootDocument = GetCommParent<IGeometryDocument>();
                    if (m_rootDocument == null)
                    {
                        // This explicit cast throws InvalidCastException when the context's root
                        // document exists but is not an IGeometryDocument.
                        m_rootDocument = (IGeometryDocument)CurrentContext.CurrentRootDocument;
                    }

                    if (m_rootDocument != null && m_rootDocument.GraphicsEngine != null)
                    {
                        m_engine = m_rootDocument.GraphicsEngine;
                    }


                }
                return m_rootDocument;
            }
        }
        [Browsable(false)]
        public virtual IGraphicsEngine GraphicsEngine { get 
        {
                // Any exception while resolving the document or its engine yields null, so callers
                // must check the engine for null; a previously cached engine is returned without a
                // lookup.
                try
                {
                    if (m_engine == null && RootDocument != null)
                    {
                        m_engine = RootDocument.GraphicsEngine;
                    }
                }
                catch(Exception)
                {
                    return null;
                }
                return m_engine; 
        } }
        [Category("Geometry")]
        [Description(".")]
        public virtual GraphicsObject GraphicsObject { get { return m_graphicsRootObject;} }
        IGraphicsEngine m_engine;
        /// <summary>
        /// The default id for the object
        /// </summary>
        [Category("Geometry")]
        [Description("The default id for the object.")]
        [StateProperty(FieldTypes.Text)]
        public virtual string DefaultId { get 
        {
                // An empty stored id is not filled in, so GetDefaultId is recomputed on every read
                // until a value is set.
                if (string.IsNullOrEmpty(m_defaultId))
                    return GetDefaultId(CurrentContext);
                return m_defaultId;
            } set { m_defaultId = value; } }
        /// <summary>
        /// The tests for default id properties
        /// </summary>
        [Category("Geometry")]
        [Description("The tests for default properties for the object.")]
        [StateProperty(FieldTypes.Text)]
        public virtual string DefaultPropertyTests { get 
        {
                return m_defaultPropertyTests;
            } set { m_defaultPropertyTests = value; } }
        /// <summary>
        /// The default properties stored for id
        /// </summary>
        [Category("Geometry")]
        [Description("The default properties stored for the object.")]
        [StateProperty(FieldTypes.Text)]
        public virtual string DefaultPropertyNames { get 
        {
                return m_defaultPropertyNames;
            } set { m_defaultPropertyNames = value; } }
        /// <summary>
        /// GUID of the parent in the geometry hierarchy, kept apart from the comm container parent;
        /// empty means no geometry parent. It is excluded from merging and from database fields.
        /// </summary>
        [Category("Geometry")]
        [Description(".")]
        [SideParent("Geometry Hierarchy")]
        [StateProperty(FieldTypes.GUID)]
        public virtual string GeometryParent { get { return m_geomParent; } set { m_geomParent = value; } }
        /// <summary>
        /// It's current parent, while it is being edited.
        /// </summary>
        [Category("Geometry")]
        [Description(".")]
        [StateProperty(FieldTypes.GUID)]
        public virtual string EditingGeometryParent { get { return m_editingGeomParent; } set { m_editingGeomParent = value; } }
        [Category("Geometry")]
        [Description(".")]
        [StateProperty(FieldTypes.GUID)]
        public virtual string EditingGeometry { get { return m_editingGeometry; } set { m_editingGeometry = value; } }

        /// <summary>
        /// Comma-joined GUIDs of the geometry children, in list order; that order is what
        /// GetChildGeometryIndex reports.
        /// </summary>
        [Category("Geometry")]
        [Description(".")]
        [SideChildren("Geometry Hierarchy")]
        [StateProperty(FieldTypes.Text)]
        public virtual string ChildGeometries
        {
            get
            {
                return StringUtilities.JoinByComma(m_childGeometries);
            }
            set
            {
                // A null value clears the list without raising the invalidation flag; any other
                // value goes on to raise m_invalidateAllLocalGraphicsObjects.
                if(value==null)
                {
                    m_childGeometries.Clear();
                    return;
                }
                List<string> old = new List<string>(m_childGeometries);
                // While the current list holds this object's own GUID, the new value is not
                // applied.
                if (!m_childGeometries.Contains(GUID))
                    m_childGeometries = StringUtilities.SplitByComma(value);
                if ((object)old != (object)m_childGeometries)
                    m_invalidateAllLocalGraphicsObjects = true;
            }
        }
        /// <summary>
        /// It's current children, while it is being edited.
        /// </summary>
        [Category("Geometry")]
        [Description(".")]
        [StateProperty(FieldTypes.Text)]
        public virtual string EditingChildGeometries
        {
            get
            {
                // The list is created on first read so the join always has a list to work on.
                if(m_editingChildGeometries==null)
                {
                    m_editingChildGeometries = new List<string>();
                }
                return StringUtilities.JoinByComma(m_editingChildGeometries);
            }
            set
            {
                if (value == null)
                {
                    m_editingChildGeometries.Clear();
                    return;
                }
 
                m_editingChildGeometries = StringUtilities.SplitByComma(value);
            }
        }
        [StateProperty(FieldTypes.Boolean)]
        [Category("Geometry")]
        [Description("If true, show object in viewer.")]
        public virtual bool IsGeometryVisible
        {
            get
            {
                return m_isGeometryVisible;
            }
            set
            {
                // The change notice goes out on every set, even when the value is unchanged;
                // listeners such as GeometryComm_PropertyChange receive both the old and new
                // values.
                bool old = m_isGeometryVisible;
                m_isGeometryVisible = value;
                invokePropertyChange("IsGeometryVisible", old, m_isGeometryVisible);
            }
        }
        /// <summary>
        /// Like isActive. Will the object act as active in the context of the engine.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        [Category("Geometry")]
        [Description("If false, object is ignored by application.")]
        public virtual bool IsGeometryActive
        {
            get
            {
                return m_isGeometryActive;
            }
            set
            {
                bool old = m_isGeometryActive;
                m_isGeometryActive = value;
                invokePropertyChange("IsGeometryActive", old, m_isGeometryActive);
            }
        }
        public virtual GraphicsObjectType GraphicsType { get { return m_graphicsType; } }
        #endregion
        public override string State
        {
            get
            {
                return base.State;
            }
            set
            {
                // The child list and parent GUID are captured before base.State replaces them, so
                // updateGeometryFollowingState works from what the object was linked to before the
                // new state was loaded.
                List<string> old = StringUtilities.SplitByComma(this.ChildGeometries);
                string oldparent = GeometryParent;
                base.State = value;
                updateGeometryFollowingState(old, oldparent, CurrentContext);

            }
        }
        #region fields
        protected List<String> m_methodsRun;
        protected bool m_isSuspendingEngineUpdates;
        protected bool m_isEngineUpdatePending;
        protected string m_geomParent;
        protected List<string> m_childGeometries;
        protected List<string> m_geometryContainers;
        protected string m_editingGeomParent;
        protected string m_editingGeometry;
        protected List<string> m_editingChildGeometries;
        /// <summary>
        /// Plain TripletComm instances, not atoms in the data map, so indexer lookups and data-list
        /// enumeration do not see them.
        /// </summary>
        private TripletComm m_oldTranslation = new TripletComm();
        private TripletComm m_oldSize = new TripletComm();
        protected bool m_allowObjectOutOfBounds;
        protected bool m_addParentToSnapOffset=true;
        protected bool m_usePreferencesForSnap=true;
        protected bool m_isAutoSnap = true;
        protected bool m_isGeometryVisible;
        protected bool m_isGeometryActive;
        protected string m_defaultId;
        protected string m_defaultPropertyNames;
        protected string m_defaultPropertyTests;
        protected bool m_canBeSelectedInViewer=true;
        private bool m_useDirectEditDialog;
        /// <summary>
        /// Named engine objects built for this geometry; UpdateEngine clears it before each
        /// rebuild.
        /// </summary>
        protected Dictionary<string,GraphicsObject> m_graphObjectsByName;
        /// <summary>
        /// Per engine object invalidation marks; hasInvalidations looks for any true value, and
        /// UpdateEngine and PostDuplicate clear it.
        /// </summary>
        protected Dictionary<GraphicsObject,bool> m_graphObjectsInvalidated;
        protected Dictionary<GraphicsObject, bool> m_graphObjectsColorInvalidated;
        /// <summary>
        /// Raised by translation, size, comm child and listed property changes; it forces
        /// CanCreateEngineObject to true and is cleared at the end of UpdateEngine.
        /// </summary>
        protected bool m_invalidateAllLocalGraphicsObjects;
        protected bool m_invalidateAllLocalColoringGraphicsObjects;
        protected List<string> m_invalidatePropertyList;
        protected List<string> m_invalidateColorPropertyList;
        protected bool m_isGeometryCachingEnabled;
        protected bool m_isParentableNode;
        protected bool m_doSnap;
        protected bool m_isParentableGeom;
        GraphicsObject m_graphicsRootObject;
        protected GraphicsObjectType m_graphicsType;
        protected int m_highlight;
        /// <summary>
        /// Written only by a recursive GetTotalGeometryChildren call.
        /// </summary>
        protected int m_cachedTotalChildren;
        /// <summary>
        /// True only while GetTotalGeometryChildren runs.
        /// </summary>
        protected bool m_gettingTotalChildren;
        /// <summary>
        /// Set by InitializeReporting; IncrementReporter and EndReporting do nothing while it is
        /// false.
        /// </summary>
        protected bool m_isReporting;
        #endregion
        #region Events and static methods
        public event TranslationChanged OnTranslationChange;
        public event SizeChanged OnSizeChange;
        public event AddGeometryChildHandler OnAddGeometryChild;
        public event RemoveGeometryChildHandler OnRemoveGeometryChild;
        /// <summary>
        /// An empty list returns a freshly constructed tuple; otherwise the first geometry's bounds
        /// are grown by union with each next one, each measured in its own context.
        /// </summary>
        public static CBTuple<DoubleTriple> GetBoundingBox(List<IGeometryComm> geoms)
        {
            CBTuple<DoubleTriple> bounds = new CBTuple<DoubleTriple>();
            for (int i = 0; i < geoms.Count; i++)
            {
                if (i == 0)
                    bounds = geoms[0].GetBounds(geoms[0].CurrentContext);
                else
                {
                    bounds = NumericUtilities.GetUnionBoundingBox(bounds, geoms[i].GetBounds(geoms[i].CurrentContext));
                }
                    
            }
            return bounds;
        }
        /// <summary>
        /// Only centerSize.First is read. Each offset is the geometry's translation minus that
        /// point: translation X 5 and First.X 3 give LocalOffset.X 2.
        /// </summary>
        public static void CalculateOffsets(List<IGeometryComm> geoms, CBTuple<DoubleTriple> centerSize)
        {
            foreach(IGeometryComm g in geoms)
            {

                g.LocalOffset.X.Value = g.Transform.Translation.X.Value - centerSize.First.X;
                g.LocalOffset.Y.Value = g.Transform.Translation.Y.Value - centerSize.First.Y;
                g.LocalOffset.Z.Value = g.Transform.Translation.Z.Value - centerSize.First.Z;

            }
        }
        #endregion
        /// <summary>
        /// The virtual getClassDefault... calls below run a subclass override before that
        /// subclass's own constructor body, so such an override must not rely on fields the body
        /// sets.
        /// </summary>
        public GeometryComm()
        {
            #region Common Atoms
            m_invalidateColorPropertyList = new List<string>();
            m_invalidatePropertyList = new List<string>();
            m_graphObjectsByName = new Dictionary<string, GraphicsObject>();
            m_graphObjectsInvalidated = new Dictionary<GraphicsObject, bool>();
            m_graphObjectsColorInvalidated = new Dictionary<GraphicsObject, bool>();
            // Starts true so the first UpdateEngine always builds the engine objects.
            m_invalidateAllLocalGraphicsObjects = true;
            m_invalidateAllLocalColoringGraphicsObjects=false;
            m_geometryContainers = new List<string>();
            m_methodsRun = new List<string>();
            m_childGeometries = new List<string>();
            m_graphicsType = GraphicsObjectType.None;
            m_attachedObjectsList = new List<GeometryComm>();
            // Size's axis handlers are attached right after the atom is added; each axis change is
            // relayed to OnSizeChange with its axis and old value.
            Add("Size", new TripletComm());
            Size.Quantity = "Length";
            Size.X.OnAtomValueChanged += SX_OnAtomValueChanged;
            Size.Y.OnAtomValueChanged += SY_OnAtomValueChanged;
            Size.Z.OnAtomValueChanged += SZ_OnAtomValueChanged;

            // Default transform: axis (0, 1, 0) and unit scale. Only the translation axes get
            // change handlers, so axis and scale edits raise no OnTranslationChange.
            Add("Transform", new TransformComm());
            Transform.Translation.Quantity = "Length";
            Transform.Axis.X.Value = 0;
            Transform.Axis.Y.Value = 1;
            Transform.Axis.Z.Value = 0;
            Transform.Scale.X.Value = 1;
            Transform.Scale.Y.Value = 1;
            Transform.Scale.Z.Value = 1;

            Transform.Translation.X.OnAtomValueChanged += TTX_OnAtomValueChanged;

            Transform.Translation.Y.OnAtomValueChanged += TTY_OnAtomValueChanged;

            Transform.Translation.Z.OnAtomValueChanged += TTZ_OnAtomValueChanged;

            Add("LocalOffset", new TripletComm());
            
            Add("Color", new ColorComm());
            Add("TemporaryColor", new ColorComm());
            Add("LineColor", new ColorComm());
            Add("Highlight", new DoubleComm(0));
            Highlight.RangeMax = 1;
            Highlight.RangeMin = -1;
            Highlight.RangeMaxIsFixed = true;
            Highlight.RangeMinIsFixed = true;
            // Snap steps and offsets start at 0 on each axis, which GetUpperLeftSnapPos treats as
            // no snapping on that axis.
            Add("SnapSegmentSize", new TripletComm(new CBTriple<double>(0.0,0.0,0.0)));
            SnapSegmentSize.Quantity = "Length";
            Add("SnapStartOffset", new TripletComm(new CBTriple<double>(0.0,0.0,0.0)));
            SnapStartOffset.Quantity = "Length";
            Add("Comments", new StringComm());
            m_isGeometryVisible = true;
            m_isGeometryActive=true;
            m_isArchivalItem = false;
            // Both defaults lists are stored as comma-joined strings; the base test list is empty,
            // so GetDefaultId starts with an empty property map.
            m_defaultPropertyTests = StringUtilities.JoinByComma( getClassDefaultTestPropertyNames());
            m_defaultPropertyNames = StringUtilities.JoinByComma(getClassDefaultPropertyNames());
            // GUID is added to the cache fields at most once, even if a base constructor already
            // listed it.
            if (!m_cacheFields.Contains("GUID"))
                m_cacheFields.Add("GUID");
            #endregion
            #region Events
            // Translation and size changes, comm child adds and removes, and listed property
            // changes all end in raising m_invalidateAllLocalGraphicsObjects.
            OnSizeChange += GeometryComm_OnSizeChange;
            OnTranslationChange += GeometryComm_OnTranslationChange;
            AddChild += new AddChildHandler(GeometryComm_AddChild);
            PropertyChange += new PropertyChangeHandler(GeometryComm_PropertyChange);
            RemoveChild += new RemoveChildHandler(GeometryComm_RemoveChild);
            #endregion
            Add("Connected Lines Guid", new StringListComm());
            Add("Connected Objects List", new StringListComm());
            
        }

        private void GeometryComm_OnTranslationChange(AxisDirection axis, double oldValue)
        {
            m_invalidateAllLocalGraphicsObjects = true;
        }

        private void GeometryComm_OnSizeChange(AxisDirection axis, double oldValue)
        {
            m_invalidateAllLocalGraphicsObjects = true;
        }
       

        /// <summary>
        /// Each translation atom relays its change with its own axis; the null check only matters
        /// if every handler is removed, since the constructor subscribes one.
        /// </summary>
        private void TTX_OnAtomValueChanged(double oldValue)
        {
            if (OnTranslationChange != null)
                OnTranslationChange(AxisDirection.X,oldValue);
        }
        private void TTY_OnAtomValueChanged(double oldValue)
        {
            if (OnTranslationChange != null)
                OnTranslationChange(AxisDirection.Y, oldValue);
        }
        private void TTZ_OnAtomValueChanged(double oldValue)
        {
            if (OnTranslationChange != null)
                OnTranslationChange(AxisDirection.Z, oldValue);
        }
        private void SX_OnAtomValueChanged(double oldValue)
        {
            if (OnSizeChange != null)
                OnSizeChange(AxisDirection.X,oldValue);
        }
        private void SY_OnAtomValueChanged(double oldValue)
        {
            if (OnSizeChange != null)
                OnSizeChange(AxisDirection.Y, oldValue);
        }
        private void SZ_OnAtomValueChanged(double oldValue)
        {
            if (OnSizeChange != null)
                OnSizeChange(AxisDirection.Z, oldValue);
        }
        void GeometryComm_AddChild(ICommBase child)
        {
            m_invalidateAllLocalGraphicsObjects = true;
        }
        void GeometryComm_RemoveChild(ICommBase child)
        {
            m_invalidateAllLocalGraphicsObjects = true;
        }

        /// <summary>
        /// Only names in m_invalidatePropertyList trigger a rebuild; the constructor leaves that
        /// list empty, so subclasses must add names for this handler to have any effect.
        /// </summary>
        void GeometryComm_PropertyChange(ICommBase comm, string name, object oldValue, object newValue)
        {
            if (!m_invalidateAllLocalGraphicsObjects && m_invalidatePropertyList.Contains(name))
            {
                m_invalidateAllLocalGraphicsObjects = true;
            }
        }
        [LaunchableMethod("Geometry")]
        public List<double> GetSize()
        {
            return Size.PreferredValue;
        }
        [LaunchableMethod("Geometry")]
        public override void DetachObject(bool recurse, ICommContext context)
        {
            // With recurse, every resolvable child detaches depth first before this object, so
            // each child leaves its parent's list and the engine before that parent does.
            if (recurse)
            {
                foreach (IGeometryComm child in GetAllGeometryChildren(context))
                {
                    if (child != null)
                        child.DetachObject(true, context);
                }
            }
            detachObject(context);
        }
        [LaunchableMethod("Geometry")]
        protected override void detachObject(ICommContext context)
        {
            
            // Leaves the geometry parent first, then deletes the engine object keyed by this GUID;
            // without an engine only the hierarchy link is removed.
            RemoveFromGeometryParent(context);
            if (GraphicsEngine != null)
                GraphicsEngine.Delete(GUID);
        }
        [LaunchableMethod("Geometry")]
        [SideChildren("Geometry Hierarchy")]
        public virtual void AddChildGeometry(string guid)
        {
            // Self and empty GUIDs are ignored and leave the invalidation flag as it was.
            if(guid == GUID || string.IsNullOrEmpty(guid))
            {
                return;
            }

            IGeometryComm geom = GuidComm.GetGuid<IGeometryComm>(guid, CurrentContext);
            if (geom != null)
            {
                // A GUID already listed is not added twice, and OnAddGeometryChild fires only on
                // the first add; the child's parent is set either way.
                bool add = m_childGeometries.Contains(guid);
                if (!add)
                    m_childGeometries.Add(guid);
                geom.GeometryParent = GUID;
                if (OnAddGeometryChild != null && !add)
                    OnAddGeometryChild(geom);
            }
            else
                if (m_childGeometries.Contains(guid))
                    m_childGeometries.Remove(guid);
            // Reached on both paths, so a GUID that no longer resolves is dropped from the list
            // and still forces a rebuild.
            m_invalidateAllLocalGraphicsObjects = true;
        }
        [LaunchableMethod("Geometry")]
        public virtual void RemoveChildGeometry(string guid)
        {
            IGeometryComm geom = GuidComm.GetGuid<IGeometryComm>(guid, CurrentContext);
            // The child's parent is cleared only when it points here, and the event fires only
            // when the GUID was listed; the GUID is removed from the list in every case, even when
            // the child cannot be found.
            if (geom!=null && geom.GeometryParent==GUID)
            {
                geom.GeometryParent = string.Empty;
                if (OnRemoveGeometryChild != null&&m_childGeometries.Contains(guid))
                    OnRemoveGeometryChild(geom);
            }
            m_childGeometries.Remove(guid);
            m_invalidateAllLocalGraphicsObjects = true;
        }
        [LaunchableMethod("Geometry")]
        public virtual void SetTranslation(double x, double y, double z)
        {
            // Each axis assignment goes through its atom, whose change handler relays to
            // OnTranslationChange with that axis.
            Transform.Translation.X.Value = x;
            Transform.Translation.Y.Value = y;
            Transform.Translation.Z.Value = z;
        }
        /// <summary>
        /// Gets a set of linesegments inside this item to evaluate for connections
        /// </summary>
        /// <returns></returns>
        [LaunchableMethod("Geometry")]
        public virtual List<LineSeg> GetLineSegments(ICommContext context)
        {
            return new List<LineSeg>();
        }
        #region Overrides
        /// <summary>
        /// The property names here should be merely the minimum set. Subclasses should add to it. And these properties should not be tests.
        /// </summary>
        /// <returns></returns>
        protected virtual List<string> getClassDefaultPropertyNames()
        {
            return new List<string>(new string[] {"Name", "Description", "GUID","RefrenceId","IsArchivalItem","IsGeometryActive",
            "IsGeometryVisible","Transform.Translation.X","Transform.Translation.Y","Transform.Translation.Z","Size.X","Size.Y","Size.Z",
            "Color.A","Color.R","Color.G","Color.B"});
        }
        /// <summary>
        /// The property names here should be merely the basic set. Subclasses should ADD and OVERRIDE to it. 
        /// These should be the names of properties whose values we expect to discriminate when a properties dialog is executed 
        /// where new items are created.
        /// </summary>
        /// <returns></returns>
        protected virtual List<string> getClassDefaultTestPropertyNames()
        {
            return new List<string>(new string[0]);
        }
        [LaunchableMethod("Geometry")]
        public virtual List<IGeometryComm> GetAllGeometryChildren(ICommContext context)
        {
            // Resolves each listed GUID through GuidComm in the given context and skips those that
            // do not resolve, so the result can be shorter than ChildGeometries but keeps its
            // order.
            List<IGeometryComm> children = new List<IGeometryComm>();
            foreach (string child in m_childGeometries)
            {
                IGeometryComm ch = GuidComm.GetGuid<IGeometryComm>(child, context);
                if (ch != null)
                    children.Add(ch);
            }
            return children;
        }
        public virtual List<T> GetEditingGeometryChildren<T>(ICommContext context)where T:IGeometryComm
        {
            List<T> children = new List<T>();
            // Same walk over the editing list, resolved through SearchManager; entries the lookup
            // returns as null for T are skipped.
            foreach (string child in m_editingChildGeometries)
            {
                T ch = SearchManager.Instance.GetGuidById<T>(child, context);
                if (ch != null)
                    children.Add(ch);
            }
            return children;
        }
        public virtual  List<T> GetGeometryChildren<T>(ICommContext context) where T : IGeometryComm
        {
            List<T> children = new List<T>();
            // Entries the lookup returns as null for T are skipped, so mixed child types can be
            // filtered by T.
            foreach (string child in m_childGeometries)
            {
                T ch = SearchManager.Instance.GetGuidById<T>(child, context);
                if (ch!=null)
                    children.Add(ch);
            }
            return children;
        }
        public virtual Dictionary<string,IGeometryComm> GetGeometryChildrenNameMap<T>(ICommContext context) where T : IGeometryComm
        {
            // Keys are child names; Dictionary.Add throws ArgumentException when two children
            // share a Name.
            Dictionary<string,IGeometryComm> children = new Dictionary<string,IGeometryComm>();
            foreach (string child in m_childGeometries)
            {
                T ch = SearchManager.Instance.GetGuidById<T>(child, context);
                if (ch != null)
                    children.Add(ch.Name,ch);
            }
            return children;
        }
        public virtual List<string> GetGeometryChildrenNames<T>(ICommContext context) where T : IGeometryComm
        {
            List<string> children = new List<string>();
            foreach (string child in m_childGeometries)
            {
                T ch = SearchManager.Instance.GetGuidById<T>(child, context);
                if (ch != null)
                    children.Add(ch.Name);
            }
            return children;
        }

        [LaunchableMethod("RootDocument")]
        public virtual IGeometryComm GetGeometryParent(ICommContext context)
        {
            // An empty GeometryParent yields null without any lookup.
            if (!string.IsNullOrEmpty(GeometryParent))
                return SearchManager.Instance.GetGuidById<IGeometryComm>(GeometryParent, context);
            return null;
        }
        [LaunchableMethod("Geometry")]
        public virtual string GetDefaultId(ICommContext context)
        {
            // Each test property's current value is read, cast to string and keyed by its name; a
            // non-string value makes the cast throw, and a name listed twice keeps the last read.
            // The map and FullType then go to DefaultsStateApplier for the stored id.
            List<string> defs = StringUtilities.SplitByComma(DefaultPropertyTests);
            Dictionary<string, string> dict = new Dictionary<string, string>();
            foreach(string def in defs)
            {
                dict[def] =(string)this.GetPropertyOrAtomValue(def,true);
            }
            return DefaultsStateApplier.GetIdForTypeProps(FullType,dict);
        }
        [LaunchableMethod("Tree")]
        public virtual void AddSideChild(string group, ISideHierarchy child)
        {
            DebugOut(string.Format("AddSideChild({2})::{0}::{1}", ToString(), child.ToString(),group));
            // Only the "Geometry Hierarchy" group is handled; other groups, non-geometry children
            // and children with an empty Name are ignored.
            if (group==@"Geometry Hierarchy"
                    && (child is IGeometryComm) && !string.IsNullOrEmpty(child.Name))
            {
                AddChildGeometry(child.GUID);
            }

        }
        [LaunchableMethod("Tree")]
        public virtual void SetSideParent(string group, ISideHierarchy parent)
        {
            DebugOut(string.Format("SetSideParent({2})::{0}::{1}", parent.ToString(), ToString(),group));
            // Sets this object's parent GUID, then calls back into parent.AddSideChild, which
            // lists this GUID through AddChildGeometry; the empty-Name check here mirrors
            // AddSideChild, which would otherwise refuse the callback.
            if(group=="Geometry Hierarchy" && (parent is IGeometryComm) && !string.IsNullOrEmpty(Name))
            {
                GeometryParent = parent.GUID;
                parent.AddSideChild(group,this);
            }
        }
        [LaunchableMethod("Tree")]
        public virtual ISideHierarchy GetSideParent(string group, ICommContext context)
        {
            // Only the geometry group has a side parent here; every other group gives null.
            if (group=="Geometry Hierarchy")
                return SearchManager.Instance.GetGuidById<ISideHierarchy>(GeometryParent,context);
            return null;
        }
        [LaunchableMethod("Geometry")]
        public virtual void SetParentGeometryComm(IGeometryComm parent)
        {
            SetSideParent("Geometry Hierarchy",parent);
        }
        [LaunchableMethod("Geometry")]
        public virtual void RefreshFromLegacy(ICommContext context)
        {
            IncrementReporter(context);
            // Works on a copy because a child's refresh can change this list; each GUID is checked
            // again so entries removed during earlier refreshes are skipped.
            List<string> geoms = new List<string>(m_childGeometries);
            foreach (string child in geoms)
            {
                if (m_childGeometries.Contains(child))
                {
                    IGeometryComm ch = SearchManager.Instance.GetGuidById<IGeometryComm>(child, context);
                    // Children that are closing out or disarmed are left alone.
                    if (ch != null && !ch.IsClosingOut && !ch.HasBeenDisarmed)
                        ch.RefreshFromLegacy(context);
                }
            }
            IncrementReporter(context);
        }
        [LaunchableMethod("Geometry")]
        public virtual void RefreshObject(ICommContext context)
        {
            // Does nothing while updates are suspended or the object is inactive; doRefresh turns
            // the suspended case into a pending flag instead of calling here.
            if (!IsSuspendingEngineUpdates && IsGeometryActive)
            {
                m_invalidateAllLocalGraphicsObjects = true;
                // The reporter is sized for two steps per descendant: three descendants give 6.
                int numit = GetTotalGeometryChildren(true, context) * 2;
                InitializeReporting(numit, context);
                UpdateEngine(context, true);
                EndReporting(context);
            }
        }



        public override void PostChanges(ICommContext context)
        {
            base.PostChanges(context);
        }
        public override void PostUndo(RLSnapShot next, ICommContext context)
        {
            base.PostChanges(context);
            base.PostUndo(next, context);
            // Only undo steps that change state, property values or membership trigger a full
            // refresh.
            if (next.SnapType == SnapShotType.StateChange || next.SnapType == SnapShotType.PropertyValueList
                || next.SnapType==SnapShotType.Add || next.SnapType==SnapShotType.Remove)
                RefreshObject(context);

        }
        [LaunchableMethod("GeometryEngine")]
        public virtual bool CanCreateEngineObject(ICommContext context)
        {
            // A rebuild is allowed only outside editing, and then when there is no engine object
            // yet, caching is off, everything is invalidated, or a single engine object is
            // flagged.
            return !IsEditing && (GraphicsObject == null || !m_isGeometryCachingEnabled || m_invalidateAllLocalGraphicsObjects || hasInvalidations(context));
        }
        [LaunchableMethod("GeometryEngine")]
        public virtual bool CanDeleteEngineObject(ICommContext context)
        {
            // Needs an existing engine object outside editing; with caching on it also needs a
            // flagged engine object, so the all-objects flag alone does not qualify here.
            return (!IsEditing && GraphicsObject != null && (!m_isGeometryCachingEnabled || hasInvalidations(context)));
        }
        [LaunchableMethod("GeometryComm")]
        public virtual void UpdateEngine(ICommContext context, bool recurse)
        {
            // Inactive geometry is skipped whole, children included, and its invalidation flags
            // stay set.
            if (!IsGeometryActive)
                return;
 
            // Editing state is captured before anything runs; it decides later whether a lost
            // parent's engine object may be deleted.
            bool wasEediting=IsEditing;
            IncrementReporter(context);

            // A rebuild deletes this GUID's engine object first and then lets the subclass
            // recreate it; otherwise a parentable node is pushed so its children attach beneath
            // its existing engine object.
            if (CanCreateEngineObject(context))
            {
                m_graphObjectsByName.Clear();
                GraphicsEngine.Delete(GUID);
                updateEngine(GraphicsEngine, context);
                
            }
            else if (IsParentableNode)
            {
                PushParent(context);
            }
            if (recurse)
            {
                // Iterates a copy because stale entries are removed from m_childGeometries inside
                // the loop.
                List<string> kids = new List<string>(m_childGeometries);
                List<string> newChilds = new List<string>();
                foreach (string child in kids)
                {
                    IGeometryComm ch = SearchManager.Instance.GetGuidById<IGeometryComm>(child, context);
                    // A GUID that no longer resolves, or that names this object, is dropped from
                    // both the list and the engine.
                    if (ch == null || ch==this)
                    {
                        GraphicsEngine.Delete(child);
                        m_childGeometries.Remove(child);
                        if (ch != this)
                        {
                            // If this object's own parent GUID no longer resolves either, the
                            // parent link is cleared, and its engine object is deleted unless this
                            // object was being edited.
                            IGeometryComm parent = GetGeometryParent(context);
                            if (!string.IsNullOrEmpty(GeometryParent) && parent == null)
                            {
                                if (!wasEediting)
                                    GraphicsEngine.Delete(GeometryParent);
                                GeometryParent = string.Empty;
                            }
                        }
                    }
                    else
                    {
                        // A child that will rebuild has its old engine object removed here before
                        // its own UpdateEngine recreates it.
                        if (ch.CanCreateEngineObject(context))
                            GraphicsEngine.Delete(child);
                        newChilds.Add(child);
                        ch.UpdateEngine(context, true);
                    }
                    IncrementReporter(context);
                }
            }

            // All local invalidation state is reset after the pass, so with caching on the next
            // UpdateEngine reuses the engine objects unless something raises a flag again.
            m_invalidateAllLocalGraphicsObjects = false;
            m_invalidateAllLocalColoringGraphicsObjects = false;
            m_graphObjectsColorInvalidated.Clear();
            m_graphObjectsInvalidated.Clear();
            // Runs for every parentable node whichever branch ran above; PopParent warns through
            // the message library when the engine's parent stack was already empty.
            if (IsParentableNode)
                PopParent(context);
        }
        [LaunchableMethod("GeometryComm")]
        public virtual void UpdateGraphics(ICommContext context)
        {
            // Only the alpha channel changes. The "Transparency" item is unboxed straight to
            // float, so it must be stored as a boxed float; a boxed double makes the cast throw.
            object trans = context.GetDataItem("Transparency");
            if(trans!=null)
            {
                GraphicsObject.Color.A = (float)trans;
                GraphicsEngine.Update(GUID, GraphicsObject);
            }
        }
        public virtual void PopParent(ICommContext context)
        {
            // With no engine nothing happens; a false return from the engine is reported as a
            // warning rather than thrown.
            if (GraphicsEngine != null && !GraphicsEngine.PopParent())
            {
                string msg = "Error in UpdateEngine::GraphicsEngine.PopParent stack was empty.\n" + Name + " " + Path;
                context.CurrentApplication.GetMessageLibrary().AddWarning("Geometry Tree Problem", msg, context);
            }
        }
        public virtual void PushParent(ICommContext context)
        {
            if (GraphicsEngine == null && m_graphicsRootObject==null)
            {
                string msg = "Error in UpdateEngine::GraphicsEngine.PopParent stack was empty.\n" + Name + " " + Path;
                context.CurrentApplication.GetMessageLibrary().AddWarning("Geometry Tree Problem", msg, context);
                return;
            }
            // Pushes this GUID and the engine object stored by the last successful CreateObject
            // onto the engine's parent stack; UpdateEngine pops it after the children.
            GraphicsEngine.PushObject(GUID, m_graphicsRootObject);
            
        }
        [LaunchableMethod("Geometry")]
        public virtual CBTuple<DoubleTriple> GetBounds(ICommContext context)
        {
            // Translation is the box center: translation X 10 and size X 4 give First.X 8 and
            // Second.X 12. Rotation and scale from Transform are not applied.
            CBTuple<DoubleTriple> bounds = new CBTuple<DoubleTriple>();
            DoubleTriple min = new DoubleTriple();
            min.X = Transform.Translation.X.Value - Size.X.Value * 0.5;
            min.Y = Transform.Translation.Y.Value - Size.Y.Value * 0.5;
            min.Z = Transform.Translation.Z.Value - Size.Z.Value * 0.5;
            DoubleTriple max = new DoubleTriple();
            max.X = min.X + Size.X.Value;
            max.Y = min.Y + Size.Y.Value;
            max.Z = min.Z + Size.Z.Value;
            bounds.First = min;
            bounds.Second = max;
            return bounds;
        }
        public virtual int GetTotalGeometryChildren(bool recurse, ICommContext context)
        {
            m_gettingTotalChildren = true;
            // Counts listed GUIDs, including ones that no longer resolve, plus the recursive
            // counts of the resolvable children: two children, one of which has three, give 5.
            int intCount = m_childGeometries.Count;
            if (recurse)
            {
                List<IGeometryComm> children = GetAllGeometryChildren(context);
                foreach (IGeometryComm child in children)
                {
                    if(child!=null)
                    intCount += child.GetTotalGeometryChildren(true,context);
                }
                m_cachedTotalChildren = intCount;
            }
            m_gettingTotalChildren = false;
            return intCount;
        }
        public virtual void InitializeReporting(long numChildren, ICommContext context)
        {
            // Reporting runs only when a reporter exists and this object has children; a leaf
            // never pushes a level, so EndReporting then pops nothing.
            m_isReporting = (context.CurrentReporter != null && m_childGeometries.Count > 0);
            if (m_isReporting)
            {
                context.CurrentReporter.PushNumChildren(numChildren);
            }
        }
        public virtual void EndReporting(ICommContext context)
        {
            if (m_isReporting)
            {
                context.CurrentReporter.PopLevel();
            }
        }
        public virtual void IncrementReporter(ICommContext context)
        {
            
            if (m_isReporting && context.CurrentReporter != null)
            {
                context.CurrentReporter.PopLevel();
            }  
        }
        /// <summary>
        /// Subclasses override this to get proper geometry objects in the engine.
        /// </summary>
        /// <param name="engine"></param>
        /// <param name="context"></param>
        protected virtual void updateEngine(IGraphicsEngine engine, ICommContext context)
        {
        }
        [LaunchableMethod("Geometry")]
        public virtual void ClipObject(ClipType clip, ICommContext context)
        {
            // Clips against the geometry parent's bounds; without a parent GUID nothing happens.
            if (!AllowObjectOutOfBounds && clip != ClipType.DontClipOrMove)
            {
                string parent = GeometryParent;
                if (!string.IsNullOrEmpty(parent))
                {
                    IGeometryComm gparent = SearchManager.Instance.GetGuidById<IGeometryComm>(parent, context);
                    ClipObject(gparent.GetBounds(context), clip, context);
                }                
            }                
        }
        public virtual void ClipObject(CBTuple<DoubleTriple> maxBounds, ClipType clip, ICommContext context)
        {
            // Both overloads check AllowObjectOutOfBounds and DontClipOrMove, so a direct call
            // with explicit bounds honours the same switches.
            if (!AllowObjectOutOfBounds && clip != ClipType.DontClipOrMove)
            {

                clipObject(maxBounds, clip, context);
            }
        }
        /// <summary>
        /// Fits this box inside maxBounds. ClipAnySide shrinks the box to the intersection; Full
        /// does so too, and lays the box flat on maxBounds' nearest face on an axis where the two
        /// don't meet.
        /// KeepSize slides the box back inside on each axis and shrinks it only when it is larger
        /// than maxBounds; MinYMaxYOnly does so on the Y axis alone.
        /// </summary>
        protected virtual void clipObject(CBTuple<DoubleTriple> maxBounds, ClipType clip, ICommContext context)
        {
            // bounds.First is the lower bound, bounds.Second is the higher bound.
            CBTuple<DoubleTriple> bounds = GetBounds(context);
            // Copying this box's own X and Z into maxBounds leaves those axes already inside, so
            // KeepSize below can only move or shrink the box vertically.
            if (clip == ClipType.MinYMaxYOnly)
            {
                // Only the vertical sides count: the box keeps its own X and Z.
                maxBounds = new CBTuple<DoubleTriple>(new DoubleTriple(bounds.First.X, maxBounds.First.Y, bounds.First.Z), new DoubleTriple(bounds.Second.X, maxBounds.Second.Y, bounds.Second.Z));
                clip = ClipType.KeepSize;
            }

            // Computed for every mode, though only ClipAnySide and Full read it.
            CBTuple<DoubleTriple> intersect = NumericUtilities.GetInnerIntersectionBoundingBox(bounds, maxBounds);
            if (clip == ClipType.Full)
            {
                // On an axis where the boxes don't meet, both sides go to maxBounds' nearest face.
                intersect.First.X = Math.Min(intersect.First.X, maxBounds.Second.X);
                // Worked on X: if the intersection of a box at 12..15 with maxBounds 0..10 comes
                // back as First 12 and Second 10, these clamps give 10 and 10, a zero-width box on
                // the face at 10.
                intersect.First.Y = Math.Min(intersect.First.Y, maxBounds.Second.Y);
                intersect.First.Z = Math.Min(intersect.First.Z, maxBounds.Second.Z);
                intersect.Second.X = Math.Max(intersect.Second.X, maxBounds.First.X);
                intersect.Second.Y = Math.Max(intersect.Second.Y, maxBounds.First.Y);
                intersect.Second.Z = Math.Max(intersect.Second.Z, maxBounds.First.Z);
                // Full then finishes exactly as ClipAnySide with the clamped box.
                clip = ClipType.ClipAnySide;
            }

            // Original translation and size, kept to decide whether KeepSize changed anything.
            double allX = Transform.Translation.X.Value;
            double allY = Transform.Translation.Y.Value;
            double allZ = Transform.Translation.Z.Value;
            double allSX = Size.X.Value;
            double allSY = Size.Y.Value;
            double allSZ = Size.Z.Value;
            // Size becomes the intersection's extent and the center its midpoint; this mode
            // returns without calling positionOrSizeHasChanged, so no refresh follows from here.
            if (clip == ClipType.ClipAnySide)
            {
                Size.X.Value = intersect.Second.X - intersect.First.X;
                Size.Y.Value = intersect.Second.Y - intersect.First.Y;
                Size.Z.Value = intersect.Second.Z - intersect.First.Z;
                Transform.Translation.X.Value = (intersect.First.X + Size.X.Value * 0.5);
                Transform.Translation.Y.Value = (intersect.First.Y + Size.Y.Value * 0.5);
                Transform.Translation.Z.Value = intersect.First.Z + Size.Z.Value * 0.5;
                return;
               
            }
            if (clip == ClipType.KeepSize)
            {
                // A lower-side overflow slides the box up by the overflow; an upper-side overflow
                // slides it down, but never below maxBounds' lower face, where it shrinks instead.
                // With maxBounds 0..10 on X: 8..14 becomes 4..10, keeping size 6; -1..11 slides to
                // 0..12, then is cut to 0..10, size 10.
                if (bounds.First.X < maxBounds.First.X)
                {
                    double diffX = maxBounds.First.X - bounds.First.X;
                    bounds.First.X = maxBounds.First.X;
                    bounds.Second.X = bounds.Second.X + diffX;
                }
                if (bounds.Second.X > maxBounds.Second.X)
                {
                    double diffX = bounds.Second.X - maxBounds.Second.X;
                    bounds.Second.X = maxBounds.Second.X;
                    if (bounds.First.X - diffX < maxBounds.First.X)
                    {
                        bounds.First.X = maxBounds.First.X;
                    }
                    else bounds.First.X = bounds.First.X - diffX;
                }
                // Same sliding rule on Y, and on Z below.
                if (bounds.First.Y < maxBounds.First.Y)
                {
                    double diffX = maxBounds.First.Y - bounds.First.Y;
                    bounds.First.Y = maxBounds.First.Y;
                    bounds.Second.Y = bounds.Second.Y + diffX;
                }
                if (bounds.Second.Y > maxBounds.Second.Y)
                {
                    double diffX = bounds.Second.Y - maxBounds.Second.Y;
                    bounds.Second.Y = maxBounds.Second.Y;
                    if (bounds.First.Y - diffX < maxBounds.First.Y)
                    {
                        bounds.First.Y = maxBounds.First.Y;
                    }
                    else bounds.First.Y = bounds.First.Y - diffX;
                }
                if (bounds.First.Z < maxBounds.First.Z)
                {
                    double diffX = maxBounds.First.Z - bounds.First.Z;
                    bounds.First.Z = maxBounds.First.Z;
                    bounds.Second.Z = bounds.Second.Z + diffX;
                }
                if (bounds.Second.Z > maxBounds.Second.Z)
                {
                    double diffX = bounds.Second.Z - maxBounds.Second.Z;
                    bounds.Second.Z = maxBounds.Second.Z;
                    if (bounds.First.Z - diffX < maxBounds.First.Z)
                    {
                        bounds.First.Z = maxBounds.First.Z;
                    }
                    else bounds.First.Z = bounds.First.Z - diffX;
                }
                // Size is written only when the new edges differ from it, so a pure slide raises
                // no size change.
                if (bounds.Second.X - bounds.First.X != Size.X.Value)
                    Size.X.Value = bounds.Second.X - bounds.First.X;

                if (bounds.Second.Y - bounds.First.Y != Size.Y.Value)
                    Size.Y.Value = (bounds.Second.Y - bounds.First.Y);

                if (bounds.Second.Z - bounds.First.Z != Size.Z.Value)
                    Size.Z.Value = (bounds.Second.Z - bounds.First.Z);

                // Translation is the center of the adjusted edges: edges 4..10 give X 7.
                Transform.Translation.X.Value = (bounds.First.X + Size.X.Value * 0.5);
                Transform.Translation.Y.Value = (bounds.First.Y + Size.Y.Value * 0.5);
                Transform.Translation.Z.Value = (bounds.First.Z + Size.Z.Value * 0.5);
                // Only a real change to translation or size calls positionOrSizeHasChanged, which
                // in the base class refreshes or marks an update pending.
                if (Transform.Translation.X.Value != allX
                    || Transform.Translation.Y.Value != allY
                    || Transform.Translation.Z.Value != allZ
                    || Size.X.Value != allSX
                   || Size.Y.Value != allSY
                   || Size.Z.Value != allSZ)
                {
                    positionOrSizeHasChanged(new CBTriple<double>(allX, allY, allZ), new CBTriple<double>(allSX, allSY, allSZ), context);
                }
            }
        }
        /// <summary>
        /// Basically does a refresh, but also checks to see if engine updates are hold. Simplifies code for size and position refreshes.
        /// </summary>
        /// <param name="context"></param>
        protected virtual void doRefresh(ICommContext context)
        {
            // While updates are suspended the refresh is only recorded by setting
            // IsEngineUpdatePending.
            if (IsSuspendingEngineUpdates)
                IsEngineUpdatePending = true;
            else RefreshObject(context);
        }
        /// <summary>
        /// Simplifies code for size and position refreshes.
        /// </summary>
        /// <param name="origBounds"></param>
        /// <param name="context"></param>
        protected virtual void positionOrSizeHasChanged(CBTuple<DoubleTriple> origBounds, ICommContext context)
        {
            // Rebuilds center and size from the old box: First 2 and Second 6 on X give center 4
            // and size 4; then the triple overload runs.
            positionOrSizeHasChanged(
               new CBTriple<double>(
               origBounds.First.First + (origBounds.Second.First - origBounds.First.First) * 0.5,
               origBounds.First.Second + (origBounds.Second.Second - origBounds.First.Second) * 0.5,
               origBounds.First.Third + (origBounds.Second.Third - origBounds.First.Third) * 0.5),
               new CBTriple<double>(
                   origBounds.Second.First - origBounds.First.First,
                   origBounds.Second.Second - origBounds.First.Second,
                   origBounds.Second.Third - origBounds.First.Third),
                   context);
        }
        /// <summary>
        /// Simplifies code for size and position refreshes.
        /// </summary>
        /// <param name="origTrans"></param>
        /// <param name="origSize"></param>
        /// <param name="context"></param>
        protected virtual void positionOrSizeHasChanged(CBTriple<double> origTrans,
            CBTriple<double> origSize, ICommContext context)
        {
            // The base class ignores the old values and only refreshes; overrides can compare them
            // with the new ones.
            doRefresh(context);
        }
        /// <summary>
        /// Simplifies code for size and position refreshes.
        /// </summary>
        /// <param name="geoms"></param>
        /// <param name="context"></param>
        protected virtual void geometryChildrenHasChanged(List<IGeometryComm> geoms, ICommContext context)
        {
            doRefresh(context);
        }
        [LaunchableMethod("Geometry")]
        public virtual void Repair(ICommContext context)
        {
            // Runs the full repair with an empty data map.
            Repair(new Dictionary<string, object>(), context);
        }

        [LaunchableMethod("Geometry")]
        public virtual void CreateEGUIDs()
        {
            // Beyond recursing into direct children that are GeometryComm instances, the base does
            // nothing.
            foreach (GeometryComm geo in GetGeometryChildren<GeometryComm>(CurrentContext))
            {
                geo.CreateEGUIDs();
            }
        }

        [LaunchableMethod("Geometry")]
        public virtual void ResetGeometryGUIDs( ICommContext context)
        {
        }
        /// <summary>
        /// Called by CreateObject right after the engine object is stored; empty in the base.
        /// </summary>
        protected virtual void resetSelection(IGraphicsEngine engine, ICommContext context)
        {
            
        }
        
        protected virtual CBTuple<DoubleTriple> getIntersectBounds(CBTuple<DoubleTriple> corners, ICommContext context)
        {
            return NumericUtilities.GetInnerIntersectionBoundingBox(GetBounds(context), corners);
        }
        protected virtual CBTuple<DoubleTriple> getOuterIntersectionBounds(CBTuple<DoubleTriple> corners, ICommContext context)
        {
            return NumericUtilities.GetOuterIntersectionBoundingBox(GetBounds(context), corners);
        }
        [LaunchableMethod("Geometry")]
        public virtual void Repair(Dictionary<string, object> data, ICommContext context)
        {
            // Without an engine, or while inactive, nothing is repaired, children included.
            if (GraphicsEngine == null || !IsGeometryActive)
                return;

            // Updates are suspended for the whole pass so refreshes raised by repair, clipping or
            // snapping only mark a pending update; the flag is restored only if this call set it,
            // so nested Repair calls leave it to the outermost one.
            bool wasSuspendingUpdates = IsSuspendingEngineUpdates;
            if(!wasSuspendingUpdates)
                IsSuspendingEngineUpdates = true;
            // Runs before the children are repaired, with updates already suspended.
            repair(data, context);
            // Children are repaired, and a missing parent is fixed, only for visible geometry;
            // hidden geometry repairs only itself and its range.
            if (this.IsGeometryVisible)
            {
                List<string> children = new List<string>(m_childGeometries);
                foreach (string child in children)
                {
                    IGeometryComm item = SearchManager.Instance.GetGuidById<IGeometryComm>(child, context);
                    if (item != null)
                    {
                        
                        item.Repair(data, context);
                        
                    }
                    else
                    {
                        // Unresolvable child GUIDs are removed from the engine and the list;
                        // iterating a copy keeps this removal from disturbing the loop.
                        GraphicsEngine.Delete(child);
                        m_childGeometries.Remove(child);
                    }
                    
                }
                if(!this.IsEditing)
                {
                    IGeometryComm parent = GetGeometryParent(context);
                    // An orphan, or an object listed as its own parent, is attached to the current
                    // document's geometric root.
                    if (parent == null || parent == this)
                    {
                        ReparentObject(context);
                    }
                }
            }
            CBTuple<CBTriple<double>> range = getRange(context);
            // Limits are written only when at least one axis has differing min and max; the base
            // getRange returns all zeros, so the base class never sets them.
            if (range.First.First != range.Second.First || range.First.Second != range.Second.Second 
                || range.First.Third != range.Second.Third)
            {
                Transform.Translation.X.RangeMin = (range.First.First);
                Transform.Translation.X.RangeMax = (range.Second.First);
                Transform.Translation.Y.RangeMin = (range.First.Second);
                Transform.Translation.Y.RangeMax = (range.Second.Second);
                Transform.Translation.Z.RangeMin = (range.First.Third);
                Transform.Translation.Z.RangeMax = (range.Second.Third);
            }
            if(!wasSuspendingUpdates)
                IsSuspendingEngineUpdates = false;
        }
        protected virtual void repair(Dictionary<string, object> data, ICommContext context)
        {
        }
        [LaunchableMethod("Geometry")]
        public virtual int GetGeometryIndexInParent(ICommContext context)
        {
            // Gives -1 when there is no resolvable parent or the parent does not list this GUID.
            IGeometryComm parent = GetGeometryParent(context);
            if (parent != null)
                return parent.GetChildGeometryIndex(GUID,context);
            return -1;
        }
        [LaunchableMethod("Geometry")]
        public virtual int GetChildGeometryIndex(string childGUID, ICommContext context)
        {
            if (m_childGeometries.Contains(childGUID) == true)
            {
                return m_childGeometries.IndexOf(childGUID);
            }
            return -1;
        }
        [LaunchableMethod("Geometry")]
        public virtual void RemoveFromGeometryParent(ICommContext context)
        {
            IGeometryComm parent = GetGeometryParent(context);
            if ( parent != null)
                parent.RemoveChildGeometry(GUID);
        }
        [LaunchableMethod("Geometry")]
        public virtual IGeometryDocument GetCurrentActiveGeometryDocument(ICommContext context)
        {
            // Also replaces the cached root document when the context's root is a geometry
            // document.
            IRootDocumentComm rootDoc = context.CurrentRootDocument;
            if(rootDoc is IGeometryDocument)
            {
                m_rootDocument = (IGeometryDocument)rootDoc;
                return m_rootDocument;
            }
            return null;
        }
        [LaunchableMethod("Geometry")]
        public virtual void ReparentObject(ICommContext context)
        {
            ReparentObject(GetCurrentActiveGeometryDocument(context), context);
        }
        public virtual void ReparentObject(IGeometryDocument rootDoc, ICommContext context)
        {
            // Editing or inactive objects return before the null check, so only an active object
            // outside editing throws on a missing document.
            if (IsEditing)
                return;
            if (!IsGeometryActive)
                return;
            if(rootDoc==null)
            {
                throw new Exception("Error reparenting geometry object. Root geometry is null.");
            }
            IGeometryComm  rootGeometry = rootDoc.GetGeometrictRoot(context);
            // The root never becomes its own child.
            if ( rootGeometry != null && rootGeometry != this)
            {
                SetParentGeometryComm(rootGeometry);
            }
        }
        public virtual List<IGeometryComm> GetIntersections(Dictionary<string,object> info, ICommContext context)
        {
            return getIntersections(info, context);
        }
        protected virtual List<IGeometryComm> getIntersections(Dictionary<string, object>info,ICommContext context)
        {
            return new List<IGeometryComm>();
        }
        /// <summary>
        /// The base range is zero on every axis, which Repair reads as no limits to apply.
        /// </summary>
        protected virtual CBTuple<CBTriple<double>> getRange(ICommContext context)
        {
            CBTuple<CBTriple<double>> minMax = new CBTuple<CBTriple<double>>();
            minMax.First = new CBTriple<double>();
            minMax.Second = new CBTriple<double>();
            minMax.First.First = minMax.Second.First = minMax.First.Second = minMax.Second.Second = minMax.First.Third = minMax.Second.Third = 0;
            return minMax;
        }
        public virtual void RotateObject(CBTriple<double> rotVec, double degrees, ICommContext context)
        {
            // Repair follows each rotation so children and range limits are brought back in line.
            rotateObject(rotVec, degrees, context);
            Repair(new Dictionary<string,object>(),context);
        }
        protected virtual void rotateObject(CBTriple<double> rotVec, double degrees, ICommContext context)
        {
        }
        public virtual void CreateObject(GraphicsObject go, bool set_as_parent)
        {
            IGraphicsEngine engine = GraphicsEngine;
            // The engine call happens only if the lock is acquired within a wait of 1000 in the
            // engine's unit; on failure nothing is created and the stored engine object is left
            // unchanged.
            if(IsGeometryActive && engine.AcquireLock(1000))
            {
                
                engine.CreateObject(GUID, go, set_as_parent);
                engine.ReleaseLock();
                // The stored object is what PushParent later pushes and what UpdateGraphics
                // recolours.
                m_graphicsRootObject = go;
                resetSelection(engine, CurrentContext);
            }
        }
        public virtual void CreateObject(GraphicsObject go)
        {
            CreateObject(go, IsParentableNode);
        }
        public virtual bool IntersectsWith(List<IGeometryComm> geoms, Dictionary<string, object> info, ICommContext context)
        {
            // The base class never reports an intersection.
            return false;
        }
        protected virtual bool hasInvalidations(ICommContext context)
        {
            // False whenever caching is off, since a rebuild then happens anyway.
            return m_isGeometryCachingEnabled && m_graphObjectsInvalidated.Values.Contains(true);
        }
        public virtual void InvalidateLocalGeometry(ICommContext context)
        {
            m_invalidateAllLocalGraphicsObjects = true;

        }
        public virtual void InvalidateLocalChildGeometry(ICommContext context)
        {
            // Only direct children are marked; deeper levels keep their flags.
            List<IGeometryComm> children = GetGeometryChildren<IGeometryComm>(context);
            foreach(IGeometryComm child  in children)
            {
                child.InvalidateLocalGeometry(context);
            }
        }
        public virtual void InvalidateLocalColoring(ICommContext context)
        {
            m_invalidateAllLocalColoringGraphicsObjects = true;
        }

        private float parseFloatString(string strfloat, out bool ok)
        {
            // Parses with the configured number format. Only FormatException is caught, giving 0
            // with ok false; other exceptions from float.Parse, such as for a null string,
            // propagate.
            NumberFormatInfo nf = Config.Instance.NumberProvider;
            float parsed = 0;
            ok = false;
            try
            {
                parsed = float.Parse(strfloat, nf);
                ok = true;
            }
            catch (FormatException)
            {

            }
            return parsed;
        }
        /// <summary>
        /// Translate Geometry axis to Graphics axis.
        /// </summary>
        /// <param name="direction"></param>
        /// <returns></returns>
        public static Welvoro.Graphics.Base.Axis GetGraphicsAxisDirection(AxisDirection direction)
        {
            // Unknown values fall through to Y, the same result as Y itself.
            switch(direction)
            {
                case AxisDirection.Y:
                default:
                    return Welvoro.Graphics.Base.Axis.Y;
                case AxisDirection.X:
                    return Welvoro.Graphics.Base.Axis.X;
                case AxisDirection.Z:
                    return Welvoro.Graphics.Base.Axis.Z;
                case AxisDirection.NegativeX:
                    return Welvoro.Graphics.Base.Axis.NEG_X;
                case AxisDirection.NegativeY:
                    return Welvoro.Graphics.Base.Axis.NEG_Y;
                case AxisDirection.NegativeZ:
                    return Welvoro.Graphics.Base.Axis.NEG_Z;
            }
        }
        /// <summary>
        /// Translate Graphics axis to Geometry axis.
        /// </summary>
        /// <param name="direction"></param>
        /// <returns></returns>
        public static Welvoro.Comm.Graphics.Interfaces.AxisDirection GetAxisDirectionFromGraphics(Welvoro.Graphics.Base.Axis direction)
        {
            // The reverse mapping also sends unknown values to Y.
            switch (direction)
            {
                case Welvoro.Graphics.Base.Axis.Y:
                default:
                    return Welvoro.Comm.Graphics.Interfaces.AxisDirection.Y;
                case Welvoro.Graphics.Base.Axis.X:
                    return Welvoro.Comm.Graphics.Interfaces.AxisDirection.X;
                case Welvoro.Graphics.Base.Axis.Z:
                    return Welvoro.Comm.Graphics.Interfaces.AxisDirection.Z;
                case Welvoro.Graphics.Base.Axis.NEG_X:
                    return Welvoro.Comm.Graphics.Interfaces.AxisDirection.NegativeX;
                case Welvoro.Graphics.Base.Axis.NEG_Y:
                    return Welvoro.Comm.Graphics.Interfaces.AxisDirection.NegativeY;
                case Welvoro.Graphics.Base.Axis.NEG_Z:
                    return Welvoro.Comm.Graphics.Interfaces.AxisDirection.NegativeZ;
            }
        }
        public virtual void ResetUnits(bool recurse, ICommContext context)
        {
        }
        protected virtual void traverseForDoubles(IContainerComm searchAt,bool skipOtherGeometries, ICommContext context)
        {
            // Descends into every child container except, when skipOtherGeometries is true,
            // containers that are themselves geometries; those fall through to the DoubleComm
            // test. Each DoubleComm with a Quantity gets the application's preferred units for it.
            foreach(ICommBase baseComm in searchAt.GetCommChildren<ICommBase>(false))
            {
                if(baseComm is IContainerComm)
                {
                    if(!skipOtherGeometries || !(baseComm is IGeometryComm))
                    {
                        traverseForDoubles((IContainerComm)baseComm, skipOtherGeometries, context);
                        continue;
                    }

                }
                if (baseComm is DoubleComm && !string.IsNullOrEmpty(((DoubleComm)baseComm).Quantity))
                {
                    ((DoubleComm)baseComm).PreferredUnits = context.CurrentMainApplication.GetPreferredUnitsForQuantity(((DoubleComm)baseComm).Quantity, context);
                }
            }
        }
        protected void stringToUnitVector(string dir_string, ref TripletComm vec)
        {
            // The vector is zeroed first, so "0" or "False" leave a zero vector. Otherwise the
            // first character is always dropped as a sign slot: "-y" gives (0, -1, 0) and "+x"
            // gives (1, 0, 0); a string shorter than two characters or naming no axis throws
            // NotImplementedException.
            vec.X.Value = 0;
            vec.Y.Value = 0;
            vec.Z.Value = 0;
            if (dir_string == "0" || dir_string == "False")
            {
                return;
            }
            if (dir_string.Length < 2)
            {
                throw new NotImplementedException();
            }

            double dbMult = 1;
            if (dir_string.StartsWith("-"))
                dbMult = -1;
            dir_string = dir_string.Substring(1).ToLower();
            switch (dir_string)
            {
                case "x":
                    vec.X.Value = dbMult;
                    break;
                case "y":
                    vec.Y.Value = dbMult;
                    break;
                case "z":
                    vec.Z.Value = dbMult;
                    break;
                default:
                    throw new NotImplementedException();
            }

        }
        #endregion
        #region Get/Set Properties



        protected override List<FieldInfoPacket> getAllSubFieldsAndType(string path, IContainerComm container)
        {
            // Drops every field whose proper name starts with "LEGACY" in any letter case, keeping
            // the others in order.
            List<FieldInfoPacket> preproc = base.getAllSubFieldsAndType(path, container);
            List<FieldInfoPacket> proc = new List<FieldInfoPacket>();
            for(int i=0;i<preproc.Count;i++)
            {
                FieldInfoPacket p = preproc[i];
                if (!preproc[i].ProperName.ToUpper().StartsWith("LEGACY"))
                    proc.Add(p);
            }

            return proc;
        }
        [LaunchableMethod("Geometry")]
        public override string GetProperFieldName(string fieldName)
        {
            return base.GetProperFieldName(fieldName);
        }
        [LaunchableMethod("Geometry")]
        public override List<string> GetProperListableFieldNames()
        {
            return base.GetProperListableFieldNames();
        }
        [LaunchableMethod("Geometry")]
        public override List<IDocumentComm> GetSelectableChildren(ICommContext context)
        {
            // Only active, visible geometry children are offered for selection; comm children are
            // not consulted.
            List<IDocumentComm> children = new List<IDocumentComm> ();
            foreach (IGeometryComm geom in GetAllGeometryChildren(context))
            {
                if (geom.IsGeometryActive && geom.IsGeometryVisible)
                    children.Add(geom);
            }
            return children;
        }
        [LaunchableMethod("Geometry")]
        protected virtual IGeometryComm DuplicateObjects(AxisDirection alongAxis, IGeometryComm lastDuplicatedSibling, IGeometryComm parent, ICommContext context)
        {
            return null;
        }
        #endregion
        #region Overidden virtuals
        /// <summary>
        /// Only adds a child that is not already listed, then updates just that child (with its
        /// own children, a row's racks) in the engine. The check is a substring search on the
        /// comma-joined list.
        /// </summary>
        public override void VirtualAddChild(string childRef, ICommContext context)
        {
            if (ChildGeometries.IndexOf(childRef) < 0)
            {
                AddChildGeometry(childRef);
                IGeometryComm child = GuidComm.GetGuid<IGeometryComm>(childRef, context);
                // A child rebuilt from its state (an undone delete) may come with new GUIDs, its
                // children (a row's racks) naming the copy it was taken from as their parent, and
                // its list naming the copy's children; its own are joined to it in their place, as
                // opening a saved design joins them.
                child.ChildGeometries = null;
                // An empty container list makes the child gather geometries from its own
                // containers and add them to itself.
                child.RefreshGeometriesFromContainers(new List<IGeometryContainer>(), child, context);
                // The child and its subtree are then pushed to the engine; this object itself is
                // not refreshed.
                child.UpdateEngine(context, true);
            }
            return;
        }
        public override void VirtualRemoveFromParent(string data, ICommContext context)
        {

            if (!string.IsNullOrEmpty(GeometryParent))
            {
                IGeometryComm parent = GetGeometryParent(context);
                if (parent != null)
                {
                    parent.RemoveChildGeometry(GUID);
                    // The parent is refreshed right away so the removal shows in the engine.
                    parent.RefreshObject(context);
                }
                // Cleared even when the parent GUID no longer resolves.
                GeometryParent = "";

            }

        }
        public virtual void VirtualAddToParent(string data, ICommContext context)
        {
            // data is the parent GUID to use; empty data changes nothing. A different GUID removes
            // this object from the current parent's list, the same GUID re-adds it there, and the
            // list of a different new parent is not touched here.
            if (string.IsNullOrEmpty(data))
                return;
            IGeometryComm gParent = GetGeometryParent(context);
            if (gParent != null)
            {
                if (data != GeometryParent)
                {
                    gParent.RemoveChildGeometry(GUID);
                }
                else
                {
                    gParent.AddChildGeometry(GUID);
                }
                
            }
            GeometryParent = data;
           
        }
        #endregion
        protected override List<string> getNotCopiableProperties()
        {
            // Translation stays out of copies, so a copy keeps its own position.
            List<string> props = base.getNotCopiableProperties();
            props.Add("Transform.Translation.X");
            props.Add("Transform.Translation.Y");
            props.Add("Transform.Translation.Z");
            return props;
        }
        protected override List<string> getNonDatabaseFields()
        {
            // Position, transform, hierarchy links and display state are kept out of the database
            // fields.
            List<string> nonDb = base.getNonDatabaseFields();
            nonDb.Add("Legacy");
            nonDb.Add("DefaultPropertyNames");
            nonDb.Add("Transform.Translation.X");
            nonDb.Add("Transform.Translation.Y");
            nonDb.Add("Transform.Translation.Z");
            nonDb.Add("LocalOffset.X");
            nonDb.Add("LocalOffset.Y");
            nonDb.Add("LocalOffset.Z");
            
            nonDb.Add("Transform.Scale.X");
            nonDb.Add("Transform.Scale.Y");
            nonDb.Add("Transform.Scale.Z");
            nonDb.Add("Transform.Axis.X");
            nonDb.Add("Transform.Axis.Y");
            nonDb.Add("Transform.Axis.Z");
            nonDb.Add("GeometryParent");
            nonDb.Add("ChildGeometries");
            nonDb.Add("IsParentableNode");
            nonDb.Add("CanBeSelectedInViewer");
            nonDb.Add("IsGeometryCachingEnabled");
            nonDb.Add("LocalOffset");
            nonDb.Add("IsGeometryActive");
            nonDb.Add("DefaultPropertyTests");
            nonDb.Add("DocumentState");
            nonDb.Add("DisplayShortInfoTemplate");
            nonDb.Add("DisplayLastShortInfo");
            nonDb.Add("DisplaySummaryInfoTemplate");
            nonDb.Add("DisplayLastSummaryInfo");
            nonDb.Add("DisplaySummaryInfoTemplate");
            nonDb.Add("Highlight");
            return nonDb;
        }

        protected virtual List<string> getInvalidationProperties()
        {
            return new List<string>()
            {
                "GUID","Translation","Translation.Transform.X","Translation.Transform.Y","Translation.Transform.Z",
                "Size.X","Size.Y","Size.Z","IsVisible","IsActive","Color.R","Color.G","Color.B","Color.A"
            };
        }
        /// <summary>
        /// Check if not too small to be of relevance
        /// </summary>
        /// <param name="a"></param>
        /// <param name="b"></param>
        /// <returns></returns>
        protected static bool compareIsClose(double a, double b)
        {
            // Absolute tolerance: 1.000001 and 1 differ by 0.000001, under 0.00001, so they count
            // as close whatever their magnitude.
            double epsilon = 0.00001;
            double diff = Math.Abs(a - b);
            if (diff < epsilon)
                return true;
            return false;
        }
        #region Tree
        public override string GetDebugTreeDisplay(Dictionary<string, object> data, ICommContext context)
        {
            // With "ShowSideways" the line shows activity, name, type, position and size in
            // display units; "FullDetail" gives ToString; otherwise only the name.
            if (data.ContainsKey("ShowSideways") && Transform.Translation != null)
            {
                return string.Format("Geometry{0}: {1}<{2}> at ({3},{4},{5}) with size ({6}, {7}, {8})",
                   IsGeometryActive?"":" Inactive", Name, Type,
                    Transform.Translation.X.DisplayValue, Transform.Translation.Y.DisplayValue, Transform.Translation.Z.DisplayValue,
                   Size.X.DisplayValue, Size.Y.DisplayValue, Size.Z.DisplayValue);
            }
            if (data.ContainsKey("FullDetail"))
                return this.ToString();
            return Name;
        }
        public override Dictionary<string, object> QueryForInfo(Dictionary<string, object> data, ICommContext context)
        {
            Dictionary<string, object> version = base.QueryForInfo(data, context);
            version["BackColor"] = Color.GetAsSystemColor();
            // ForeColor is derived from the back color just stored, so the two entries must be set
            // in this order.
            version["ForeColor"] = RealColor.GetAsSystemColor(RealColor.GetGoodForeColor(RealColor.GetFromSystemColor((System.Drawing.Color)version["BackColor"])));
            return version;
        }
        #endregion
        #region Misc
        protected override ICommBase getNewComm(string name, string fulltype)
        {
            // The test reads this object's Name, not the name argument: only a GeometryComm named
            // "Legacy" swaps in a LegacyContainer for types not ending in "LegacyContainer".
            if (Name == "Legacy" && !fulltype.EndsWith("LegacyContainer"))
                return new LegacyContainer();
            return CommFactory.GetComm(fulltype);
        }
        protected override string getCommonName()
        {
            // member data

            string baseName = getBaseName();

            // preferences
            IPreferencesComm prefs = (IPreferencesComm)CurrentContext.CurrentApplication["Preferences"];
            // Without preferences the base name is returned unsanitized and unformatted.
            if (prefs != null)
            {
                bool useCustomNaming = prefs.GetPreferenceAsBool("Graphics/Default Naming", "Use Custom Naming", CurrentContext);
                bool forceUpper = prefs.GetPreferenceAsBool("Graphics/Default Naming", "Force Upper Case", CurrentContext);
                bool removeSpaces = prefs.GetPreferenceAsBool("Graphics/Default Naming", "Remove Spaces", CurrentContext);
                string format = prefs.GetPreferenceAsString("Graphics/Default Naming", "Format", CurrentContext);
                bool startFrom0 = prefs.GetPreferenceAsBool("Graphics/Default Naming", "Start At Zero", CurrentContext);

                // clean up name
                baseName = getSanitizedName(baseName);

                // copy member variables if needed
                if (String.IsNullOrEmpty(NamingStringFormat))
                    NamingStringFormat = format;

                // NamingStringFormat keeps any value it already has; only the start flag follows
                // the preference on every call. Example: base "Rack unit" with upper case and no
                // spaces gives "RACKUNIT", and a format "{0}_{1}" starting at zero gives
                // "RACKUNIT_0".
                if (NamingStartAtZero != startFrom0)
                    NamingStartAtZero = startFrom0;

                // format string
                if (forceUpper)
                    baseName = baseName.ToUpper();

                if (removeSpaces)
                    baseName = baseName.Replace(" ", String.Empty);

                // finally
                baseName = String.Format(NamingStringFormat, baseName, (NamingStartAtZero ? 0 : 1));
            }

            return baseName;
        }
        protected override string getSanitizedName(string data)
        {
            return base.getSanitizedName(data);
        }
        IEnumerator IEnumerable.GetEnumerator()
        {
            // Non-generic enumeration walks the data list of atoms.
            return m_dataList.GetEnumerator();
        }
        #endregion
       



        public override bool CanMergeProperty(string name, ICommContext context)
        {
            // Hierarchy and editing links are never merged, so a merge cannot rewire parents or
            // children.
            return name != "ChildGeometries" && name != "GeometryParent" && name != "EditingChildGeometries" && name != "EditingGeometryParent" && name != "EditingGeometry" && base.CanMergeProperty(name, context);
        }
        [LaunchableMethod("Duplicate")]
        public override IGuidComm DuplicateForEditing(IContainerComm parent, IContainerComm infoRec,IReporter reporter, ICommContext context)
        {
            IGeometryComm copy = (IGeometryComm)base.DuplicateForEditing(parent, infoRec, reporter, context);
            // The editing copy records the original's children, parent and GUID in its Editing
            // fields so the edit can be matched back to the original.
            copy.EditingChildGeometries = ChildGeometries;
            copy.EditingGeometryParent = GeometryParent;
            copy.EditingGeometry = GUID;
            
            return copy;
        }
        [LaunchableMethod("Duplicate")]
        public override void UpdateFromEditor(IDocumentComm copy, IDocumentComm editor, ICommContext context)
        {
            IGeometryComm geo = (IGeometryComm)copy;
            List<string> old = StringUtilities.SplitByComma(geo.ChildGeometries);
            base.UpdateFromEditor(copy, editor, context);

            InvalidateLocalGeometry(context);
            InvalidateLocalChildGeometry(context);
            // Each child's current translation and size are snapshotted before Repair can clip or
            // move it.
            foreach (IGeometryComm child in GetGeometryChildren<IGeometryComm>(context))
            {
                child.OldTranslation.X.Value=(child.Transform.Translation.X.Value);
                child.OldTranslation.Y.Value=(child.Transform.Translation.Y.Value);
                child.OldTranslation.Z.Value=(child.Transform.Translation.Z.Value);
                child.OldSize.X.Value=(child.Size.X.Value);
                child.OldSize.Y.Value=(child.Size.Y.Value);
                child.OldSize.Z.Value=(child.Size.Z.Value);
            }
            Repair(context);
            RefreshObject(context);
            // The copy's editing fields are re-synced afterwards, since Repair may have changed
            // the child list or parent.
            geo.EditingChildGeometries = ChildGeometries;
            geo.EditingGeometryParent = GeometryParent;
            geo.EditingGeometry = GUID;
        }
        protected virtual void updateGeometryFollowingState(List<string> guids, string parent, ICommContext context)
        {
            // The parent object is looked up from the GUID held before the state change, and the
            // old child GUIDs go in as the container names to search; an empty list means this
            // object's own containers.
            RefreshGeometriesFromContainers(guids, GuidComm.GetGuid<IGeometryComm>(parent,context), context);
        }
        public override ICommBase GetDefaultCopy(bool includeChildren, IContainerComm recInfo, ICommContext context)
        {
            
            return base.GetDefaultCopy(includeChildren, recInfo, context);
        }
        [LaunchableMethod("Geometry")]
        public virtual List<IGeometryContainer> GetGeometryContainers(ICommContext context)
        {
            List<IGeometryContainer> all = new List<IGeometryContainer>();
            foreach (IGeometryContainer cont in GetCommChildContainers<IGeometryContainer>())
            {
                all.Add(cont);
            }

            return all;
        }
        [LaunchableMethod("Geometry")]
        public virtual void RefreshGeometriesFromContainers(List<IGeometryContainer> conts, IGeometryComm parent, ICommContext context)
        {
            // An empty list means this object's own geometry containers; only direct geometry
            // children of each container are added to parent, and AddChildGeometry skips ones
            // already listed.
            if (conts.Count == 0)
            {
                List<IGeometryContainer> sorted = GetCommChildContainers<IGeometryContainer>();
                foreach (IGeometryContainer container in sorted)
                {
                    foreach (IGeometryComm geom in container.GetCommChildren<IGeometryComm>(false))
                        parent.AddChildGeometry(geom.GUID);
                }

            }
            else
            {
                foreach (IGeometryContainer name in conts)
                {
                    // Null entries in the list are skipped.
                    if (name != null)
                    {
                        foreach (IGeometryComm geom in name.GetCommChildren<IGeometryComm>(false))
                            parent.AddChildGeometry(geom.GUID);

                    }
                }
            }
        }
        [LaunchableMethod("Geometry")]
        public virtual void RefreshGeometriesFromContainers(List<string> contNames, IGeometryComm parent, ICommContext context)
        {
            if (contNames.Count == 0)
            {
                List<IGeometryContainer> sorted = GetCommChildContainers<IGeometryContainer>();
                foreach (IGeometryContainer container in sorted)
                {
                    foreach (IGeometryComm geom in container.GetCommChildren<IGeometryComm>(false))
                        parent.AddChildGeometry(geom.GUID);
                }

            }
            else
            {
                foreach (string name in contNames)
                {
                    // Names that FindObject cannot resolve are skipped.
                    IGeometryContainer cont = FindObject<IGeometryContainer>(name, context);
                    if (cont != null)
                    {
                        foreach (IGeometryComm geom in cont.GetCommChildren<IGeometryComm>(false))
                            parent.AddChildGeometry(geom.GUID);

                    }
                }
            }
        }
        public virtual CBTriple<double> GetVisualTranslationOffset(ICommContext context)
        {
            // Zero in the base; getDisplayOffset reads it from the parent.
            return new CBTriple<double>(0, 0, 0);
        }
        public virtual CBPair<bool, CBTuple<CBTriple<double>>> GetSnapPreferencesValues(ICommContext context)
        {
            // Returns whether automatic snap is on, then precision and start offset per axis from
            // the "Graphics/Snap" preferences, with negative values raised to 0.
            IPreferencesComm prefs = (IPreferencesComm)context.CurrentApplication["Preferences"];
            bool b=prefs.GetPreferenceAsBool("Graphics/Snap", "Use Automatic Snap", context);
            double preX=Math.Max(0,prefs.GetPreferenceAsDouble("Graphics/Snap", "Snap To Precision X",context));
            double preY = Math.Max(0, prefs.GetPreferenceAsDouble("Graphics/Snap", "Snap To Precision Y", context));
            double preZ = Math.Max(0, prefs.GetPreferenceAsDouble("Graphics/Snap", "Snap To Precision Z", context));
                double offX = Math.Max(0, prefs.GetPreferenceAsDouble("Graphics/Snap", "Snap Start Offset X", context));
                double offY = Math.Max(0, prefs.GetPreferenceAsDouble("Graphics/Snap", "Snap Start Offset Y", context));
                double offZ = Math.Max(0, prefs.GetPreferenceAsDouble("Graphics/Snap", "Snap Start Offset Z", context));
                CBTriple<double> triple = new CBTriple<double>(offX, offY, offZ);
                return new CBPair<bool, CBTuple<CBTriple<double>>>(b, new CBTuple<CBTriple<double>>( new CBTriple<double>(preX, preY, preZ), triple));
        }
        public virtual CBPair<bool,bool> GetIsSnapEnabled(ICommContext context)
        {
            // First is whether snapping is effective, Second the preference switch as read.
            // AutoSnap alone gives (true, false); preference use with the switch on gives
            // (IsAutoSnap, true); with it off, or with both flags false, (false, false).
            CBPair<bool, bool> info = new CBPair<bool, bool>(false,false);
            if (IsAutoSnap || UsePreferencesForSnap)
            {
                if (UsePreferencesForSnap)
                {
                    IPreferencesComm prefs = (IPreferencesComm)context.CurrentApplication["Preferences"];
                     info.Second = prefs.GetPreferenceAsBool("Graphics/Snap", "Use Automatic Snap", context);
                    if(info.Second)
                        info.First = IsAutoSnap;
                }
                else
                    info.First = true;
            }
            return info;
        }

        public virtual void RefreshSnapInformation(ICommContext context)
        {
        }
        public virtual CBTriple<double> GetUpperLeftSnapPos( CBTriple<double> pos, bool byWeight, ICommContext context )
        {
            // Snaps each axis down to offset plus a whole number of steps. X with offset 1 and
            // step 2: 7.3 gives 1 + 3·2 = 7; with byWeight, 8.5 also floors to 7 but is 1.5 away,
            // more than half a step, so it moves up to 9.
            double vectx = pos.First;
            double vecty = pos.Second;
            double vectz = pos.Third;

            // With both snap flags false this freshly made triple is returned, not pos.
            CBTriple<double> retVal = new CBTriple<double>();
            
            if (IsAutoSnap || UsePreferencesForSnap)
            {
                double SnapPrecX = SnapSegmentSize.X.Value;
                double SnapPrecY = SnapSegmentSize.Y.Value;
                double SnapPrecZ = SnapSegmentSize.Z.Value;
                if (UsePreferencesForSnap)
                {
                    IPreferencesComm prefs = (IPreferencesComm)context.CurrentApplication["Preferences"];
                    bool b = prefs.GetPreferenceAsBool("Graphics/Snap", "Use Automatic Snap", context);
                    // With the preference switch off the caller's own pos object is returned
                    // unchanged.
                    if (!b)
                        return pos;
                    SnapPrecX = Math.Max(0, prefs.GetPreferenceAsDouble("Graphics/Snap", "Snap To Precision X", context));
                    SnapPrecY = Math.Max(0, prefs.GetPreferenceAsDouble("Graphics/Snap", "Snap To Precision Y", context));
                    SnapPrecZ = Math.Max(0, prefs.GetPreferenceAsDouble("Graphics/Snap", "Snap To Precision Z", context));
                }
                double offX = SnapStartOffset.X.Value;
                double offY = SnapStartOffset.Y.Value;
                double offZ = SnapStartOffset.Z.Value;


                if (AddParentToSnapOffset)
                {
                    IGeometryComm parent = GetGeometryParent(context);
                    if (parent != null)
                    {
                        offX += parent.SnapStartOffset.X.Value;
                        offY += parent.SnapStartOffset.Y.Value;
                        offZ += parent.SnapStartOffset.Z.Value;
                    }
                }
                double spaceToSnap = vectx - offX; 
                double spaceToSnapY = vecty - offY;
                double spaceToSnapZ = vectz - offZ;

                // A step within tolerance of 0 turns snapping off on that axis, and the coordinate
                // passes through: the offset is subtracted and then added back.
                bool noCheckX = NumericUtilities.CompareIsClose(SnapPrecX, 0);
                bool noCheckY = NumericUtilities.CompareIsClose(SnapPrecY, 0);
                bool noCheckZ = NumericUtilities.CompareIsClose(SnapPrecZ, 0);
                CBTriple<double> nSteps = new CBTriple<double>(noCheckX?0:Math.Floor(spaceToSnap / SnapPrecX)
                    ,noCheckY?0:Math.Floor(spaceToSnapY / SnapPrecY)
                    ,noCheckZ?0:Math.Floor(spaceToSnapZ / SnapPrecZ));
                retVal.First = noCheckX?spaceToSnap+offX:offX + nSteps.First * SnapPrecX;
                retVal.Second = noCheckY ? spaceToSnapY + offY : offY + nSteps.Second * SnapPrecY;
                retVal.Third = noCheckZ ? spaceToSnapZ + offZ : offZ + nSteps.Third * SnapPrecZ;
                if (byWeight)
                {
                        if (!noCheckX && Math.Abs(pos.First - retVal.First) > SnapPrecX * 0.5)
                            retVal.First += SnapPrecX;
                        if (!noCheckY &&  Math.Abs(pos.Second - retVal.Second) > SnapPrecY * 0.5)
                            retVal.Second += SnapPrecY;
                        if (!noCheckZ &&  Math.Abs(pos.Third - retVal.Third) > SnapPrecZ * 0.5)
                            retVal.Third += SnapPrecZ;
                }
            }
            return retVal;
        }
        [LaunchableMethod("Graphics")]
        public virtual CBTriple<double> GetSnapPosition(CBTriple<double> pos, bool weight, ICommContext context)
        {
            return GetUpperLeftSnapPos(pos, weight, context);
        }
        [LaunchableMethod("Graphics")]
        public virtual void PerformSnap(ICommContext context)
        {
            // The same two flags gate snapping here as in GetUpperLeftSnapPos.
            if (IsAutoSnap || UsePreferencesForSnap)
                peformSnap(context);
        }

        public override void PostMergeChildren(ICommBase from, DuplicationTypes dupType, DuplicationStatus status, IReporter reporter, ICommContext context)
        {
            base.PostMergeChildren(from, dupType, status, reporter, context);
            // The merge source is stamped with this object's children, parent and GUID in its
            // editing fields, as DuplicateForEditing does for a new copy.
            IGeometryComm copy = (IGeometryComm)from;
            copy.EditingChildGeometries = ChildGeometries;
            copy.EditingGeometryParent = GeometryParent;
            copy.EditingGeometry = GUID;
        }

        public override void PostMergeChild(ICommBase from, string childName, bool isNew, ICommContext context)
        {
            base.PostMergeChild(from, childName, isNew, context);
        }
        public virtual bool MoveOject(CBTriple<double> lowcorner, ICommContext context)
        {
            // Moves the box so its lower corner lands on lowcorner, axis by axis, skipping axes
            // already within tolerance: lower X 3 and target 5 give a difference of -2, and
            // subtracting it adds 2 to translation X.
            CBTuple<DoubleTriple> posBounds = GetBounds(context);
            CBTriple<double> box_position = new CBTriple<double>(posBounds.First.X, posBounds.First.Y, posBounds.First.Z);
            bool changes = false;
            if (!NumericUtilities.CompareIsClose(box_position.First, lowcorner.First))
            {
                double difference = box_position.First - lowcorner.First;
                Transform.Translation.X.Value-=difference;
                changes = true;
            }
            if (!NumericUtilities.CompareIsClose(box_position.Second,lowcorner.Second))
            {
                double difference = box_position.Second - lowcorner.Second;
                Transform.Translation.Y.Value -= difference;
                changes = true;
            }
            if (!NumericUtilities.CompareIsClose(box_position.Third,lowcorner.Third))
            {
                double difference = box_position.Third - lowcorner.Third;
                Transform.Translation.Z.Value -= difference;
                changes = true;
            }
            // The bounds from before the move are passed on, so the refresh sees the original box.
            if(changes==true)
                positionOrSizeHasChanged(posBounds, context);
            return changes;
        }

        protected virtual CBTriple<double> getDisplayOffset(ICommContext context)
        {
            // Zero without a resolvable parent; otherwise the parent's visual offset, which is
            // zero in the base class.
            IGeometryComm parent = GetGeometryParent(context);
            if (parent != null)
                return parent.GetVisualTranslationOffset(context);
            return new CBTriple<double>(0, 0, 0);
        }

        public override void PostMergeProperties(ICommBase from, MergeTypes mergeType, ICommContext context)
        {
            
            base.PostMergeProperties(from, mergeType, context);
        }

        public override void PostDuplicate(ICommBase from, DuplicationTypes dupType, DuplicationStatus dupStatus, IReporter reporter, ICommContext context)
        {
            base.PostDuplicate(from, dupType, dupStatus, reporter, context);
            IGeometryComm sourceGeom=from as IGeometryComm;
            // Nothing more happens unless the source is a geometry and the status is Original.
            if (sourceGeom == null || dupStatus!= DuplicationStatus.Original)
                return;
        
            if (Parent is IGeometryContainer)
            {
                
                // Walks up through nested geometry containers to the first ancestor that is not
                // one, or is a geometry document; a document is replaced by its root.
                IContainerComm check=Parent;
                while (check is IGeometryContainer && !(check is IGeometryDocument))
                    check = check.Parent;
                if (check is IGeometryDocument)
                    check = ((IRootDocumentComm)check).GetRoot(context);

                if (check is IGeometryComm)
                {

                    IGeometryComm geoC = (IGeometryComm)check;
                    string oldParent = sourceGeom.GeometryParent;
                    // The copy takes the source's place in the root's child list.
                    // RemoveChildGeometry clears the source's parent when it pointed at the root,
                    // so the old value is written back afterwards.
                    geoC.RemoveChildGeometry(sourceGeom.GUID);
                    geoC.AddChildGeometry(GUID);
                    GeometryParent = geoC.GUID;
                    sourceGeom.GeometryParent = oldParent;
                }
                // Invalidation is cleared whenever the comm parent is a geometry container, even
                // when no geometric root was found.
                m_invalidateAllLocalGraphicsObjects = false;
                m_invalidateAllLocalColoringGraphicsObjects = false;
                m_graphObjectsColorInvalidated.Clear();
                m_graphObjectsInvalidated.Clear();
            }
        }

        public override void NotifyContainerChange(string change, object info)
        {
            // Only a rename of a geometry triggers work: that geometry is refreshed in the current
            // context.
            if(change=="Renamed" && info is IGeometryComm)
            {
                ((IGeometryComm)info).RefreshObject(CurrentContext);
                
            }
        }
        [LaunchableMethod("Graphics")]
        public static void DoPlacementAdjustmentManual(ObjectInsertPlacementAdjustment insertMtd, CBTriplet<double, double, double> position, CBTriplet<double, double, double> center, CBTriplet<double, double, double> size, List<IGeometryComm> objs, bool ignoreY, ICommContext context)
        {
            CBTriple<double> newPosition = new CBTriple<double>(), newCenter = new CBTriple<double>();
            // Each case adds the same term to position and center, so the shift applied below is
            // position minus center on each axis: position X 10 and center X 4 move every object
            // by +6 in X.
            switch (insertMtd)
            {
                case ObjectInsertPlacementAdjustment.Center:
                    newPosition.First = position.First;
                    newPosition.Second = position.Second;
                    newPosition.Third = position.Third;
                    newCenter.First = center.First;
                    newCenter.Second = center.Second;
                    newCenter.Third = center.Third;
                    break;
                case ObjectInsertPlacementAdjustment.UpperLeft:
                    newPosition.First = position.First + size.First * 0.5;
                    newPosition.Second = position.Second;
                    newPosition.Third = position.Third + size.Third * 0.5;
                    newCenter.First = center.First + size.First * 0.5;
                    newCenter.Second = center.Second;
                    newCenter.Third = center.Third + size.Third * 0.5;
                    break;
                case ObjectInsertPlacementAdjustment.BottomLeft:
                    newPosition.First = position.First + size.First * 0.5;
                    newPosition.Second = position.Second;
                    newPosition.Third = position.Third - size.Third * 0.5;
                    newCenter.First = center.First + size.First * 0.5;
                    newCenter.Second = center.Second;
                    newCenter.Third = center.Third - size.Third * 0.5;
                    break;
                case ObjectInsertPlacementAdjustment.CenterLeft:
                    newPosition.First = position.First + size.First * 0.5;
                    newPosition.Second = position.Second;
                    newPosition.Third = position.Third;
                    newCenter.First = center.First + size.First * 0.5;
                    newCenter.Second = center.Second;
                    newCenter.Third = center.Third;
                    break;
                case ObjectInsertPlacementAdjustment.CenterRight:
                    newPosition.First = position.First - size.First * 0.5;
                    newPosition.Second = position.Second;
                    newPosition.Third = position.Third;
                    newCenter.First = center.First - size.First * 0.5;
                    newCenter.Second = center.Second;
                    newCenter.Third = center.Third;
                    break;
                case ObjectInsertPlacementAdjustment.LowerMiddle:
                    newPosition.First = position.First;
                    newPosition.Second = position.Second;
                    newPosition.Third = position.Third - size.Third * 0.5;
                    newCenter.First = center.First;
                    newCenter.Second = center.Second;
                    newCenter.Third = center.Third - size.Third * 0.5;
                    break;
                case ObjectInsertPlacementAdjustment.LowerRight:
                    newPosition.First = position.First - size.First * 0.5;
                    newPosition.Second = position.Second;
                    newPosition.Third = position.Third - size.Third * 0.5;
                    newCenter.First = center.First - size.First * 0.5;
                    newCenter.Second = center.Second;
                    newCenter.Third = center.Third - size.Third * 0.5;
                    break;
                case ObjectInsertPlacementAdjustment.UpperMiddle:
                    newPosition.First = position.First + size.First * 0.5;
                    newPosition.Second = position.Second;
                    newPosition.Third = position.Third;
                    newCenter.First = center.First + size.First * 0.5;
                    newCenter.Second = center.Second;
                    newCenter.Third = center.Third;
                    break;
                case ObjectInsertPlacementAdjustment.UpperRight:
                    newPosition.First = position.First - size.First * 0.5;
                    newPosition.Second = position.Second;
                    newPosition.Third = position.Third + size.Third * 0.5;
                    newCenter.First = center.First - size.First * 0.5;
                    newCenter.Second = center.Second;
                    newCenter.Third = center.Third + size.Third * 0.5;
                    break;
                default:
                    newPosition.First = position.First;
                    newPosition.Second = position.Second;
                    newPosition.Third = position.Third;
                    newCenter.First = center.First;
                    newCenter.Second = center.Second;
                    newCenter.Third = center.Third;
                    break;

            }
            foreach (IGeometryComm obj in objs)
            {
                // Old translation is captured before the shift; Y is left alone when ignoreY is
                // set, and each object then updates its child locations.
                obj.OldTranslation.X.Value=(obj.Transform.Translation.X.Value);
                obj.OldTranslation.Y.Value=(obj.Transform.Translation.Y.Value);
                obj.OldTranslation.Z.Value=(obj.Transform.Translation.Z.Value);
                obj.Transform.Translation.X.Value +=newPosition.First - newCenter.First;
                if(!ignoreY)
                    obj.Transform.Translation.Y.Value += newPosition.Second -newCenter.Second ;
                obj.Transform.Translation.Z.Value +=newPosition.Third - newCenter.Third;
                obj.RefreshChildLocations(context);
                
            }
        }
        [LaunchableMethod("Graphics")]
        public virtual void DoPlacementReadjustment(ObjectInsertPlacementAdjustment insertMtd, CBTriplet<double, double, double> position, bool ignoreY, ICommContext context)
        {
            // position is the anchor named by insertMtd and translation is the box center, so half
            // the size is added or subtracted: UpperLeft at X 0, Z 0 with size X 4 and Z 2 puts
            // the center at X 2, Z 1. Unknown modes put the center on position.
            switch (insertMtd)
            {
                case ObjectInsertPlacementAdjustment.Center:
                    this.Transform.Translation.X.Value =(position.First);
                    if(!ignoreY)
                        this.Transform.Translation.Y.Value =(position.Second);
                    this.Transform.Translation.Z.Value =(position.Third);
                    break;
                case ObjectInsertPlacementAdjustment.UpperLeft:
                    this.Transform.Translation.X.Value =(position.First + this.Size.X.Value * 0.5);
                    if(!ignoreY)
                        this.Transform.Translation.Y.Value =(position.Second);
                    this.Transform.Translation.Z.Value =(position.Third + this.Size.Z.Value * 0.5);
                    break;
                case ObjectInsertPlacementAdjustment.BottomLeft:
                    this.Transform.Translation.X.Value=(position.First + this.Size.X.Value * 0.5);
                    if(!ignoreY)
                        this.Transform.Translation.Y.Value =(position.Second);
                    this.Transform.Translation.Z.Value =(position.Third - this.Size.Z.Value * 0.5);
                    break;
                case ObjectInsertPlacementAdjustment.CenterLeft:
                    this.Transform.Translation.X.Value =(position.First + this.Size.X.Value * 0.5);
                    if(!ignoreY)
                        this.Transform.Translation.Y.Value =(position.Second);
                    this.Transform.Translation.Z.Value =(position.Third);
                    break;
                case ObjectInsertPlacementAdjustment.CenterRight:
                    this.Transform.Translation.X.Value =(position.First - this.Size.X.Value * 0.5);
                    if(!ignoreY)
                        this.Transform.Translation.Y.Value =(position.Second);
                    this.Transform.Translation.Z.Value =(position.Third);
                    break;
                case ObjectInsertPlacementAdjustment.LowerMiddle:
                    this.Transform.Translation.X.Value =(position.First);
                    if(!ignoreY)
                        this.Transform.Translation.Y.Value =(position.Second);
                    this.Transform.Translation.Z.Value =(position.Third - this.Size.Z.Value * 0.5);
                    break;
                case ObjectInsertPlacementAdjustment.LowerRight:
                    this.Transform.Translation.X.Value=(position.First - this.Size.X.Value * 0.5);
                    if(!ignoreY)
                        this.Transform.Translation.Y.Value =(position.Second);
                    this.Transform.Translation.Z.Value =(position.Third - this.Size.Z.Value * 0.5);
                    break;
                case ObjectInsertPlacementAdjustment.UpperMiddle:
                    this.Transform.Translation.X.Value =(position.First + this.Size.X.Value * 0.5);
                    if(!ignoreY)
                        this.Transform.Translation.Y.Value = (position.Second);
                    this.Transform.Translation.Z.Value = (position.Third);
                    break;
                case ObjectInsertPlacementAdjustment.UpperRight:
                    this.Transform.Translation.X.Value =(position.First - this.Size.X.Value * 0.5);
                    if(!ignoreY)
                        this.Transform.Translation.Y.Value = (position.Second);
                    this.Transform.Translation.Z.Value = (position.Third + this.Size.Z.Value * 0.5);
                    break;
                default:
                    this.Transform.Translation.X.Value =(position.First);
                    if(!ignoreY)
                        this.Transform.Translation.Y.Value = (position.Second);
                    this.Transform.Translation.Z.Value = (position.Third);
                    break;
            }
        }
        protected virtual void peformSnap(ICommContext context)
        {
            // Snaps the lower corner with byWeight on and moves only if a coordinate differs by
            // exact comparison; MoveOject then skips axes within tolerance.
            CBTuple<DoubleTriple> bounds = GetBounds(context);
            CBTriple<double> org = new CBTriple<double>(bounds.First.X, bounds.First.Y, bounds.First.Z);
            CBTriple<double> binOrg = GetSnapPosition(org, true, context);
            if (binOrg.First != bounds.First.First || binOrg.Second != bounds.First.Second
                    || binOrg.Third != bounds.First.Third)
            {
                MoveOject(binOrg, context);
            }
        }
        [LaunchableMethod("Graphics")]
        public virtual void RefreshChildLocations(ICommContext context)
        {

        }
        [LaunchableMethod("Graphics")]
        public virtual void UpdateBounds(ICommContext context)
        {
            // Fits this box around its children: a child extent of 2..8 on X gives size 6 and
            // center 5. The base getChildrenBoundingBox throws NotImplementedException, so this
            // works only on subclasses that override it; the out values replace these starting
            // extremes.
            double minX = double.MaxValue;
            double minY = double.MaxValue;
            double minZ = double.MaxValue;
            double maxX = double.MinValue;
            double maxY = double.MinValue;
            double maxZ = double.MinValue;
            getChildrenBoundingBox(out minX, out minY, out minZ, out maxX, out maxY, out maxZ);
            Size.X.Value = maxX - minX;
            Size.Y.Value = maxY - minY;
            Size.Z.Value = maxZ - minZ;
            Transform.Translation.X.Value = minX + Size.X.Value * 0.5;
            Transform.Translation.Y.Value = minY + Size.Y.Value * 0.5;
            Transform.Translation.Z.Value = minZ + Size.Z.Value * 0.5;
        }
        protected virtual void getChildrenBoundingBox(out double minX, out double minY, out double minZ, out double maxX, out double maxY, out double maxZ)
        {
            throw new NotImplementedException();
        }
        protected virtual List<IGeometryComm> getGeometryC(out double minX, out double minY, out double minZ, out double maxX, out double maxY, out double maxZ)
        {
            throw new NotImplementedException();
        }
    }
}

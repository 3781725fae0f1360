/*
 * Keeps a scene graph of nodes in memory, each with a handle, transform, colour, visibility and
 * group, and records every change in a pending-change set for each attached viewport; Drain later
 * turns those sets into JSON ops. Public calls run their body under one scene lock through Run,
 * which queues document events and sets the notify flag. Fire then runs outside the lock: it calls
 * the viewport notify callbacks and raises the queued events, so handlers can call back into the
 * engine. Nodes are looked up by string id or by integer handle, and the parent stack decides
 * where new objects attach. Selection, grouping, alignment, gap closing, picking and bounds
 * queries all use the world matrices that UpdateWorldTree keeps current. A viewport calls Attach,
 * calls Drain whenever it is notified, and calls Detach when done.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using Welvoro.Graphics.Base;
using Welvoro.Graphics.Interfaces;
using Drawing = System.Drawing;

namespace Welvoro.Graphics.Web
{
    /// <summary>
    /// Managed scene engine: the scene graph lives in <see cref="Node"/> objects.
    ///
    /// Viewports attach and pull JSON batches (<see cref="Drain"/>).
    /// Synchronisation is scene-wide: every viewport receives every change.
    ///
    /// Picking, selection and transformed bounds are computed here, in managed code.
    /// </summary>
    public sealed class WebGraphicsEngine : IGraphicsEngineWithEvents
    {
        /// <summary>
        /// Captured at construction; PostTransformed posts ObjectTransformed here, or to the thread
        /// pool when it is null.
        /// </summary>
        private readonly SynchronizationContext context;
        /// <summary>
        /// Guards all scene, selection, view and event state below; every public entry point takes
        /// it directly or through Run.
        /// </summary>
        private readonly object sync = new object();
        /// <summary>
        /// Separate from sync: this outer lock is taken only by AcquireLock and released only by
        /// ReleaseLock, never by the engine's own scene methods.
        /// </summary>
        private readonly Mutex userLock = new Mutex();

        /// <summary>
        /// byId and byHandle hold the same live nodes; Create adds to both, and RemoveTree and
        /// DeleteAll remove from both.
        /// </summary>
        private readonly Dictionary<string, Node> byId = new Dictionary<string, Node>(StringComparer.Ordinal);
        private readonly Dictionary<int, Node> byHandle = new Dictionary<int, Node>();
        /// <summary>
        /// Geometry shared between created objects and passed to Geometry.Build; only DeleteAll
        /// empties it.
        /// </summary>
        private readonly Dictionary<string, MeshData> geoCache = new Dictionary<string, MeshData>(StringComparer.Ordinal);
        /// <summary>
        /// Ids of the parents for new objects; the empty string at the bottom stands for top level,
        /// and StackParent then returns null.
        /// </summary>
        private readonly Stack<string> parents = new Stack<string>();
        /// <summary>
        /// Kept in step with selSet: the list keeps selection order for events and sel ops, and the
        /// set gives fast membership tests.
        /// </summary>
        private readonly List<Node> selected = new List<Node>();
        private readonly HashSet<Node> selSet = new HashSet<Node>();

        /// <summary>
        /// One pending-change record per attached viewport; each Mark helper writes to all of them.
        /// </summary>
        private readonly List<ViewSync> views = new List<ViewSync>();
        /// <summary>
        /// Document events queued under the lock; Fire empties the list.
        /// </summary>
        private readonly List<KeyValuePair<Ev, string>> events = new List<KeyValuePair<Ev, string>>();

        /// <summary>
        /// Node handles start at 16 and only grow, so no node ever has handle 1 or 2, the values
        /// RootNode and SceneRoot return.
        /// </summary>
        private int nextHandle = 16;
        /// <summary>
        /// Last group number handed out; GroupSelected increments it, and DeleteAll does not reset
        /// it.
        /// </summary>
        private int groupSeq;
        private bool showNames;
        private bool locked;
        /// <summary>
        /// Set when some viewport has new pending work; Fire clears it and calls each viewport's
        /// Notify.
        /// </summary>
        private bool notify;

        /// <summary>
        /// Kinds of queued document events; Fire maps each kind to one public event.
        /// </summary>
        private enum Ev
        {
            Selected,
            Deselected,
            Deleted,
            Transformed,
            Changed,
            New
        }

        public WebGraphicsEngine()
        {
            // Null when the constructing thread has no synchronisation context installed.
            context = SynchronizationContext.Current;
            ThreadSafe = true;
            // Sentinel entry: objects created before any PushObject attach at top level.
            parents.Push(string.Empty);
        }

        public event GraphicsEventHandler ObjectSelected;
        public event GraphicsEventHandler ObjectDeselected;
        public event GraphicsEventHandler ObjectDeleted;
        public event SceneChangeEventHandler SceneChanged;
        public event SceneChangeEventHandler NewScene;
        public event GraphicsEventHandler ObjectTransformed;

        public bool ThreadSafe { get; set; }
        public bool Locked => locked;
        /// <summary>
        /// Neither value is ever a node handle, so Find on them returns null and GetID returns an
        /// empty string.
        /// </summary>
        public IntPtr RootNode => new IntPtr(1);
        public IntPtr SceneRoot => new IntPtr(2);

        public bool ShowNames
        {
            get => showNames;
            // Runs under the scene lock; when the value is unchanged it returns early, so no
            // viewport work or event is queued.
            set => Run(delegate
            {
                if (showNames == value)
                    return;
                showNames = value;
                // Each viewport gets a view op carrying the new flag on its next Drain.
                foreach (ViewSync s in views)
                    s.Names = true;
                notify = true;
                Raise(Ev.Changed);
            });
        }

        public void Initialize() { }

        /// <summary>
        /// Waits for the user mutex for up to timeout milliseconds; with ThreadSafe off it succeeds
        /// at once without locking. After a successful wait, Locked reports true until ReleaseLock.
        /// </summary>
        public bool AcquireLock(int timeout)
        {
            if (!ThreadSafe)
                return true;
            if (userLock.WaitOne(timeout))
            {
                locked = true;
                return true;
            }
            return false;
        }

        public void ReleaseLock()
        {
            // Mutex ownership is per thread, so ReleaseLock has to run on the thread whose
            // AcquireLock succeeded, otherwise ReleaseMutex throws.
            if (ThreadSafe)
            {
                userLock.ReleaseMutex();
                locked = false;
            }
        }

        // --- plumbing -------------------------------------------------------

        private void Run(Action body)
        {
            // The body runs with the scene lock held; the events it queued through Raise, and any
            // notify flag it set, are delivered by Fire after the lock is released.
            lock (sync)
            {
                body();
            }
            Fire();
        }

        /// <summary>
        /// Same pattern as Run(Action), but the body's result is returned after Fire has delivered
        /// its events.
        /// </summary>
        private T Run<T>(Func<T> body)
        {
            T result;
            lock (sync)
            {
                result = body();
            }
            Fire();
            return result;
        }

        /// <summary>
        /// Document events are queued and fired after releasing the scene lock:
        /// subscribers are free to call back in.
        /// </summary>
        private void Raise(Ev e, string id = null)
        {
            // Every caller already holds sync, so the shared list needs no lock of its own.
            events.Add(new KeyValuePair<Ev, string>(e, id));
        }

        private void Fire()
        {
            // Takes a snapshot of the queued events and the notify callbacks under the lock, then
            // invokes both outside it: notify callbacks first, then events in the order they were
            // raised.
            KeyValuePair<Ev, string>[] evs = null;
            Action[] notified = null;
            lock (sync)
            {
                if (events.Count > 0)
                {
                    evs = events.ToArray();
                    events.Clear();
                }
                if (notify)
                {
                    notify = false;
                    notified = new Action[views.Count];
                    for (int i = 0; i < views.Count; i++)
                        notified[i] = views[i].Notify;
                }
            }

            // A callback may be null when a viewport attached without one.
            if (notified != null)
                foreach (Action n in notified)
                    n?.Invoke();

            if (evs == null)
                return;
            foreach (KeyValuePair<Ev, string> kv in evs)
            {
                switch (kv.Key)
                {
                    case Ev.Selected: ObjectSelected?.Invoke(kv.Value); break;
                    case Ev.Deselected: ObjectDeselected?.Invoke(kv.Value); break;
                    case Ev.Deleted: ObjectDeleted?.Invoke(kv.Value); break;
                    case Ev.Transformed: ObjectTransformed?.Invoke(kv.Value); break;
                    case Ev.Changed: SceneChanged?.Invoke(); break;
                    case Ev.New: NewScene?.Invoke(); break;
                }
            }
        }

        // --- scene graph ----------------------------------------------------

        private void MarkAdd(Node n)
        {
            // Queues n for a full add op on every viewport; notify is set only when a viewport
            // exists, so a scene with no views never triggers callbacks.
            foreach (ViewSync s in views)
                s.Add.Add(n);
            notify |= views.Count > 0;
        }

        /// <summary>
        /// Queues n and every descendant as separate add ops.
        /// </summary>
        private void MarkAddTree(Node n)
        {
            MarkAdd(n);
            foreach (Node c in n.Children)
                MarkAddTree(c);
        }

        /// <summary>
        /// Asks every viewport for a fresh sel op that lists the whole current selection.
        /// </summary>
        private void MarkSel()
        {
            foreach (ViewSync s in views)
                s.Sel = true;
            notify |= views.Count > 0;
        }

        /// <summary>
        /// Adds n to one per-viewport set picked by the selector, such as Mat, Col or Vis; because
        /// each set is a HashSet, a node is queued once however often it changes before a Drain.
        /// </summary>
        private void Mark(Node n, Func<ViewSync, HashSet<Node>> set)
        {
            foreach (ViewSync s in views)
                set(s).Add(n);
            notify |= views.Count > 0;
        }

        /// <summary>
        /// A change to one node's Visible flag is re-sent as vis ops for its whole subtree.
        /// </summary>
        private void MarkVisTree(Node n)
        {
            Mark(n, s => s.Vis);
            foreach (Node c in n.Children)
                MarkVisTree(c);
        }

        /// <summary>
        /// Recompute world matrices depth-first, so every child is derived from
        /// the parent's final transform exactly once.
        /// </summary>
        private void UpdateWorldTree(Node n)
        {
            // Every node whose world matrix is recomputed also gets a mat op queued for each
            // viewport.
            n.UpdateWorld();
            Mark(n, s => s.Mat);
            foreach (Node c in n.Children)
                UpdateWorldTree(c);
        }

        /// <summary>
        /// The new object attaches under the id on top of the parent stack, or at top level.
        /// </summary>
        public bool CreateObject(string id, GraphicsObject go)
        {
            return Run(() => Create(id, go, StackParent()));
        }

        public bool CreateObject(string id, GraphicsObject go, bool set_as_parent)
        {
            // With set_as_parent, id is pushed, so later creations nest under it until PopParent.
            return Run(() =>
            {
                bool ok = Create(id, go, StackParent());
                if (set_as_parent)
                    parents.Push(id);
                return ok;
            });
        }

        public void PushObject(string id, GraphicsObject go)
        {
            // Objects created after this attach under id; if no node has that id, StackParent
            // returns null and they go to top level.
            lock (sync)
            {
                parents.Push(id);
            }
        }

        public bool PopParent()
        {
            lock (sync)
            {
                // This can also pop the empty-string sentinel; an empty stack also means top
                // level, and false is returned only when the stack was already empty.
                if (parents.Count > 0)
                {
                    parents.Pop();
                    return true;
                }
                return false;
            }
        }

        private Node StackParent()
        {
            if (parents.Count == 0 || parents.Peek().Length == 0)
                return null;
            return Find(parents.Peek());
        }

        private Node Find(string id)
        {
            return id != null && byId.TryGetValue(id, out Node n) ? n : null;
        }

        private Node Find(IntPtr h)
        {
            return byHandle.TryGetValue((int)h.ToInt64(), out Node n) ? n : null;
        }

        /// <summary>
        /// A null vector falls back to the given default, so a missing translation means zero and a
        /// missing scale means one.
        /// </summary>
        private static V3 V(Vec3<double> v, V3 fallback) => v != null ? new V3(v.X, v.Y, v.Z) : fallback;

        private static float[] Paint(Color c, bool sort)
        {
            // Pure black is lifted to 0.2 grey on each colour channel, e.g. (0,0,0,0.5) becomes
            // (0.2,0.2,0.2,0.5); with sort false, alpha is forced to 1, so the object draws
            // opaque.
            float[] rgba = Geometry.Rgba(c);
            if (rgba[0] == 0f && rgba[1] == 0f && rgba[2] == 0f)
                rgba[0] = rgba[1] = rgba[2] = 0.2f;
            if (!sort)
                rgba[3] = 1f;
            return rgba;
        }

        private bool Create(string id, GraphicsObject go, Node parent)
        {
            // The caller must hold sync. Create builds the shape, registers the node in both maps
            // and under its parent, queues it for every viewport, then recurses into the children.
            // Each child id is the parent id with the child index appended: children of "box"
            // become "box0", "box1", and so on.
            if (byId.ContainsKey(id))
                throw new Exception("Attempted to create graphics object with duplicate GUID");

            Shape shape = Geometry.Build(go, geoCache);
            // When the shape fails to build, false is returned before the node is registered
            // anywhere.
            if (shape == null)
                return false;

            // Rotation is read as angle W about axis (X, Y, Z) and combined with the shape's Fixed
            // attitude; a null rotation leaves only that fixed attitude.
            Vec4<double> r = go.Rotation;
            var node = new Node
            {
                Id = id,
                Handle = nextHandle++,
                Parent = parent,
                Shape = shape,
                Name = go.Name,
                TextFaces = go.TextFaces,
                Selectable = go.Selectable,
                Pos = V(go.Translation, V3.Zero),
                Scl = V(go.Scale, V3.One),
                Att = Quat.OsgMul(shape.Fixed, r != null ? Quat.AxisAngle(r.W, new V3(r.X, r.Y, r.Z)) : Quat.Identity),
                Color = Paint(go.Color, go.SortTransparent),
                Scribe = go.Scribe ? Geometry.Rgba(go.ScribeColor) : null
            };

            // Each part matrix combines the shape's Pre matrix with the part's own matrix, and
            // null stands for none on either side. When both are null, PartM stays null and
            // WriteAdd sends no m for that part.
            node.PartM = new double[shape.Parts.Count][];
            for (int i = 0; i < shape.Parts.Count; i++)
            {
                double[] own = shape.Parts[i].M;
                node.PartM[i] = shape.Pre == null ? own : (own == null ? shape.Pre : Mat.Mul(shape.Pre, own));
            }

            // World is computed once here; later edits recompute it through UpdateWorldTree.
            node.UpdateWorld();

            byId[id] = node;
            byHandle[node.Handle] = node;
            // A null parent makes the node top level.
            parent?.Children.Add(node);

            MarkAdd(node);
            for (int i = 0; i < go.ChildCount; i++)
                Create(id + i, go.GetChild(i), node);
            // SceneChanged is raised once for each created node, children included.
            Raise(Ev.Changed);
            return true;
        }

        public bool Update(string id, GraphicsObject go)
        {
            // This runs as two separate locked calls, so events from the delete fire before the
            // create runs. The object comes back with a new handle, and viewports receive a del
            // followed by an add.
            Delete(id);
            return CreateObject(id, go);
        }

        public bool Delete(string id)
        {
            return Run(() => DeleteNode(Find(id)));
        }

        private bool DeleteNode(Node n)
        {
            // Nodes with Alive false return false. Deleting a node that is already gone is
            // therefore a no-op, e.g. a child removed earlier along with its deleted parent in
            // DeleteSelected.
            if (n == null || !n.Alive)
                return false;
            n.Parent?.Children.Remove(n);
            // Only n itself leaves the selection; MarkSel then re-sends the selection to every
            // viewport.
            if (selSet.Remove(n))
                selected.Remove(n);
            RemoveTree(n);
            MarkSel();
            return true;
        }

        private void RemoveTree(Node n)
        {
            // Alive false makes Drain skip this node's queued mat, col, vis and sc entries, and
            // makes DeleteNode ignore it later.
            n.Alive = false;
            byId.Remove(n.Id);
            byHandle.Remove(n.Handle);
            foreach (ViewSync s in views)
            {
                // A node still waiting in Add may already have been sent to this viewport (it can be
                // re-queued), so it is dropped from Add and a "del" op is always queued.
                s.Add.Remove(n);
                s.Del.Add(n.Handle);
            }
            notify |= views.Count > 0;
            // Each node in the subtree raises its own Deleted event, parent first.
            Raise(Ev.Deleted, n.Id);
            foreach (Node c in n.Children)
                RemoveTree(c);
        }

        public bool DeleteSelected()
        {
            return Run(() =>
            {
                if (selected.Count == 0)
                    return false;
                // A copy is iterated because DeleteNode changes selected; true is returned
                // whenever something was selected.
                foreach (Node n in selected.ToArray())
                    DeleteNode(n);
                return true;
            });
        }

        public bool DeleteAll()
        {
            // Resets the scene without per-node del ops. Every viewport gets a clr op and a fresh
            // sel op, and its sent-geometry set is emptied, so geometry is sent again with later
            // adds. No document events are raised.
            lock (sync)
            {
                // Marked dead, so any reference still held elsewhere reads as removed.
                foreach (Node n in byId.Values)
                    n.Alive = false;
                byId.Clear();
                byHandle.Clear();
                selected.Clear();
                selSet.Clear();
                parents.Clear();
                // The sentinel is restored, so new objects start at top level again.
                parents.Push(string.Empty);
                geoCache.Clear();

                foreach (ViewSync s in views)
                {
                    s.Clear = true;
                    s.Add.Clear();
                    s.Mat.Clear();
                    s.Col.Clear();
                    s.Vis.Clear();
                    s.Sc.Clear();
                    s.Del.Clear();
                    s.SentGeos.Clear();
                    s.Sel = true;
                }
                notify |= views.Count > 0;
            }
            Fire();
            return true;
        }

        public bool ObjectExists(string id)
        {
            lock (sync)
                return Find(id) != null;
        }

        public string GetID(IntPtr obj)
        {
            lock (sync)
            {
                Node n = Find(obj);
                // Unknown handles, including RootNode and SceneRoot, give an empty string.
                return n != null ? n.Id : "";
            }
        }

        internal IntPtr GetHandle(string id)
        {
            lock (sync)
            {
                Node n = Find(id);
                // Unknown ids give IntPtr.Zero.
                return n != null ? new IntPtr(n.Handle) : IntPtr.Zero;
            }
        }

        public void FinishScene()
        {
            // Only raises NewScene, after the lock is released.
            Run(() => Raise(Ev.New));
        }

        public void ExportScene(string filename)
        {
            throw new NotSupportedException("Scene export was an OpenSceneGraph feature and is no longer available.");
        }

        private IEnumerable<Node> UnitOf(Node top)
        {
            // Group 0 means ungrouped, so the unit is the node alone; otherwise the unit is every
            // top-level node with the same group number, found by scanning all nodes.
            if (top.Group == 0)
            {
                yield return top;
                yield break;
            }
            foreach (Node n in byId.Values)
            {
                if (n.Parent == null && n.Group == top.Group)
                    yield return n;
            }
        }

        /// <summary>
        /// A node can be selected only if both it and its direct parent are selectable.
        /// </summary>
        private static bool CanSelect(Node n) => n.Selectable && (n.Parent == null || n.Parent.Selectable);

        private void SelectionChanged(List<Node> removed, List<Node> added)
        {
            // Deselected events are queued before Selected ones; an empty change queues nothing
            // and leaves viewports untouched.
            if (removed != null)
                foreach (Node n in removed)
                    Raise(Ev.Deselected, n.Id);
            if (added != null)
                foreach (Node n in added)
                    Raise(Ev.Selected, n.Id);
            if ((removed?.Count ?? 0) + (added?.Count ?? 0) > 0)
            {
                MarkSel();
                Raise(Ev.Changed);
            }
        }

        private bool SelectNode(Node n)
        {
            // Selection is held on Top, not on n, and extends to Top's whole group. Selecting a
            // unit that is already selected returns false and raises no events.
            if (n == null || !CanSelect(n))
                return false;
            Node top = n.Top;
            if (selSet.Contains(top))
                return false;
            var added = new List<Node>();
            foreach (Node m in UnitOf(top))
            {
                if (selSet.Add(m))
                {
                    selected.Add(m);
                    added.Add(m);
                }
            }
            SelectionChanged(null, added);
            return true;
        }

        private bool DeselectNode(Node n)
        {
            // Works like SelectNode but skips the CanSelect check, so a unit can still be
            // deselected after it has become unselectable.
            if (n == null)
                return false;
            Node top = n.Top;
            if (!selSet.Contains(top))
                return false;
            var removed = new List<Node>();
            foreach (Node m in UnitOf(top))
            {
                if (selSet.Remove(m))
                {
                    selected.Remove(m);
                    removed.Add(m);
                }
            }
            SelectionChanged(removed, null);
            return true;
        }

        private bool ToggleNode(Node n)
        {
            if (n == null)
                return false;
            // Membership of n.Top decides whether this deselects or selects.
            return selSet.Contains(n.Top) ? DeselectNode(n) : SelectNode(n);
        }

        public bool Select(string id)
        {
            return Run(() => SelectNode(Find(id)));
        }

        public bool Select(IntPtr obj)
        {
            return Run(() => SelectNode(Find(obj)));
        }

        public bool Deselect(string id)
        {
            return Run(() => DeselectNode(Find(id)));
        }

        public bool Deselect(IntPtr obj)
        {
            return Run(() => DeselectNode(Find(obj)));
        }

        public bool ToggleSelect(string id)
        {
            return Run(() => ToggleNode(Find(id)));
        }

        public bool ToggleSelect(IntPtr obj)
        {
            return Run(() => ToggleNode(Find(obj)));
        }

        public void DeselectAll()
        {
            Run(DeselectAllLocked);
        }

        private void DeselectAllLocked()
        {
            // The caller holds sync; HideSelected calls this inside its own locked pass.
            if (selected.Count == 0)
                return;
            var removed = new List<Node>(selected);
            selected.Clear();
            selSet.Clear();
            SelectionChanged(removed, null);
        }

        private string SelectedIds()
        {
            // Ids are comma-joined in selection order, e.g. "a,b", and form the payload of
            // Transformed events.
            var ids = new string[selected.Count];
            for (int i = 0; i < ids.Length; i++)
                ids[i] = selected[i].Id;
            return string.Join(",", ids);
        }

        public void InvalidateSelected()
        {
            Run(delegate
            {
                // Announces a transform for the current selection; nothing is queued for
                // viewports.
                if (selected.Count > 0)
                    Raise(Ev.Transformed, SelectedIds());
            });
        }

        /// <summary>
        /// Move the selection in the ground plane.
        /// </summary>
        internal void Drag(double dx, double dz)
        {
            Run(delegate
            {
                if (selected.Count == 0)
                    return;
                // Only X and Z change; each moved node's subtree gets new world matrices and mat
                // ops.
                foreach (Node n in selected)
                {
                    n.Pos = n.Pos + new V3(dx, 0, dz);
                    UpdateWorldTree(n);
                }
                Raise(Ev.Transformed, SelectedIds());
            });
        }

        public bool GroupSelected()
        {
            return Run(delegate
            {
                bool grouped = false;
                // Needs at least two selected nodes. They all get one fresh group number and are
                // re-sent as full adds, whose u field carries the node's Unit. SceneChanged is
                // raised even when nothing was grouped.
                if (selected.Count >= 2)
                {
                    int group = ++groupSeq;
                    foreach (Node n in selected)
                    {
                        n.Group = group;
                        MarkAddTree(n);
                    }
                    grouped = true;
                }
                Raise(Ev.Changed);
                return grouped;
            });
        }

        public bool UnGroupSelected()
        {
            return Run(delegate
            {
                bool ungrouped = false;
                foreach (Node n in selected)
                {
                    // Only nodes that had a group are re-sent as adds; SceneChanged is raised in
                    // every case.
                    if (n.Group != 0)
                    {
                        n.Group = 0;
                        MarkAddTree(n);
                    }
                    ungrouped = true;
                }
                Raise(Ev.Changed);
                return ungrouped;
            });
        }

        public bool GetObjectTransform(string id, out Vec3<double> translation, out Vec3<double> scale, out Vec3<double> axis, out double angle)
        {
            lock (sync)
            {
                Node n = Find(id);
                // Unknown ids give the identity transform (zero translation, unit scale, angle 0
                // about Z) and return false.
                if (n == null)
                {
                    translation = new Vec3<double>(0, 0, 0);
                    scale = new Vec3<double>(1, 1, 1);
                    axis = new Vec3<double>(0, 0, 1);
                    angle = 0;
                    return false;
                }
                n.Att.ToAxisAngle(out angle, out V3 ax);
                translation = new Vec3<double>(n.Pos.X, n.Pos.Y, n.Pos.Z);
                scale = new Vec3<double>(n.Scl.X, n.Scl.Y, n.Scl.Z);
                axis = new Vec3<double>(ax.X, ax.Y, ax.Z);
                return true;
            }
        }

        private bool Edit(string id, Action<Node> edit)
        {
            return Run(delegate
            {
                // The edit is applied, then the world matrices of n and its subtree are rebuilt
                // and mat ops are queued. SceneChanged is raised even when the id is unknown.
                Node n = Find(id);
                if (n != null)
                {
                    edit(n);
                    UpdateWorldTree(n);
                }
                Raise(Ev.Changed);
                return n != null;
            });
        }

        private bool EditSelected(Action<Node> edit)
        {
            return Run(delegate
            {
                // Each selected node is edited and its subtree refreshed; the result reports
                // whether anything was selected.
                foreach (Node n in selected)
                {
                    edit(n);
                    UpdateWorldTree(n);
                }
                Raise(Ev.Changed);
                return selected.Count > 0;
            });
        }

        private static V3 V(Vec3<double> v) => new V3(v.X, v.Y, v.Z);

        /// <summary>
        /// Translate, Rotate and Scale build on the current value: they add to the position, apply
        /// Euler degrees on top of the attitude, or multiply the scale per axis.
        /// </summary>
        public bool Translate(string id, Vec3<double> trans) => Edit(id, n => n.Pos = n.Pos + V(trans));
        public bool TranslateSelected(Vec3<double> trans) => EditSelected(n => n.Pos = n.Pos + V(trans));

        public bool Rotate(string id, Vec3<double> rot) => Edit(id, n => n.Att = Quat.OsgMul(Quat.FromEulerDegrees(V(rot)), n.Att));
        public bool RotateSelected(Vec3<double> rot) => EditSelected(n => n.Att = Quat.OsgMul(Quat.FromEulerDegrees(V(rot)), n.Att));

        public bool Scale(string id, Vec3<double> scale) => Edit(id, n => n.Scl = V3.Mul(n.Scl, V(scale)));
        public bool ScaleSelected(Vec3<double> scale) => EditSelected(n => n.Scl = V3.Mul(n.Scl, V(scale)));

        /// <summary>
        /// The Set methods replace the value outright, e.g. SetScale (2,2,2) after Scale (3,1,1)
        /// gives (2,2,2), not (6,2,2).
        /// </summary>
        public bool SetTranslation(string id, Vec3<double> trans) => Edit(id, n => n.Pos = V(trans));
        public bool SetRotation(string id, Vec3<double> rot) => Edit(id, n => n.Att = Quat.FromEulerDegrees(V(rot)));
        public bool SetScale(string id, Vec3<double> scale) => Edit(id, n => n.Scl = V(scale));

        public bool AlignSelected(AlignFaces face)
        {
            // With no location, the first selected node that has a tree box sets the target.
            return Align(face, default(double?));
        }

        public bool AlignSelected(AlignFaces face, double location)
        {
            return Align(face, location);
        }

        /// <summary>
        /// The naming is inverted on purpose. A min face (Left, Bottom, Back) aligns on each box's
        /// max edge, and a max face (Right, Top, Front) aligns on its min edge.
        /// </summary>
        private static readonly (AlignFaces face, int axis, bool max)[] Faces =
        {
            (AlignFaces.Left, 0, true), (AlignFaces.Bottom, 1, true), (AlignFaces.Back, 2, true),
            (AlignFaces.Right, 0, false), (AlignFaces.Top, 1, false), (AlignFaces.Front, 2, false)
        };

        private bool Align(AlignFaces face, double? location)
        {
            // For each face flag in face, the target is location or, when that is null, the chosen
            // edge of the first selected node that has a box. Each other node is shifted on that
            // axis so its edge lands on the target. Example with Left and no location: boxes
            // spanning X 0..2 and 5..6 give target 2, so the second box moves by 2 - 6 = -4 and
            // spans 1..2.
            List<Node> moved = null;
            bool ok = Run(delegate
            {
                var changed = new HashSet<Node>();
                foreach (var f in Faces)
                {
                    // face is a flag set, so one call can align several faces, axis by axis.
                    if ((face & f.face) == 0)
                        continue;
                    // Reset for each face, so each axis picks its own reference when location is
                    // null; a given location moves even the first node.
                    double? target = location;
                    foreach (Node n in selected)
                    {
                        if (!n.TreeBox(out V3 lo, out V3 hi))
                            continue;
                        double edge = f.max ? hi[f.axis] : lo[f.axis];
                        if (target == null)
                        {
                            target = edge;
                        }
                        else
                        {
                            double shift = target.Value - edge;
                            if (shift != 0)
                            {
                                V3 pos = n.Pos;
                                pos[f.axis] += shift;
                                n.Pos = pos;
                                UpdateWorldTree(n);
                                changed.Add(n);
                            }
                        }
                    }
                }
                // The list is collected inside the lock; PostTransformed announces these nodes
                // only after Run returns.
                moved = new List<Node>(changed);
                Raise(Ev.Changed);
                return selected.Count > 0;
            });
            PostTransformed(moved);
            return ok;
        }

        public bool CloseGapsOnSelected(Axis dir)
        {
            List<Node> moved = null;
            // Packs the selected nodes along one axis until their tree boxes touch. Gaps are
            // measured on the original boxes, and each node's shift adds up every gap before it.
            // Example with a value of 3 or more on X and boxes 0..1, 3..4, 6..7: the second box
            // moves by 1 - 3 = -2 and the third by -2 + (4 - 6) = -4, ending at 0..1, 1..2, 2..3.
            bool ok = Run(delegate
            {
                int a = (int)dir;
                // A direction outside 0..5, or fewer than two selected nodes, moves nothing.
                if (a < 0 || a > 5 || selected.Count < 2)
                {
                    Raise(Ev.Changed);
                    return selected.Count > 0;
                }
                // Values 0 and 3 share an axis, as do 1 and 4, and 2 and 5.
                int axis = a % 3;

                // sort in the packing direction
                var order = new List<(Node n, V3 lo, V3 hi)>();
                foreach (Node n in selected)
                {
                    if (n.TreeBox(out V3 lo, out V3 hi))
                        order.Add((n, lo, hi));
                }
                order.Sort((x, y) => x.lo[axis].CompareTo(y.lo[axis]));
                // Values below 3 sort by descending low edge, so nodes pack toward the highest box
                // instead of the lowest.
                if (a < 3)
                    order.Reverse();

                moved = new List<Node>();
                double cursor = 0;
                for (int i = 0; i + 1 < order.Count; i++)
                {
                    cursor += a < 3
                        ? order[i].lo[axis] - order[i + 1].hi[axis]
                        : order[i].hi[axis] - order[i + 1].lo[axis];
                    // A zero running offset means the node already touches its neighbour;
                    // overlapping boxes give a positive gap here and are pushed apart, e.g. 0..2
                    // and 1..3 shift the second box by +1.
                    if (cursor == 0)
                        continue;
                    Node n = order[i + 1].n;
                    V3 pos = n.Pos;
                    pos[axis] += cursor;
                    n.Pos = pos;
                    UpdateWorldTree(n);
                    moved.Add(n);
                }
                Raise(Ev.Changed);
                return true;
            });
            PostTransformed(moved);
            return ok;
        }

        private void PostTransformed(List<Node> moved)
        {
            // This event goes out asynchronously rather than through Fire. It is posted to the
            // context captured at construction, or queued to the thread pool when there was none,
            // so handlers run later and not inside the calling method.
            if (moved == null || moved.Count == 0)
                return;
            var ids = new List<string>();
            foreach (Node n in moved)
                ids.Add(n.Id);
            string joined = string.Join(",", ids);
            if (context != null)
                context.Post(_ => ObjectTransformed?.Invoke(joined), null);
            else
                ThreadPool.QueueUserWorkItem(_ => ObjectTransformed?.Invoke(joined));
        }

        /// <summary>
        /// Defaults to sort true, which keeps the colour's own alpha.
        /// </summary>
        public bool SetColor(string id, Color color) => SetColor(id, color, true);

        public bool SetColor(string id, Color color, bool sort)
        {
            return Run(delegate
            {
                Node n = Find(id);
                if (n != null)
                {
                    // Only a col op is queued; the world matrix is left as it is.
                    n.Color = Paint(color, sort);
                    Mark(n, s => s.Col);
                }
                Raise(Ev.Changed);
                return n != null;
            });
        }

        public bool SetColorSelected(Color color) => SetColorSelected(color, true);

        public bool SetColorSelected(Color color, bool sort)
        {
            return Run(delegate
            {
                foreach (Node n in selected)
                {
                    n.Color = Paint(color, sort);
                    Mark(n, s => s.Col);
                }
                Raise(Ev.Changed);
                return selected.Count > 0;
            });
        }

        public bool SetLogo(string id, Drawing.Bitmap image)
        {
            return Run(delegate { Raise(Ev.Changed); return false; });
        }

        public bool SetLogo(string id, byte[] data, int width, int height, TextureFormat format)
        {
            return Run(delegate { Raise(Ev.Changed); return false; });
        }

        public void HideObject(string id) => SetVisible(id, false);
        public void ShowObject(string id) => SetVisible(id, true);

        private void SetVisible(string id, bool on)
        {
            Run(delegate
            {
                Node n = Find(id);
                // Nothing changes when the flag already matches, so repeated hides queue nothing;
                // no SceneChanged is raised here.
                if (n != null && n.Visible != on)
                {
                    n.Visible = on;
                    MarkVisTree(n);
                }
            });
        }

        public void HideSelected()
        {
            Run(delegate
            {
                foreach (Node n in selected)
                {
                    n.Visible = false;
                    MarkVisTree(n);
                }
                // Clears the whole selection after hiding every selected node.
                DeselectAllLocked();
                Raise(Ev.Changed);
            });
        }

        public void ShowHidden()
        {
            Run(delegate
            {
                // Every hidden node at any depth is shown again and re-sent with its subtree.
                foreach (Node n in byId.Values)
                {
                    if (!n.Visible)
                    {
                        n.Visible = true;
                        MarkVisTree(n);
                    }
                }
                Raise(Ev.Changed);
            });
        }

        public void ShowOnlySelected()
        {
            Run(delegate
            {
                foreach (Node n in byId.Values)
                {
                    // Only top-level nodes outside the selection are hidden; children keep their
                    // own flags, and a selected node that is already hidden stays hidden.
                    if (n.Parent == null && n.Visible && !selSet.Contains(n))
                    {
                        n.Visible = false;
                        MarkVisTree(n);
                    }
                }
                Raise(Ev.Changed);
            });
        }

        public bool GetObjectBoundingBox(string id, out Vec3<double> min, out Vec3<double> max)
        {
            lock (sync)
            {
                Node n = Find(id);
                if (n == null)
                {
                    min = new Vec3<double>(0, 0, 0);
                    max = new Vec3<double>(0, 0, 0);
                    return false;
                }
                // A node without a tree box reports a zero-size box at its world origin.
                if (!n.TreeBox(out V3 lo, out V3 hi))
                    lo = hi = Mat.Point(n.World, V3.Zero);
                min = new Vec3<double>(lo.X, lo.Y, lo.Z);
                max = new Vec3<double>(hi.X, hi.Y, hi.Z);
                return true;
            }
        }

        public List<string> GetIntersecting(string id)
        {
            var hits = new List<string>();
            // Uses spheres around the axis-aligned tree boxes. Two nodes count as intersecting
            // when the distance between box centres is at most the sum of the half-diagonals.
            // Example: unit cubes with centres 1.5 apart match, since each half-diagonal is about
            // 0.866 and 1.5 <= 1.732.
            lock (sync)
            {
                Node me = Find(id);
                if (me == null || !me.TreeBox(out V3 c0, out V3 c1))
                    return hits;
                V3 ctr = (c0 + c1) * 0.5;
                double rad = (c1 - c0).Length * 0.5;
                foreach (Node n in byId.Values)
                {
                    // Only top-level nodes are candidates, plus the queried node itself, which
                    // always passes at distance zero.
                    if (n.Parent != null && !ReferenceEquals(n, me))
                        continue;
                    if (!n.TreeBox(out V3 a, out V3 b))
                        continue;
                    double dist = ((a + b) * 0.5 - ctr).Length;
                    if (dist <= rad + (b - a).Length * 0.5)
                        hits.Add(n.Id);
                }
            }
            return hits;
        }

        /// <summary>
        /// The direct parent, not the topmost ancestor.
        /// </summary>
        private static Node Owner(Node n) => n.Parent ?? n;

        /// <summary>
        /// Ray pick in each part's local frame; every hit is reported on the
        /// node's owner (its parent, or the node itself).
        /// </summary>
        internal List<KeyValuePair<string, Vec3<double>>> Pick(V3 origin, V3 dir)
        {
            var hits = new List<(double t, string id)>();
            lock (sync)
            {
                foreach (Node n in byId.Values)
                {
                    // Cheap world-box rejection comes first. dir is the full segment vector, so
                    // only hits between origin (t=0) and origin + dir (t=1) count.
                    if (!n.OwnBox(out V3 lo, out V3 hi) || !RayHitsBox(origin, dir, lo, hi))
                        continue;
                    if (!n.Shown)
                        continue;
                    for (int i = 0; i < n.Shape.Parts.Count; i++)
                    {
                        MeshData g = n.Shape.Parts[i].Geo;
                        // Line geometry and unindexed meshes are never ray-picked.
                        if (g.Lines || g.I == null)
                            continue;

                        // The segment is moved into the part's local frame instead of transforming
                        // every vertex. An affine map keeps the segment parameter unchanged, so
                        // origin + dir * t below is the world hit point.
                        double[] inv = Mat.Invert(n.PartWorld(i));
                        V3 o = Mat.Point(inv, origin);
                        V3 dv = Mat.Dir(inv, dir);

                        float[] pos = g.P;
                        int[] idx = g.I;
                        for (int t = 0; t + 2 < idx.Length; t += 3)
                        {
                            if (RayTriangle(o, dv, Vtx(pos, idx[t]), Vtx(pos, idx[t + 1]), Vtx(pos, idx[t + 2]), out double parm)
                                && parm >= 0 && parm <= 1)
                                hits.Add((parm, Owner(n).Id));
                        }
                    }
                }
            }

            // Nearest hits come first.
            hits.Sort((a, b) => a.t.CompareTo(b.t));
            var result = new List<KeyValuePair<string, Vec3<double>>>(hits.Count);
            var best = new Dictionary<string, double>(StringComparer.Ordinal);
            foreach ((double t, string id) in hits)
            {
                // best holds the last reported t for each owner. A hit within 1e-9 of it, e.g. 0.5
                // then 0.5000000001, is dropped, while farther hits on the same owner are still
                // listed.
                if (best.TryGetValue(id, out double prev) && t - prev < 1e-9)
                    continue; // coincident parts report one hit
                best[id] = t;
                V3 w = origin + dir * t;
                result.Add(new KeyValuePair<string, Vec3<double>>(id, new Vec3<double>(w.X, w.Y, w.Z)));
            }
            return result;
        }

        /// <summary>
        /// Positions are packed xyz floats, so vertex i starts at index 3*i.
        /// </summary>
        private static V3 Vtx(float[] p, int i) => new V3(p[3 * i], p[3 * i + 1], p[3 * i + 2]);

        private static bool RayHitsBox(V3 o, V3 d, V3 lo, V3 hi)
        {
            // Slab test on the segment from o to o+d, narrowing t within [0,1] one axis at a time.
            // Example: o=(0,0,0), d=(10,0,0) and a box spanning X 2..3 give t 0.2..0.3, so the box
            // is hit if its Y and Z ranges contain 0.
            double t0 = 0, t1 = 1; // segment parameter
            for (int a = 0; a < 3; a++)
            {
                // When the direction is parallel to this slab, the origin must already lie between
                // its planes.
                if (Math.Abs(d[a]) < 1e-300)
                {
                    if (o[a] < lo[a] || o[a] > hi[a])
                        return false;
                    continue;
                }
                double inv = 1.0 / d[a];
                double ta = (lo[a] - o[a]) * inv, tb = (hi[a] - o[a]) * inv;
                if (ta > tb) { double s = ta; ta = tb; tb = s; }
                t0 = Math.Max(t0, ta);
                t1 = Math.Min(t1, tb);
                if (t0 > t1 + 1e-12)
                    return false;
            }
            return true;
        }

        private static bool RayTriangle(V3 o, V3 d, V3 a, V3 b, V3 c, out double t)
        {
            // Barycentric ray/triangle test (Möller–Trumbore form). It returns false for
            // near-parallel rays or for a point outside the triangle. t is the parameter along d
            // and is negative for hits behind o, which Pick rejects.
            t = 0;
            V3 e1 = b - a, e2 = c - a;
            V3 p = V3.Cross(d, e2);
            double det = V3.Dot(e1, p);
            if (Math.Abs(det) < 1e-18)
                return false;
            double inv = 1.0 / det;
            V3 s = o - a;
            double u = V3.Dot(s, p) * inv;
            if (u < 0 || u > 1)
                return false;
            V3 q = V3.Cross(s, e1);
            double v = V3.Dot(d, q) * inv;
            if (v < 0 || u + v > 1)
                return false;
            t = V3.Dot(e2, q) * inv;
            return true;
        }

        /// <summary>
        /// Box pick in pixel space: projected bounding boxes decide first, and
        /// geometry is tested only when a box crosses the rect.
        /// </summary>
        internal List<string> BoxPick(double[] viewProj, double width, double height, double x0, double y0, double x1, double y1, bool onlyInside)
        {
            var hits = new List<string>();
            var seen = new HashSet<string>(StringComparer.Ordinal);
            // Corners are normalised, so the drag rectangle may run in any direction.
            var rect = (Math.Min(x0, x1), Math.Min(y0, y1), Math.Max(x0, x1), Math.Max(y0, y1));
            lock (sync)
            {
                foreach (Node n in byId.Values)
                {
                    // Each owner is reported once, on the first of its nodes that passes.
                    Node top = Owner(n);
                    if (seen.Contains(top.Id) || !n.Shown || !n.OwnBox(out V3 lo, out V3 hi))
                        continue;

                    int r = BoxVsRect(viewProj, width, height, lo, hi, rect);
                    // -1 skips at once; 0 needs a primitive-level check in NodeCrosses; 1 is
                    // accepted without testing geometry.
                    if (r < 0 || (r == 0 && !NodeCrosses(n, viewProj, width, height, rect)))
                        continue;
                    // inside mode: the owner's whole transformed tree box must fit in the rect
                    if (onlyInside && (!top.TreeBox(out V3 tlo, out V3 thi) || BoxVsRect(viewProj, width, height, tlo, thi, rect) <= 0))
                        continue;
                    seen.Add(top.Id);
                    hits.Add(top.Id);
                }
            }
            return hits;
        }

        /// <summary>-1 outside, 0 crossing, 1 fully inside.</summary>
        private static int BoxVsRect(double[] vp, double w, double h, V3 lo, V3 hi, (double l, double t, double r, double b) rect)
        {
            double l = double.MaxValue, t = double.MaxValue, r = double.MinValue, b = double.MinValue;
            bool behind = false;
            // Projects all eight corners; bits 0, 1 and 2 of i choose the low or high value on X,
            // Y and Z.
            for (int i = 0; i < 8; i++)
            {
                var c = new V3((i & 1) == 0 ? lo.X : hi.X, (i & 2) == 0 ? lo.Y : hi.Y, (i & 4) == 0 ? lo.Z : hi.Z);
                // vp is read column-major: entries 3, 7, 11 and 15 give clip w, and 0/4/8/12 and
                // 1/5/9/13 give clip x and y.
                double cw = vp[3] * c.X + vp[7] * c.Y + vp[11] * c.Z + vp[15];
                if (cw <= 1e-9)
                {
                    behind = true;
                    continue;
                }
                double x = (vp[0] * c.X + vp[4] * c.Y + vp[8] * c.Z + vp[12]) / cw, y = (vp[1] * c.X + vp[5] * c.Y + vp[9] * c.Z + vp[13]) / cw;
                // NDC maps to pixels with y flipped, e.g. NDC (0,0) lands at (w/2, h/2) and NDC
                // y=1 at pixel row 0.
                double px = (x + 1) * 0.5 * w, py = (1 - y) * 0.5 * h;
                l = Math.Min(l, px);
                t = Math.Min(t, py);
                r = Math.Max(r, px);
                b = Math.Max(b, py);
            }
            // A box with any corner behind the camera spans an unbounded pixel
            // range, so it can never be proven to fit: treat it as crossing
            if (behind)
                return 0;
            // A separation on either axis means outside; otherwise the box counts as fully inside
            // only when all four projected edges lie within the rect.
            if (r < rect.l || l > rect.r || b < rect.t || t > rect.b)
                return -1;
            return l >= rect.l && r <= rect.r && t >= rect.t && b <= rect.b ? 1 : 0;
        }

        /// <summary>Primitive-level test of a node's geometry against the rect.</summary>
        private static bool NodeCrosses(Node n, double[] vp, double w, double h, (double l, double t, double r, double b) rect)
        {
            // One scratch list serves every PolyCrosses call, and each call clears it first.
            var clip = new List<double[]>(8);
            for (int p = 0; p < n.Shape.Parts.Count; p++)
            {
                MeshData g = n.Shape.Parts[p].Geo;
                // The projection and the part's world matrix are combined once per part.
                double[] m = Mat.Mul(vp, n.PartWorld(p));
                float[] pos = g.P;
                if (g.Lines)
                {
                    // Line geometry is unindexed: consecutive vertex pairs form segments, e.g. six
                    // floats give one segment from vertex 0 to vertex 1.
                    for (int i = 0; i + 1 < pos.Length / 3; i += 2)
                        if (PolyCrosses(m, w, h, rect, clip, Vtx(pos, i), Vtx(pos, i + 1)))
                            return true;
                    continue;
                }
                int[] idx = g.I;
                if (idx == null)
                    continue;
                for (int i = 0; i + 2 < idx.Length; i += 3)
                    if (PolyCrosses(m, w, h, rect, clip, Vtx(pos, idx[i]), Vtx(pos, idx[i + 1]), Vtx(pos, idx[i + 2])))
                        return true;
            }
            return false;
        }

        /// <summary>
        /// Exact 2D triangle/box overlap: the polygon is clipped to the near
        /// plane, then convexity means edge-normal projection intervals decide overlap.
        /// </summary>
        private static bool PolyCrosses(double[] m, double w, double h, (double l, double t, double r, double b) rect, List<double[]> clip, params V3[] pts)
        {
            clip.Clear();
            foreach (V3 p in pts)
                clip.Add(new[] { m[0] * p.X + m[4] * p.Y + m[8] * p.Z + m[12], m[1] * p.X + m[5] * p.Y + m[9] * p.Z + m[13], m[3] * p.X + m[7] * p.Y + m[11] * p.Z + m[15] });

            // Sutherland-Hodgman against w = 1e-6
            var poly = new List<double[]>(4);
            // Each vertex in front of w = 1e-6 is kept, and each edge that crosses that plane adds
            // its crossing point, so a triangle becomes at most four vertices. A two-point segment
            // is handled in one pass (start, crossing, end) and then breaks, so its closing edge
            // is not walked a second time.
            for (int i = 0; i < clip.Count; i++)
            {
                double[] a = clip[i], b = clip[(i + 1) % clip.Count];
                if (a[2] > 1e-6)
                    poly.Add(a);
                if (clip.Count > 2 || i == 0)
                {
                    if ((a[2] > 1e-6) != (b[2] > 1e-6))
                    {
                        double t = (1e-6 - a[2]) / (b[2] - a[2]);
                        poly.Add(new[] { a[0] + (b[0] - a[0]) * t, a[1] + (b[1] - a[1]) * t, 1e-6 });
                    }
                }
                if (clip.Count == 2)
                {
                    if (b[2] > 1e-6)
                        poly.Add(b);
                    break;
                }
            }
            // Nothing remains in front of the near plane.
            if (poly.Count == 0)
                return false;

            var x = new double[poly.Count];
            var y = new double[poly.Count];
            double minX = double.MaxValue, maxX = double.MinValue, minY = double.MaxValue, maxY = double.MinValue;
            for (int k = 0; k < poly.Count; k++)
            {
                // Same perspective divide and pixel mapping as BoxVsRect.
                x[k] = ((poly[k][0] / poly[k][2]) + 1) * 0.5 * w;
                y[k] = (1 - (poly[k][1] / poly[k][2])) * 0.5 * h;
                minX = Math.Min(minX, x[k]); maxX = Math.Max(maxX, x[k]);
                minY = Math.Min(minY, y[k]); maxY = Math.Max(maxY, y[k]);
            }
            // This bounding-box rejection covers the rect's own axes, so only the polygon's edge
            // normals remain to test.
            if (maxX < rect.l || minX > rect.r || maxY < rect.t || minY > rect.b)
                return false;

            double[] rx = { rect.l, rect.r, rect.r, rect.l }, ry = { rect.t, rect.t, rect.b, rect.b };
            int n = poly.Count;
            for (int q = 0; q < n; q++)
            {
                int s = (q + 1) % n;
                // Normal of the edge from vertex q to vertex s; zero-length edges give no axis and
                // are skipped.
                double ax = y[s] - y[q], ay = x[q] - x[s];
                if (ax == 0 && ay == 0)
                    continue;
                double pmin = double.MaxValue, pmax = double.MinValue, rmin = double.MaxValue, rmax = double.MinValue;
                for (int k = 0; k < n; k++)
                {
                    double d = x[k] * ax + y[k] * ay;
                    pmin = Math.Min(pmin, d);
                    pmax = Math.Max(pmax, d);
                }
                for (int k = 0; k < 4; k++)
                {
                    double d = rx[k] * ax + ry[k] * ay;
                    rmin = Math.Min(rmin, d);
                    rmax = Math.Max(rmax, d);
                }
                // A gap on any normal separates the shapes; with no gap on any axis, the convex
                // polygon and the rect overlap.
                if (pmax < rmin || pmin > rmax)
                    return false;
            }
            return true;
        }

        // --- view registration ----------------------------------------------

        /// <summary>Register a viewport; the current scene arrives on its next drain.</summary>
        internal ViewSync Attach(Action notifyView)
        {
            // Clear, Sel and Names start true, so the first Drain resets the viewport and then
            // sends every node, the selection and the name setting.
            var s = new ViewSync { Notify = notifyView, Clear = true, Sel = true, Names = true };
            lock (sync)
            {
                // Every node is queued, children included, each as its own add.
                foreach (Node n in byId.Values)
                    s.Add.Add(n);
                views.Add(s);
                notify = true;
            }
            // Delivers a notify to every viewport, the new one included.
            Fire();
            return s;
        }

        internal void Detach(ViewSync s)
        {
            // Pending ops for s are dropped along with it, and later changes no longer reach it.
            lock (sync)
                views.Remove(s);
        }

        internal bool NamesShown
        {
            get { lock (sync) return showNames; }
        }

        /// <summary>Serialise and clear one viewport's pending operations; null when there are none.</summary>
        internal string Drain(ViewSync s)
        {
            lock (sync)
            {
                if (!s.Pending)
                    return null;

                var w = new JsonWriter(64 * 1024);
                w.Begin().BeginArray("ops");

                // Ops are written in the order clr, del, geo, add, mat, col, vis, sc, sel, view.
                // Every geo key therefore appears before any add that names it in the same batch,
                // and deletions come before additions.
                if (s.Clear)
                    w.Begin().Prop("o", "clr").End();

                foreach (int h in s.Del)
                    w.Begin().Prop("o", "del").Prop("h", h).End();

                foreach (Node n in s.Add)
                {
                    foreach (PartSpec p in n.Shape.Parts)
                    {
                        // SentGeos lasts across drains, so a mesh shared by many nodes is sent
                        // once per viewport until DeleteAll clears the set.
                        if (s.SentGeos.Add(p.Geo.Key))
                            WriteGeo(w, p.Geo);
                    }
                }

                foreach (Node n in s.Add)
                    WriteAdd(w, n);

                // Nodes in Add are skipped here and below, since their add op already carries the
                // matrix, colour, visibility and scribe; dead nodes are skipped as well.
                foreach (Node n in s.Mat)
                {
                    if (n.Alive && !s.Add.Contains(n))
                        w.Begin().Prop("o", "mat").Prop("h", n.Handle).Matrix("m", n.World).End();
                }
                foreach (Node n in s.Col)
                {
                    if (n.Alive && !s.Add.Contains(n))
                        w.Begin().Prop("o", "col").Prop("h", n.Handle).Floats("c", n.Color).End();
                }
                foreach (Node n in s.Vis)
                {
                    if (n.Alive && !s.Add.Contains(n))
                        w.Begin().Prop("o", "vis").Prop("h", n.Handle).Prop("v", n.Shown).End();
                }
                foreach (Node n in s.Sc)
                {
                    if (n.Alive && !s.Add.Contains(n))
                    {
                        w.Begin().Prop("o", "sc").Prop("h", n.Handle);
                        WriteScribe(w, n);
                        w.End();
                    }
                }

                if (s.Sel)
                {
                    // Lists the handles of every selected node and of all its descendants.
                    var all = new List<int>();
                    foreach (Node n in selected)
                        Handles(n, all);
                    w.Begin().Prop("o", "sel").Ints("hs", all.ToArray()).End();
                }
                if (s.Names)
                    w.Begin().Prop("o", "view").Prop("showText", showNames).End();

                w.EndArray().End();
                // Every pending set is reset except SentGeos, which keeps tracking what this
                // viewport has already received.
                s.Clear = s.Sel = s.Names = false;
                s.Add.Clear();
                s.Mat.Clear();
                s.Col.Clear();
                s.Vis.Clear();
                s.Sc.Clear();
                s.Del.Clear();
                return w.ToString();
            }
        }

        private static void Handles(Node n, List<int> hs)
        {
            // Depth-first, parent before its children.
            hs.Add(n.Handle);
            foreach (Node c in n.Children)
                Handles(c, hs);
        }

        private static void WriteGeo(JsonWriter w, MeshData g)
        {
            // n and i are omitted when null, and l marks line geometry.
            w.Begin().Prop("o", "geo").Prop("k", g.Key).Floats("p", g.P);
            if (g.N != null)
                w.Floats("n", g.N);
            if (g.I != null)
                w.Ints("i", g.I);
            if (g.Lines)
                w.Prop("l", true);
            w.End();
        }

        private static void WriteScribe(JsonWriter w, Node n)
        {
            // A missing scribe is written as an explicit null rather than left out.
            if (n.Scribe == null)
                w.Null("sc");
            else
                w.Floats("sc", n.Scribe);
        }

        private static void WriteAdd(JsonWriter w, Node n)
        {
            // Writes the full node record: handle, world matrix, shown flag, pickability taken
            // from Top, colour, parts with their combined matrices and optional colours, the side
            // and forward values, label, scribe and unit.
            Node top = n.Top;
            w.Begin().Prop("o", "add").Prop("h", n.Handle).Matrix("m", n.World).Prop("v", n.Shown).Prop("pk", top.Selectable).Floats("c", n.Color);
            w.BeginArray("parts");
            for (int i = 0; i < n.Shape.Parts.Count; i++)
            {
                PartSpec p = n.Shape.Parts[i];
                w.Begin().Prop("g", p.Geo.Key);
                if (n.PartM[i] != null)
                    w.Matrix("m", n.PartM[i]);
                if (p.Color != null)
                    w.Floats("c", p.Color);
                w.End();
            }
            w.EndArray();
            w.Prop("sd", (int)n.Shape.Side).Prop("fr", n.Shape.Forward);
            // A label is sent only when the node has a name and at least one text face; each entry
            // of Labels becomes one numeric array under f.
            if (string.IsNullOrEmpty(n.Name) || n.TextFaces == AlignFaces.None)
                w.Null("t");
            else
            {
                w.BeginObject("t").Prop("s", n.Name).Prop("z", Geometry.LabelHeight).BeginArray("f");
                foreach (double[] f in n.Labels)
                {
                    w.BeginArray(null);
                    foreach (double v in f)
                        w.Value(v);
                    w.EndArray();
                }
                w.EndArray().End();
            }
            WriteScribe(w, n);
            w.Prop("u", n.Unit);
            w.End();
        }
    }
}

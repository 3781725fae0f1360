/*
 * Models a rectangular duct as a named-property object whose settings live in child entries
 * registered in the constructor and are read back through typed wrappers. Ducts form a tree:
 * subducts and diffusers hang under a parent duct, and the topmost duct is found by walking
 * GeometryParent links. Adding a subduct, repairing or changing the axis recomputes bounds for the
 * whole tree from its root, using clearBounds before populateBoundingBox and updateBoundingBox. A
 * subduct that pushes the tree's bounds outside the room is rejected and fully unlinked again.
 * Drawing builds one box per duct, coloured by highlight first, then lock, then the duct's own
 * colour.
 */
using System.Collections.Generic;
using System.Linq;
using System.ComponentModel;
using Welvoro.Comm.Base;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Utils;
using Welvoro.Graphics.Interfaces;
using Welvoro.Graphics.Base;
using Welvoro.CoolSim.Singletons;

namespace Welvoro.CoolSim.Comms
{
	public partial class NewDuct : GeometryBrickComm
	{
        /// <summary>
        /// Browsable(false) hides the property from property grids; the value is stored as a string
        /// under "Axis" and read back here. Any string other than the six known names falls back to
        /// Axis.X.
        /// </summary>
        [Browsable(false)]
        public Axis Axis
        {
            get
            {
                switch (((StringComm)this["Axis"]).Value)
                {
                    case "X":
                        return Axis.X;
                    case "Y":
                        return Axis.Y;
                    case "Z":
                        return Axis.Z;
                    case "NegX":
                        return Axis.NEG_X;
                    case "NegY":
                        return Axis.NEG_Y;
                    case "NegZ":
                        return Axis.NEG_Z;
                    default:
                        return Axis.X;
                }  
            }
            set
            {
                // An enum value outside the six handled cases leaves the stored string unchanged.
                switch (value)
                {
                    case Axis.X:
                        ((StringComm)this["Axis"]).Value = "X";
                        break;
                    case Axis.Y:
                        ((StringComm)this["Axis"]).Value = "Y";
                        break;
                    case Axis.Z:
                        ((StringComm)this["Axis"]).Value = "Z";
                        break;
                    case Axis.NEG_X:
                        ((StringComm)this["Axis"]).Value = "NegX";
                        break;
                    case Axis.NEG_Y:
                        ((StringComm)this["Axis"]).Value = "NegY";
                        break;
                    case Axis.NEG_Z:
                        ((StringComm)this["Axis"]).Value = "NegZ";
                        break;
                    default:
                        break;
                }
            }
        }
        /// <summary>
        /// Backed by the "Locked" entry; when true, the duct is drawn black unless it is
        /// highlighted.
        /// </summary>
        [Browsable(false)]
        public bool LockState
        {
            get
            {
                return ((BoolComm)this["Locked"]).Value;
            }
            set
            {
                ((BoolComm)this["Locked"]).Value = value;
            }
        }
        /// <summary>
        /// Returns the container registered under "Subducts" in the constructor, so the key and
        /// cast must match that registration.
        /// </summary>
        [Browsable(false)]
        public DuctContainer Subducts
        {
            get
            {
                return (DuctContainer)this["Subducts"];
            }
        }
        [Browsable(false)]
        public DiffuserContainer Diffusers
        {
            get
            {
                return (DiffuserContainer)this["Diffusers"];
            }
        }
        /// <summary>
        /// The box is stored on the duct and rewritten by populateBoundingBox, clearBounds and
        /// updateBounds rather than computed on each read.
        /// </summary>
        [Browsable(false)]
        public BoundingBoxComm Bounds
        {
            get
            {
                return (BoundingBoxComm)this["Bounds"];
            }
        }
        [Browsable(false)]
        public TripletComm MinimumSize
        {
            get
            {
                return (TripletComm)this["MinimumSize"];
            }
        }
        [Browsable(false)]
        public bool ConnectedState
        {
            get
            {
                return ((BoolComm)this["Connected"]).Value;
            }
            set
            {
                ((BoolComm)this["Connected"]).Value = value;
            }
        }
        [Browsable(false)]
        public string ConnectedObject
        {
            get
            {
                return ((StringComm)this["ConnectedObject"]).Value;
            }
            set
            {
                ((StringComm)this["ConnectedObject"]).Value = value;
            }
        }
        /// <summary>
        /// Stored as a string under "ConnectedFace"; unrecognised strings read as Unknown, and
        /// unhandled enum values are written as "Unknown".
        /// </summary>
        public DuctFace ConnectedFace
        {
            get
            {
                switch (((StringComm)this["ConnectedFace"]).Value)
                {
                    case "XMinFace":
                        return DuctFace.XMinFace;
                    case "XMaxFace":
                        return DuctFace.XMaxFace;
                    case "YMinFace":
                        return DuctFace.YMinFace;
                    case "YMaxFace":
                        return DuctFace.YMaxFace;
                    case "ZMinFace":
                        return DuctFace.ZMinFace;
                    case "ZMaxFace":
                        return DuctFace.ZMaxFace;
                    case "Unknown":
                        return DuctFace.Unknown;
                    default:
                        return DuctFace.Unknown;
                }
            }
            set
            {
                switch (value)
                {
                    case DuctFace.XMinFace:
                        ((StringComm)this["ConnectedFace"]).Value = "XMinFace";
                        break;
                    case DuctFace.YMinFace:
                        ((StringComm)this["ConnectedFace"]).Value = "YMinFace";
                        break;
                    case DuctFace.ZMinFace:
                        ((StringComm)this["ConnectedFace"]).Value = "ZMinFace";
                        break;
                    case DuctFace.XMaxFace:
                        ((StringComm)this["ConnectedFace"]).Value = "XMaxFace";
                        break;
                    case DuctFace.YMaxFace:
                        ((StringComm)this["ConnectedFace"]).Value = "YMaxFace";
                        break;
                    case DuctFace.ZMaxFace:
                        ((StringComm)this["ConnectedFace"]).Value = "ZMaxFace";
                        break;
                    case DuctFace.Unknown:
                        ((StringComm)this["ConnectedFace"]).Value = "Unknown";
                        break;
                    default:
                        ((StringComm)this["ConnectedFace"]).Value = "Unknown";
                        break;
                }
            }
        }
        public bool NeedManualRepair { get; set; }
        public DuctRepairMode RepairMode { get; set; }
        public bool HighlightInGraphics { get; set; }
        /// <summary>
        /// A duct can connect only while it has no subducts and no diffusers, for example a duct
        /// carrying a single diffuser returns false.
        /// </summary>
        public bool CanConnect
        {
            get
            {
                if (this.Subducts.Count > 0 || this.Diffusers.Count > 0)
                {
                    return false;
                }
                return true;
            }
        }
        private double m_continuityDistance = 0.0508;
        
        /// <summary>
        /// Every entry the typed properties read is registered here, so those properties work only
        /// after this constructor has run.
        /// </summary>
        public NewDuct()
        {
            this.SmallIconResource = "ductbtn.png";
            this.Add("Axis", new StringComm("X"));
            this.Add("Locked", new BoolComm(false));
            this.Add("Subducts", new DuctContainer());
            this.Add("Diffusers", new DiffuserContainer());
            this.Add("Bounds", new BoundingBoxComm());
            this.Add("ConnectedFace", new StringComm("Unknown"));
            // The minimum size starts out equal on all three axes.
            this.Add("MinimumSize", new TripletComm(0.0508, 0.0508, 0.0508));
            this.Add("Connected", new BoolComm(false));
            this.Add("ConnectedObject", new StringComm(""));
            this.NeedManualRepair = true;
            this.HighlightInGraphics = false;
            // Runs after "Bounds" has been added, because populateBoundingBox writes into that
            // entry.
            this.populateBoundingBox(this);
            this.UseDirectEditDialog = true;
            // The colour is copied one component at a time from the shared "Duct" colour, so later
            // changes to the shared colour do not reach existing ducts.
            this.Color.R.Value = CoolSimColors.Instance["Duct"].R.Value;
            this.Color.G.Value = CoolSimColors.Instance["Duct"].G.Value;
            this.Color.B.Value = CoolSimColors.Instance["Duct"].B.Value;
            this.Color.A.Value = CoolSimColors.Instance["Duct"].A.Value;
            DuctContainer subDucts = (DuctContainer)this["Subducts"];
            // Children are named "<base>_<number>": the expression splits a name into base and
            // number, and the format joins them back together.
            subDucts.ChildrenNamingExpression = @"^(.+)_(\d+)$";
            subDucts.UseChildrenNamingExpression = true;
            subDucts.ChildrenNamingStringFormat = "{0}_{1}";
            DiffuserContainer diffusers = (DiffuserContainer)this["Diffusers"];
            diffusers.ChildrenNamingExpression = @"^(.+)_(\d+)$";
            diffusers.UseChildrenNamingExpression = true;
            diffusers.ChildrenNamingStringFormat = "{0}_{1}";
            this.OnTranslationChange += new TranslationChanged(this.NewDuct_OnTranslationChange);
            // Snapping is switched off here; repair calls PerformSnap explicitly only when the
            // duct sits directly under a room.
            this.UsePreferencesForSnap = false;
            this.IsAutoSnap = false;
            this.doSnap = false;
            this.IsParentableGeom = true;
        }

        /// <summary>
        /// Builds a depth-first list: each subduct, then all its descendants, then its own
        /// diffusers, with this duct's diffusers added last. Example: a root with subduct A
        /// (holding subduct B with diffuser d2, and diffuser d1) and diffuser d0 gives [A, B, d2,
        /// d1, d0].
        /// </summary>
        public override List<IGeometryComm> GetAllGeometryChildren(ICommContext context)
        {
            List<IGeometryComm> allChildren = new List<IGeometryComm>();
            if (this.Subducts == null && this.Diffusers == null)
            {
                return allChildren;
            }
            foreach (NewDuct childs in this.Subducts)
            {
                allChildren.Add(childs);
                if (childs.Subducts.Count > 0)
                {
                    // collectGeometryChildrens adds the descendant ducts and their diffusers but
                    // not childs' own diffusers, which the loop below adds.
                    collectGeometryChildrens(childs, allChildren);
                }
                foreach (Diffuser diff in childs.Diffusers)
                {
                    allChildren.Add(diff);
                }
            }
            foreach (Diffuser diffusers in this.Diffusers)
            {
                allChildren.Add(diffusers);
            }
            return allChildren;
        }

        /// <summary>
        /// Changing the axis detaches every subduct, then swaps the size components to fit the new
        /// direction.
        /// </summary>
        public void UpdateAxis(Axis axis, ICommContext context)
        {
            Axis updatedAxis = axis;
            // Returns early when the axis is unchanged, so neither the subducts nor the size are
            // touched.
            if (this.Axis == updatedAxis)
            {
                return;
            }
            IDocumentComm current = context.CurrentDocument;
            if (current is CoolSimDoc)
            {
                // Detached subducts go to the first DuctContainer in the document as top-level
                // ducts.
                DuctContainer ducts = (DuctContainer)current.GetCommChildrenByType("DuctContainer", false)[0];
                // The loop walks a copy, so moving subducts and editing the parent links does not
                // happen while Subducts itself is being enumerated.
                List<NewDuct> subDuctList = new List<NewDuct>();
                foreach (NewDuct duct in this.Subducts)
                {
                    subDuctList.Add(duct);
                }
                foreach (NewDuct subduct in subDuctList)
                {
                    subduct.GeometryParent = null;
                    this.RemoveChildGeometry(subduct.GUID);
                    ducts.Add(subduct);
                }
            }
            // Runs whether or not the document is a CoolSimDoc, so outside one the subducts are
            // dropped without being moved anywhere.
            this.Subducts.ClearAll();
            // Must run before the Axis setter below, because this.Axis is read here as the old
            // axis.
            this.updateGeometryWithRespectToAxis(this.Axis, updatedAxis);
            // Both positive and negative axes are stored through the Axis setter, so the stored
            // axis always matches the resized box.
            this.Axis = updatedAxis;
            return;
        }

        /// <summary>
        /// Links a subduct or diffuser under this duct. Only a subduct can be rejected; other
        /// geometry types are ignored and still report true.
        /// </summary>
        public bool AddNewObject(IGeometryComm geometry, ICommContext context)
        {
            bool addNewObject = true;
            if (geometry is NewDuct)
            {
                this.Subducts.Add(geometry.Name, geometry);
                geometry.GeometryParent = this.GUID;
                this.AddChildGeometry(geometry.GUID);
                // Bounds are recomputed for the whole tree from the root duct with the new subduct
                // already linked, so the room check below sees the enlarged extent.
                updateBounds(context);
                TripletComm newMin;
                if (this.isBoundOutsideRoom(out newMin, context))
                {
                    addNewObject = false;
                    // On rejection, the GeometryParent set above is cleared again.
                    geometry.GeometryParent = null;
                    // Undoes the Subducts entry and the child-geometry link so that no trace of
                    // the rejected subduct remains.
                    this.Subducts.Remove(geometry);
                    this.RemoveChildGeometry(geometry.GUID);
                }
                else
                {
                    geometry.RefreshObject(context);
                    // Accepted subducts are selected through their parent rather than on their
                    // own.
                    geometry.CanBeSelectedIndividually = false;
                    addNewObject = true;
                }                
            }
            else if (geometry is Diffuser)
            {
                // Diffusers are linked without a bounds check and are always accepted.
                this.Diffusers.Add(geometry);
                geometry.GeometryParent = this.GUID;
                this.AddChildGeometry(geometry.GUID);
                addNewObject = true;
            }
            return addNewObject;
        }

        /// <summary>
        /// Connecting reports ExtendToNextObject's result, and then the lock copies whatever
        /// connected state that call left. Disconnecting always reports success.
        /// </summary>
        public bool SetConnectedState(bool connectedState, ICommContext context)
        {
            if (connectedState)
            {
                bool result = this.ExtendToNextObject(false, true, true, context);
                this.LockState = this.ConnectedState;
                return result;
            }
            else
            {
                this.disconnectDuctFromConnectedObject(context);
                return true;
            }
        }

        /// <summary>
        /// Refreshes this duct's own box first, then copies its minimum corner into First and its
        /// maximum corner into Second.
        /// </summary>
        public override CBTuple<DoubleTriple> GetBounds(ICommContext context)
        {
            CBTuple<DoubleTriple> result = new CBTuple<DoubleTriple>();
            this.populateBoundingBox(this);
            result.First.X = this.Bounds.MinCorner.X.Value;
            result.First.Y = this.Bounds.MinCorner.Y.Value;
            result.First.Z = this.Bounds.MinCorner.Z.Value;
            result.Second.X = this.Bounds.MaxCorner.X.Value;
            result.Second.Y = this.Bounds.MaxCorner.Y.Value;
            result.Second.Z = this.Bounds.MaxCorner.Z.Value;
            return result;
        }

        public override void RefreshChildLocations(ICommContext context)
        {
            
        }

        /// <summary>
        /// Draws only when the geometry is active and not being edited; otherwise nothing is
        /// created on this pass.
        /// </summary>
        protected override void updateEngine(IGraphicsEngine engine, ICommContext context)
        {
            if (this.IsGeometryActive && !this.IsEditing)
            {
                BoxObject ductObject = new BoxObject();
                ductObject.Name = this.Name;
                ductObject.Size.Set(this.Size.X.Value, this.Size.Y.Value, this.Size.Z.Value);
                // The drawn position is the stored translation plus a display offset; the stored
                // translation itself is left unchanged.
                CBTriple<double> displayOffset = this.getDisplayOffset(context);
                ductObject.Translation.Set(this.Transform.Translation.X.Value + displayOffset.First,
                                            this.Transform.Translation.Y.Value + displayOffset.Second,
                                            this.Transform.Translation.Z.Value + displayOffset.Third);
                // Highlight takes precedence over lock, and lock takes precedence over the duct's
                // own colour; all three keep the duct's alpha.
                if (this.HighlightInGraphics)
                {
                    ductObject.Color.Set(0.1, 0.63, 0.886, this.Color.A.Value);
                }
                else if(this.LockState)
                {
                    ductObject.Color.Set(0, 0, 0, this.Color.A.Value);
                }
                else if (!this.HighlightInGraphics)
                {
                    ductObject.Color.Set(this.Color.R.Value, this.Color.G.Value, this.Color.B.Value, this.Color.A.Value);
                }                
                // Text is placed on the top face, and the box is outlined using the shared "Duct
                // Outline" colour.
                ductObject.TextFaces = AlignFaces.Top;
                ductObject.Scribe = true;
                ductObject.ScribeColor.Set((double)(CoolSimColors.Instance["Duct Outline"]).R.Value, (double)(CoolSimColors.Instance["Duct Outline"]).G.Value,
                                            (double)(CoolSimColors.Instance["Duct Outline"]).B.Value, (double)(CoolSimColors.Instance["Duct Outline"]).A.Value);
                this.CreateObject(ductObject);
            }
            
        }

        /// <summary>
        /// Repairs only active ducts still marked NeedManualRepair, and does nothing if no room can
        /// be found.
        /// </summary>
        protected override void repair(Dictionary<string, object> data, ICommContext context)
        {
            if (this.IsGeometryActive && this.NeedManualRepair)
            {
                // The room comes from the enclosing CoolSimDoc, or else from the geometry parent
                // when that parent is itself a Room.
                IContainerComm documentComm = this.GetNextCommParentByType("CoolSimDoc");
                Room room = null;
                if (documentComm is CoolSimDoc)
                {
                    room = ((CoolSimDoc)documentComm).GetRoom();
                }
                else if(!string.IsNullOrEmpty(this.GeometryParent))
                {
                    IGeometryComm prevDucts = SearchManager.Instance.GetGuidById<IGeometryComm>(this.GeometryParent, context);
                    if (prevDucts != null && prevDucts is Room)
                    {
                        room = (Room)prevDucts;
                    }
                }
                if (room == null)
                {
                    return;
                }
                // Room bounds are refreshed before snapping, so the snap uses the current room
                // extent.
                room.GetAllBounds(context);
                // Only a duct placed directly under a room snaps; subducts keep their position
                // relative to their parent.
                if (this.GetGeometryParent(context) is Room)
                {
                    this.PerformSnap(context);
                }
                List<IGeometryComm> childs = this.GetAllGeometryChildren(context);
                // Clears the flag on every descendant so their own repair passes do nothing and
                // this pass covers the whole subtree.
                foreach (IGeometryComm child in childs)
                {
                    if (child is NewDuct)
                    {
                        ((NewDuct)child).NeedManualRepair = false;
                    }
                    else if (child is Diffuser)
                    {
                        ((Diffuser)child).NeedManualRepair = false;
                    }
                    
                }
                this.updateBounds(context);
                // "UseLock" is honoured only when it holds a bool; a missing or non-bool value is
                // treated as false.
                if (data.ContainsKey("UseLock") && data["UseLock"] is bool)
                {
                    bool lockState = (bool)data["UseLock"];
                    this.updateChildrensTranslation(lockState, context);
                }
                else
                {
                    this.updateChildrensTranslation(false, context);
                }
                // A second recompute reflects where updateChildrensTranslation left the children.
                this.updateBounds(context);
            }
        }

        /// <summary>
        /// Resets every box in the tree, then rebuilds the root box by merging each descendant
        /// duct's freshly populated box into it; diffusers are skipped.
        /// </summary>
        public void updateBounds(ICommContext context)
        {
            this.clearBounds(context);
            NewDuct rootDuct = this.GetRootDuct(this, context);
            List<IGeometryComm> ductChildrens = rootDuct.GetAllGeometryChildren(context);
            // The root is populated before any merge, so it starts from its own extent rather than
            // from the empty box.
            this.populateBoundingBox(rootDuct);
            foreach (IGeometryComm wall in ductChildrens)
            {
                if (wall is NewDuct)
                {
                    NewDuct duct = wall as NewDuct;
                    this.populateBoundingBox(duct);
                    updateBoundingBox(rootDuct, duct.Bounds, context);
                }                
            }            
        }

        /// <summary>
        /// Sets each box to an inverted empty state, with the minimum at double.MaxValue and the
        /// maximum at double.MinValue, so that any real coordinate replaces it in a min/max merge.
        /// Example: a min X of 1.2 beats double.MaxValue.
        /// </summary>
        private void clearBounds(ICommContext context)
        {
            NewDuct rootDuct = this.GetRootDuct(this, context);
            List<IGeometryComm> ducts = rootDuct == null ? this.GetAllGeometryChildren(context) : rootDuct.GetAllGeometryChildren(context);
            foreach (IGeometryComm wall in ducts)
            {
                if (wall is NewDuct)
                {
                    NewDuct duct = wall as NewDuct;
                    duct.Bounds.MinCorner.X.Value = double.MaxValue;
                    duct.Bounds.MinCorner.Y.Value = double.MaxValue;
                    duct.Bounds.MinCorner.Z.Value = double.MaxValue;
                    duct.Bounds.MaxCorner.X.Value = double.MinValue;
                    duct.Bounds.MaxCorner.Y.Value = double.MinValue;
                    duct.Bounds.MaxCorner.Z.Value = double.MinValue;
                }                
            }
            // This duct is reset as well, in case it is the root and so is not in the descendant
            // list.
            this.Bounds.MinCorner.X.Value = double.MaxValue;
            this.Bounds.MinCorner.Y.Value = double.MaxValue;
            this.Bounds.MinCorner.Z.Value = double.MaxValue;
            this.Bounds.MaxCorner.X.Value = double.MinValue;
            this.Bounds.MaxCorner.Y.Value = double.MinValue;
            this.Bounds.MaxCorner.Z.Value = double.MinValue;            
        }

        /// <summary>
        /// Follows GeometryParent links upward while the parent is a NewDuct and returns the
        /// topmost one. A duct whose parent is a room, another type, or no parent is its own root.
        /// </summary>
        public NewDuct GetRootDuct(NewDuct currentDuct, ICommContext context)
        {
            IGeometryComm prevDuct = currentDuct.GetGeometryParent(context);
            if (prevDuct is NewDuct)
            {
                prevDuct = this.GetRootDuct((NewDuct)prevDuct, context);
                return (NewDuct)prevDuct;
            }
            else
            {
                return currentDuct;
            }
        }

        /// <summary>
        /// Swaps the size component of the old axis with that of the new axis, so the duct's long
        /// dimension follows the new direction. The sign is ignored: X to NEG_X, or Y to NEG_Y,
        /// keeps the size as it is. Example: with a size of (2, 0.3, 0.2), going from X to Y gives
        /// (0.3, 2, 0.2).
        /// </summary>
        private void updateGeometryWithRespectToAxis(Axis oldAxis, Axis newAxis)
        {
            switch (oldAxis)
            {
                case Axis.X:
                case Axis.NEG_X:
                    {
                        double swap = 0;
                        // A new axis on the same line as the old one matches no swap case, so the
                        // size stays unchanged.
                        switch (newAxis)
                        {
                            case Axis.NEG_X:
                                break;
                            case Axis.Y:
                            case Axis.NEG_Y:
                                swap = this.Size.X.Value;
                                this.Size.X.Value = this.Size.Y.Value;
                                this.Size.Y.Value = swap;
                                break;
                            case Axis.Z:
                            case Axis.NEG_Z:
                                swap = this.Size.X.Value;
                                this.Size.X.Value = this.Size.Z.Value;
                                this.Size.Z.Value = swap;
                                break;
                        }
                    }
                    break;
                case Axis.Y:
                case Axis.NEG_Y:
                    {
                        double swap = 0;
                        switch (newAxis)
                        {
                            case Axis.Y:
                                break;
                            case Axis.NEG_Y:
                                break;
                            case Axis.X:
                            case Axis.NEG_X:
                                swap = this.Size.X.Value;
                                this.Size.X.Value = this.Size.Y.Value;
                                this.Size.Y.Value = swap;
                                break;
                            case Axis.Z:
                            case Axis.NEG_Z:
                                swap = this.Size.Y.Value;
                                this.Size.Y.Value = this.Size.Z.Value;
                                this.Size.Z.Value = swap;
                                break;
                        }
                    }
                    break;
                case Axis.Z:
                case Axis.NEG_Z:
                    {
                        double swap = 0;
                        switch (newAxis)
                        {
                            case Axis.Z:
                                break;
                            case Axis.X:
                            case Axis.NEG_X:
                                swap = this.Size.X.Value;
                                this.Size.X.Value = this.Size.Z.Value;
                                this.Size.Z.Value = swap;
                                break;
                            case Axis.Y:
                            case Axis.NEG_Y:
                                swap = this.Size.Y.Value;
                                this.Size.Y.Value = this.Size.Z.Value;
                                this.Size.Z.Value = swap;
                                break;
                        }
                    }
                    break;
                default:
                    break;
            }
        }

        /// <summary>
        /// Recursive helper for GetAllGeometryChildren: for each subduct it adds the subduct,
        /// recurses into it, and then adds its diffusers. The diffusers of the duct passed in are
        /// left for the caller to add.
        /// </summary>
        private void collectGeometryChildrens(NewDuct duct, List<IGeometryComm> geometryList)
        {
            foreach (NewDuct childs in duct.Subducts)
            {
                geometryList.Add(childs);
                if (childs.Subducts.Count > 0)
                {
                    this.collectGeometryChildrens(childs, geometryList);
                }
                foreach (Diffuser diff in childs.Diffusers)
                {
                    geometryList.Add(diff);
                }
            }
        }
    }
}

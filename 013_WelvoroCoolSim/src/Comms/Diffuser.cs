/*
 * Models a flat air diffuser attached to a duct: the open-area percentage and the connected face
 * are stored as named child values, and the plane orientation is kept in a plain field.
 * ConnectedFace converts between the stored string and the DuctFace enum, and
 * PlanePerpendicularAxis turns that face into a signed axis. updateEngine draws the diffuser as a
 * thin box, flattened along the axis its Plane leaves out. When NeedManualRepair is set and the
 * parent is a NewDuct, repair builds the duct's extents and passes them to clipObject, which
 * slides the diffuser back inside them within its plane and reports any move. The two name helpers
 * build names by prefixing the names of parent objects.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Graphics.Interfaces;
using Welvoro.Graphics.Base;

namespace Welvoro.CoolSim.Comms
{
    public class Diffuser : GeometryOrgPlaneComm
    {
        /// <summary>
        /// Casts the child that the constructor registers under "Percent Open Area". The
        /// constructor limits it to 5–98 and starts it at 80.
        /// </summary>
        public DoubleComm PercentOpenArea { get { return (DoubleComm)this["Percent Open Area"]; } }
        public bool NeedManualRepair { get; set; }
        public DuctFace ConnectedFace
        {
            get
            {
                // Reads the StringComm child added in the constructor. Any text other than the six
                // face names falls through to DuctFace.Unknown, and so does the literal "Unknown".
                string strVal = ((StringComm)this["ConnectedFace"]).Value;
                DuctFace retVal = DuctFace.Unknown;
                switch (strVal)
                {
                    case "XMinFace":
                        retVal = DuctFace.XMinFace;
                        break;
                    case "XMaxFace":
                        retVal = DuctFace.XMaxFace;
                        break;
                    case "YMinFace":
                        retVal = DuctFace.YMinFace;
                        break;
                    case "YMaxFace":
                        retVal = DuctFace.YMaxFace;
                        break;
                    case "ZMinFace":
                        retVal = DuctFace.ZMinFace;
                        break;
                    case "ZMaxFace":
                        retVal = DuctFace.ZMaxFace;
                        break;
                    case "Unknown":
                        retVal = DuctFace.Unknown;
                        break;
                    default:
                        retVal = DuctFace.Unknown;
                        break;
                }
                return retVal;
            }
            set
            {
                // Stores each enum value's own name, so a get after a set returns the same face.
                // Any value outside the six faces is stored as "Unknown".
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

        /// <summary>
        /// Plane is kept in this field rather than as a named child. The constructor sets it to XY.
        /// </summary>
        DiffuserPlane m_Plane;
        [System.ComponentModel.Category("Diffuser")]
        [System.ComponentModel.Description("The diffuser location direction.")]
        [StateProperty(FieldTypes.Text)]
        public virtual DiffuserPlane Plane
        {
            get
            {
                return m_Plane;
            }
            set
            {
                m_Plane = value;
            }
        }

        public bool HighlightInGraphics
        {
            get; set;
        }
        /// <summary>
        /// The two Add calls must come first, because PercentOpenArea and ConnectedFace look their
        /// children up by name. The color is copied channel by channel from the "Grill" palette
        /// entry. NeedManualRepair starts true, so the first repair call clips the diffuser to its
        /// duct.
        /// </summary>
        public Diffuser()
        {
            Add("Percent Open Area", new DoubleComm());
            PercentOpenArea.RangeMax = 98.0;
            PercentOpenArea.RangeMin = 5.0;
            PercentOpenArea.Value = 80.0;
            Add("ConnectedFace", new StringComm("Unknown"));
            m_Plane = DiffuserPlane.XY;
            Color.R.Value = Singletons.CoolSimColors.Instance["Grill"].R.Value;
            Color.G.Value = Singletons.CoolSimColors.Instance["Grill"].G.Value;
            Color.B.Value = Singletons.CoolSimColors.Instance["Grill"].B.Value;
            Color.A.Value = Singletons.CoolSimColors.Instance["Grill"].A.Value;
            NeedManualRepair = true;
            HighlightInGraphics = false;
            UseDirectEditDialog = true;
            IsParentableGeom = true;
        }


        /// <summary>
        /// Min faces map to negative axes and max faces to positive ones; for example, YMinFace
        /// gives NEG_Y and ZMaxFace gives Z. Unknown, or any face not listed, leaves Axis.UNKNOWN.
        /// </summary>
        public Axis PlanePerpendicularAxis()
        {
            Axis eRetVal = Axis.UNKNOWN;
            switch (ConnectedFace)
            {
                case DuctFace.XMinFace:
                    eRetVal = Axis.NEG_X;
                    break;
                case DuctFace.YMinFace:
                    eRetVal = Axis.NEG_Y;
                    break;
                case DuctFace.ZMinFace:
                    eRetVal = Axis.NEG_Z;
                    break;
                case DuctFace.XMaxFace:
                    eRetVal = Axis.X;
                    break;
                case DuctFace.YMaxFace:
                    eRetVal = Axis.Y;
                    break;
                case DuctFace.ZMaxFace:
                    eRetVal = Axis.Z;
                    break;
            }
            return eRetVal;
        }

        public string GetNameWithoutRootDuct(ICommContext context)
        {
            return getFullNameWithoutRootDuct(this, Name, context);
        }

        /// <summary>
        /// Walks up the tree while the parent is a Diffuser, prefixing that parent's name unless
        /// the parent itself sits directly under a Room. Example: DF2 under DF1 under a NewDuct
        /// gives "DF1_DF2"; if DF1 sits in a Room, the result stays "DF2". The walk stops at the
        /// first parent that is not a Diffuser, including a null parent.
        /// </summary>
        private string getFullNameWithoutRootDuct(Diffuser duct, string name, ICommContext context)
        {
            string retVal = name;
            IGeometryComm parent = duct.GetGeometryParent(context);
            if (parent is Diffuser)
            {
                if (!(parent.GetGeometryParent(context) is Room))
                    retVal = parent.Name + "_" + retVal;
                retVal = getFullNameWithoutRootDuct((Diffuser)parent, retVal, context);
            }
            return retVal;
        }

        protected override void updateEngine(IGraphicsEngine engine, ICommContext context)
        {
            // Nothing is drawn while the geometry is inactive or being edited.
            if (IsGeometryActive && !IsEditing)
            {
                this.DebugOut("UpdateEngine foreach diffuser: Name=" + this.Name);
                BoxObject box = new BoxObject();
                box.Name = this.Name;
                box.TextFaces = AlignFaces.Front;
                if (HighlightInGraphics)
                {
                    // A highlighted diffuser uses a fixed blue-like RGB with the "Duct" palette
                    // alpha; otherwise it is drawn as translucent white at alpha 0.7.
                    box.Color.Set(0.1, 0.63, 0.886, Singletons.CoolSimColors.Instance["Duct"].A.Value);
                }
                else
                {
                    box.Color.Set(1.0, 1.0, 1.0, 0.7);
                }
                CBTriple<double> o = getDisplayOffset(context);
                box.Size.X = Convert.ToSingle(Size.X.Value);
                box.Size.Y = Convert.ToSingle(Size.Y.Value);
                box.Size.Z = Convert.ToSingle(Size.Z.Value);
                // Replaces the size along the plane's normal with 0.02. For example, an XY
                // diffuser of 0.6 × 0.6 × 0.3 is drawn as 0.6 × 0.6 × 0.02.
                double planerThickness = 0.02;
                switch (Plane)
                {
                    case DiffuserPlane.XY:
                        box.Size.Z = planerThickness;
                        break;
                    case DiffuserPlane.XZ:
                        box.Size.Y = planerThickness;
                        break;
                    case DiffuserPlane.YZ:
                        box.Size.X = planerThickness;
                        break;
                }
                box.Scribe = true;
                box.ScribeColor.Set(
                    Singletons.CoolSimColors.Instance["Diffuser Outline"].R.Value,
                    Singletons.CoolSimColors.Instance["Diffuser Outline"].G.Value,
                    Singletons.CoolSimColors.Instance["Diffuser Outline"].B.Value,
                    Singletons.CoolSimColors.Instance["Diffuser Outline"].A.Value);
                // The box is placed at the diffuser's translation shifted by the display offset
                // taken from getDisplayOffset.
                box.Translation.Set(Transform.Translation.X.Value + o.First, Transform.Translation.Y.Value + o.Second, Transform.Translation.Z.Value + o.Third);
                CreateObject(box);
            }
        }

        protected override void repair(Dictionary<string, object> data, ICommContext context)
        {
            // Does nothing when the diffuser is inactive or NeedManualRepair is false; no code
            // here clears the flag.
            if(!IsGeometryActive || !NeedManualRepair)
                return;

            // Only a NewDuct parent triggers clipping; any other parent leaves the diffuser where
            // it is.
            IGeometryComm parent = this.GetGeometryParent(context);
            if (parent != null && parent is NewDuct)
            {
                NewDuct duct = parent as NewDuct;

                // Duct extents treat the duct translation as its center. For example, X
                // translation 2.0 with size 1.0 gives an X range of 1.5 to 2.5.
                TripletComm ductMin = new TripletComm();
                ductMin.X.Value = duct.Transform.Translation.X.Value - duct.Size.X.Value * 0.5;
                ductMin.Y.Value = duct.Transform.Translation.Y.Value - duct.Size.Y.Value * 0.5;
                ductMin.Z.Value = duct.Transform.Translation.Z.Value - duct.Size.Z.Value * 0.5;
                TripletComm ductMax = new TripletComm();
                ductMax.X.Value = duct.Transform.Translation.X.Value + duct.Size.X.Value * 0.5;
                ductMax.Y.Value = duct.Transform.Translation.Y.Value + duct.Size.Y.Value * 0.5;
                ductMax.Z.Value = duct.Transform.Translation.Z.Value + duct.Size.Z.Value * 0.5;

                CBTuple<DoubleTriple> tup = new CBTuple<DoubleTriple>();
                DoubleTriple boundsMin = new DoubleTriple();
                boundsMin.X = ductMin.X.Value;
                boundsMin.Y = ductMin.Y.Value;
                boundsMin.Z = ductMin.Z.Value;
                DoubleTriple boundsMax = new DoubleTriple();
                boundsMax.X = ductMax.X.Value;
                boundsMax.Y = ductMax.Y.Value;
                boundsMax.Z = ductMax.Z.Value;
                // Collapses the bounds along the plane's normal onto the duct's max side; for
                // example, XY with Z 0..3 becomes Z 3..3. clipObject reads only the two in-plane
                // axes, so this collapse does not move the diffuser.
                switch (Plane)
                {
                    case DiffuserPlane.XY:
                        boundsMin.Z = boundsMax.Z;
                        break;
                    case DiffuserPlane.XZ:
                        boundsMin.Y = boundsMax.Y;
                        break;
                    case DiffuserPlane.YZ:
                        boundsMin.X = boundsMax.X;
                        break;
                }
                tup.First = boundsMin;
                tup.Second = boundsMax;
                clipObject(tup, ClipType.KeepSize, context);
            }
        }
        /// <summary>
        /// For each in-plane axis, computes the shift that brings the diffuser's bounds inside
        /// maxBounds and adds it to the translation; size is only read, never changed. The low edge
        /// is checked first, so a diffuser wider than the bounds ends up aligned to the min edge.
        /// Example: X 1.2..1.8 against 1.5..2.5 shifts by +0.3; X 2.3..2.8 shifts by −0.3, ending
        /// at 2.0..2.5.
        /// </summary>
        protected override void clipObject(CBTuple<DoubleTriple> maxBounds, ClipType clip, ICommContext context)
        {
            // The old values are captured so a change can be detected and passed on to
            // positionOrSizeHasChanged.
            double oldX = Transform.Translation.X.Value;
            double oldY = Transform.Translation.Y.Value;
            double oldZ = Transform.Translation.Z.Value;
            double oldSizeX = Size.X.Value;
            double oldSizeY = Size.Y.Value;
            double oldSizeZ = Size.Z.Value;
            CBTuple<DoubleTriple> bounds = GetBounds(context);
            TripletComm overlap = new TripletComm();
            switch (Plane)
            {
                case DiffuserPlane.XY:
                    if (bounds.First.X < maxBounds.First.X)
                        overlap.X.Value = (maxBounds.First.X - bounds.First.X);
                    else if (bounds.Second.X > maxBounds.Second.X)
                        overlap.X.Value = (maxBounds.Second.X - bounds.Second.X);
                    if (bounds.First.Y < maxBounds.First.Y)
                        overlap.Y.Value = (maxBounds.First.Y - bounds.First.Y);
                    else if (bounds.Second.Y > maxBounds.Second.Y)
                        overlap.Y.Value = (maxBounds.Second.Y - bounds.Second.Y);
                    break;
                case DiffuserPlane.XZ:
                    if (bounds.First.X < maxBounds.First.X)
                        overlap.X.Value = (maxBounds.First.X - bounds.First.X);
                    else if (bounds.Second.X > maxBounds.Second.X)
                        overlap.X.Value = (maxBounds.Second.X - bounds.Second.X);
                    if (bounds.First.Z < maxBounds.First.Z)
                        overlap.Z.Value = (maxBounds.First.Z - bounds.First.Z);
                    else if (bounds.Second.Z > maxBounds.Second.Z)
                        overlap.Z.Value = (maxBounds.Second.Z - bounds.Second.Z);
                    break;
                case DiffuserPlane.YZ:
                    if (bounds.First.Y < maxBounds.First.Y)
                        overlap.Y.Value = (maxBounds.First.Y - bounds.First.Y);
                    else if (bounds.Second.Y > maxBounds.Second.Y)
                        overlap.Y.Value = (maxBounds.Second.Y - bounds.Second.Y);
                    if (bounds.First.Z < maxBounds.First.Z)
                        overlap.Z.Value = (maxBounds.First.Z - bounds.First.Z);
                    else if (bounds.Second.Z > maxBounds.Second.Z)
                        overlap.Z.Value = (maxBounds.Second.Z - bounds.Second.Z);
                    break;
            }

            Transform.Translation.X.Value += overlap.X.Value;
            Transform.Translation.Y.Value += overlap.Y.Value;
            Transform.Translation.Z.Value += overlap.Z.Value;

            // The change notification fires only when at least one translation or size value
            // differs from what was captured at entry.
            if (Transform.Translation.X.Value != oldX || Transform.Translation.Y.Value != oldY ||
                Transform.Translation.Z.Value != oldZ || Size.X.Value != oldSizeX ||
                Size.Y.Value != oldSizeY || Size.Z.Value != oldSizeZ)
                positionOrSizeHasChanged(
                    new CBTriple<double>(oldX, oldY, oldZ),
                    new CBTriple<double>(oldSizeX, oldSizeY, oldSizeZ),
                    context);
        }
        protected override string getBaseName()
        {
            return "DF";
        }

        /// <summary>
        /// Under a NewDuct, the name is prefixed with the duct's export name; for example, duct
        /// "D1" and diffuser "DF3" give "D1_DF3". Under any other parent, the plain Name is
        /// returned.
        /// </summary>
        public string GetExportName(ICommContext context)
        {
            string retVal = Name;
            IGeometryComm parent = this.GetGeometryParent(context);
            if (parent is NewDuct)
                retVal = ((NewDuct)parent).GetExportName(context) + "_" + Name;
            return retVal;
        }
    }
}

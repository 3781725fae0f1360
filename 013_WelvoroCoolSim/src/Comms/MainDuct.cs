/*
 * Builds a main cooling duct from legacy key/value data and turns it into a drawable box.
 * RefreshFromLegacy reads the legacy entries to set the duct's name, colour, size and centre. It
 * then rebuilds the diffuser children, and for each legacy inline CRAC it adds one duct brick and
 * one container holding that CRAC's name, temperature and flow-rate entries. updateEngine later
 * converts the current size, translation, diffusers and CRAC bricks into a box with child planes
 * and boxes, and child positions are offsets from the duct centre. A refresh therefore has to run
 * before an update for the drawing to reflect legacy data.
 */
using Welvoro.Comm;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.CoolSim.Commands;
using Welvoro.CoolSim.Singletons;
using Welvoro.Graphics;
using Welvoro.Graphics.Base;
using Welvoro.Graphics.Interfaces;
using System;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
namespace Welvoro.CoolSim.Comms
{
    public class MainDuct : Duct
    {
        /// <summary>
        /// Stays null until updateEngine runs while geometry is active and not being edited, and
        /// each such run replaces it with a new box.
        /// </summary>
        private BoxObject bo;

        [Browsable(false)]
        public DuctContainer Subducts
        {
            get
            {
                return (DuctContainer)this["Subducts"];
            }
        }
        [Browsable(false)]
        public IContainerComm CracDucts
        {
            get
            {
                // Holds the GeometryBrickComm bricks that RefreshFromLegacy creates and
                // updateEngine draws as child boxes.
                return (IContainerComm)this["CRAC Ducts"];
            }
        }

        [Browsable(false)]
        public IContainerComm InlineCracContainer
        {
            get
            {
                // Holds one container per legacy inline CRAC, in the same order as the bricks in
                // CracDucts.
                return (IContainerComm)this["Inline CRAC Container"];
            }
        }
        [Browsable(false)]
        public IContainerComm LegacyInlineCracContainer
        {
            get
            {
                // Reads from Legacy, not from this object's own children, and its key is spelled
                // "Inline Crac Container", unlike the key used by InlineCracContainer.
                return (IContainerComm)Legacy["Inline Crac Container"];
            }
        }
        [Browsable(false)]
        public override GraphicsObject GraphicsObject
        {
            get
            {
                // Returns null before the first updateEngine call that builds a box.
                return bo;
            }
        }
        public MainDuct()
            : base()
        {
            SmallIconResource = "ductbtn.png";
            // These keys must match the strings the Subducts, CracDucts and InlineCracContainer
            // properties look up.
            Add("Subducts", new SimpleGeometryContainer());
            Add("CRAC Ducts", new SimpleGeometryContainer());
            Add("Inline CRAC Container", new SimpleGeometryContainer());
        }
        [LaunchableMethod("Geometry")]
        public override void RefreshFromLegacy(ICommContext context)
        {
            // Both flags are set before the legacy check, so the duct becomes active and visible
            // even when no legacy name is present.
            IsGeometryActive = true;
            IsGeometryVisible = true;
            // The whole conversion runs only when legacy data carries "Main Duct Name"; otherwise
            // only the base refresh happens.
            if (Legacy != null && Legacy.Contains("Main Duct Name"))
            {
                string mainDuctName = ((StringComm)Legacy["Main Duct Name"]).Value;
                // An empty legacy name gets the next free name based on the common name, a name
                // already used in Parent gets the next free variant of itself, and any other name
                // is kept; Parent must be non-null here.
                Name = string.IsNullOrEmpty(mainDuctName) ? Parent.GetNextAvailableName(getCommonName()) 
                    : Parent.Contains(mainDuctName) ? Parent.GetNextAvailableName(mainDuctName) : mainDuctName;
               
                // Copies the shared "Duct" palette colour channel by channel.
                Color.R.Value = CoolSimColors.Instance["Duct"].R.Value;
                Color.G.Value = CoolSimColors.Instance["Duct"].G.Value;
                Color.B.Value = CoolSimColors.Instance["Duct"].B.Value;
                Color.A.Value = CoolSimColors.Instance["Duct"].A.Value;

                // The direction string picks which horizontal axis the length lies along, and
                // RemovalDirection records that axis as a unit vector for placing diffusers later.
                string mainDuctDirection = ((StringComm)Legacy["Main Duct Direction"]).Value;
                Vec3<double> RemovalDirection = new Vec3<double>(0.0, 0.0, 0.0);
                if (mainDuctDirection == "X")
                {
                    Size.X.Value = ((DoubleComm)Legacy["Main Duct Length"]).Value;
                    Size.Z.Value = ((DoubleComm)Legacy["Main Duct Width"]).Value;
                    // The translation is the centre, so it is the start plus half the length; for
                    // example, start 2.0 and length 6.0 give a centre of 5.0.
                    Transform.Translation.X.Value = ((DoubleComm)Legacy["Main Duct Start X"]).Value +
                                                     0.5 * Size.X.Value;
                    // The cross-axis position comes from the first legacy inline CRAC's start, so
                    // this path relies on that container having a first child.
                    double inlineCracCentreZ = ((DoubleComm)((IContainerComm)LegacyInlineCracContainer.GetChildByIndex(0))["Legacy.Inline CRAC Start Z"]).Value;
                    Transform.Translation.Z.Value = inlineCracCentreZ + 0.5 * Size.Z.Value;
                    RemovalDirection.X = 1.0;
                }
                else if (mainDuctDirection == "Z")
                {
                    Size.X.Value = ((DoubleComm)Legacy["Main Duct Width"]).Value;
                    Size.Z.Value = ((DoubleComm)Legacy["Main Duct Length"]).Value;
                    // Along Z the start is still read from the "Main Duct Start X" entry.
                    Transform.Translation.Z.Value = ((DoubleComm)Legacy["Main Duct Start X"]).Value +
                                                    0.5 * Size.Z.Value;

                    double inlineCracCentreX = ((DoubleComm)((IContainerComm)LegacyInlineCracContainer.GetChildByIndex(0))["Legacy.Inline CRAC Start X"]).Value;
                    Transform.Translation.X.Value = inlineCracCentreX + 0.5 * Size.X.Value;
                    RemovalDirection.Z = 1.0;
                }
                else throw new System.NotImplementedException();
                Size.Y.Value = ((DoubleComm)Legacy["Main Duct Height"]).Value;
                // The vertical centre is the start Y plus half the height.
                Transform.Translation.Y.Value = ((DoubleComm)Legacy["Main Duct Start Y"]).Value +
                                                0.5 * Size.Y.Value;
                // Clearing first keeps a repeated refresh from duplicating children, and Diffusers
                // ends up empty when the diffuser count is zero.
                Diffusers.ClearAll();
                CracDucts.ClearAll();
                InlineCracContainer.ClearAll();
                // The count only gates the loop; once it is positive, every child of
                // LegacyDiffuserContainer is converted, whatever the count says.
                if (((IntegerComm)Legacy["Main Duct Diffuser Count"]).Value > 0)
                {
                    foreach (IContainerComm diffuserComm in LegacyDiffuserContainer)
                    {
                        Diffuser diffuser = new Diffuser();
                        diffuser.Name = ((StringComm)diffuserComm["Diffuser Name"]).Value;
                        diffuser.Size.X.Value = ((DoubleComm)diffuserComm["Diffuser Length"]).Value;
                        diffuser.Size.Z.Value = ((DoubleComm)diffuserComm["Diffuser Width"]).Value;
                        // The legacy height is shifted down by half the duct height; for example,
                        // 0.4 with a duct height of 0.6 gives 0.1.
                        diffuser.Transform.Translation.Y.Value = ((DoubleComm)diffuserComm["Diffuser Height (Y Position)"]).Value
                                                                    - 0.5 * Size.Y.Value;
                        double diffuserStartPosition = ((DoubleComm)diffuserComm["Diffuser Start Position"]).Value;
                        if (RemovalDirection.X != 0.0)
                        {
                            // Starts at the duct's near end (minus half its length), adds half the
                            // diffuser length and the start position; a 6.0 duct, a 1.0 diffuser
                            // and a start of 2.0 give -3 + 0.5 + 2 = -0.5. Across the duct the
                            // diffuser is centred at 0.
                            diffuser.Transform.Translation.X.Value = - 0.5 * Size.X.Value + 
                                                                       0.5 * diffuser.Size.X.Value 
                                                                       + diffuserStartPosition; 
                            diffuser.Transform.Translation.Z.Value = 0.0; 
                        }
                        else if (RemovalDirection.Z != 0.0)
                            {
                            diffuser.Transform.Translation.X.Value = 0.0;
                            diffuser.Transform.Translation.Z.Value = - 0.5 * Size.Z.Value 
                                                                        + 0.5 * diffuser.Size.Z.Value 
                                                                        + diffuserStartPosition;
                        }
                        else
                        {
                            throw new NotImplementedException();
                        }
                        Diffusers.Add(diffuser);
                    }
                }
                // Each legacy inline CRAC yields exactly one brick and one container, added in
                // matching order.
                foreach (IContainerComm inlineCracChildComm in LegacyInlineCracContainer)
                {
                    GeometryBrickComm cracDuct = new GeometryBrickComm();
                    SimpleContainerComm simpCracInlineComm = new SimpleContainerComm();
                    cracDuct.Color.R.Value = CoolSimColors.Instance["Duct"].R.Value;
                    cracDuct.Color.G.Value = CoolSimColors.Instance["Duct"].G.Value;
                    cracDuct.Color.B.Value = CoolSimColors.Instance["Duct"].B.Value;
                    cracDuct.Color.A.Value = CoolSimColors.Instance["Duct"].A.Value;
                    cracDuct.Size.X.Value = ((DoubleComm)inlineCracChildComm["Legacy.Inline CRAC Length"]).Value;
                    cracDuct.Size.Z.Value = ((DoubleComm)inlineCracChildComm["Legacy.Inline CRAC Width"]).Value;
                    // The brick fills the gap from the CRAC height up to the duct bottom (centre Y
                    // minus half height); a centre of 2.3, a height of 0.6 and a CRAC height of
                    // 1.8 give 2.0 - 1.8 = 0.2.
                    cracDuct.Size.Y.Value = Transform.Translation.Y.Value  - 0.5 * Size.Y.Value
                                             - ((DoubleComm)inlineCracChildComm["Legacy.Inline CRAC Height"]).Value;
                    // The absolute centre (start plus half size) minus the duct centre gives the
                    // offset the child box needs, because it is drawn inside the duct box.
                    cracDuct.Transform.Translation.X.Value = ((DoubleComm)inlineCracChildComm["Legacy.Inline CRAC Start X"]).Value +
                                                        0.5 * cracDuct.Size.X.Value
                                                        - Transform.Translation.X.Value;
                    cracDuct.Transform.Translation.Z.Value = ((DoubleComm)inlineCracChildComm["Legacy.Inline CRAC Start Z"]).Value +
                                                        0.5 * cracDuct.Size.Z.Value
                                                        - Transform.Translation.Z.Value;
                    // Continuing the example above, 1.8 + 0.1 - 2.3 = -0.4, which is the brick
                    // centre relative to the duct centre.
                    cracDuct.Transform.Translation.Y.Value = ((DoubleComm)inlineCracChildComm["Legacy.Inline CRAC Height"]).Value +
                                                                0.5 * cracDuct.Size.Y.Value 
                                                                - Transform.Translation.Y.Value;
                    simpCracInlineComm.Name = ((StringComm)inlineCracChildComm["Legacy.Inline CRAC Name"]).Value;
                    // The temperature and flow-rate entries are the legacy child's own objects,
                    // added to the new container.
                    simpCracInlineComm.Add(inlineCracChildComm["Legacy.Inline CRAC Temperature"]);
                    simpCracInlineComm.Add(inlineCracChildComm["Legacy.Inline CRAC Flow Rate"]);

                    CracDucts.Add(cracDuct);
                    InlineCracContainer.Add(simpCracInlineComm);
                }
            }
            // The base refresh runs in every case, after the duct-specific conversion.
            base.RefreshFromLegacy(context);
        }

        protected override void updateEngine(IGraphicsEngine engine, ICommContext context)
        {
            // While inactive or editing, bo keeps its previous object, which may be null.
            if (!IsGeometryActive || IsEditing)
                return;
            // A fresh box is built on every call, and its colour comes from the palette rather
            // than from the Color values set during refresh.
            bo = new BoxObject();
            bo.Name = Name;
            bo.Size.Set(Size.X.Value, Size.Y.Value, Size.Z.Value);
            bo.Translation.Set(Transform.Translation.X.Value, Transform.Translation.Y.Value, Transform.Translation.Z.Value);
            bo.Color.Set(CoolSimColors.Instance["Duct"].R.Value,
                        CoolSimColors.Instance["Duct"].G.Value,
                        CoolSimColors.Instance["Duct"].B.Value,
                        CoolSimColors.Instance["Duct"].A.Value);
            bo.TextFaces = AlignFaces.Top | AlignFaces.Left | AlignFaces.Right;
            bo.Scribe = true;
            bo.ScribeColor.Set(CoolSimColors.Instance["Duct Outline"].R.Value,
                                CoolSimColors.Instance["Duct Outline"].G.Value,
                                CoolSimColors.Instance["Duct Outline"].B.Value,
                                CoolSimColors.Instance["Duct Outline"].A.Value);
            // Each diffuser becomes a filled, outlined plane placed at its duct-relative
            // translation.
            foreach (Diffuser diffuser in Diffusers)
            {
                diffuser.DebugOut("UpdateEngine foreach diffuser: Name=" + diffuser.Name);
                PlaneObject diffuserObject = new PlaneObject();
                diffuserObject.Color.Set(CoolSimColors.Instance["Diffuser"].R.Value,
                                        CoolSimColors.Instance["Diffuser"].G.Value,
                                        CoolSimColors.Instance["Diffuser"].B.Value,
                                        CoolSimColors.Instance["Diffuser"].A.Value);
                diffuserObject.SizeX = Convert.ToSingle(diffuser.Size.X.Value);
                diffuserObject.SizeZ = Convert.ToSingle(diffuser.Size.Z.Value);
                diffuserObject.Filled = true;
                diffuserObject.Scribe = true;
                diffuserObject.ScribeColor.Set(CoolSimColors.Instance["Diffuser Outline"].R.Value,
                                                CoolSimColors.Instance["Diffuser Outline"].G.Value,
                                                CoolSimColors.Instance["Diffuser Outline"].B.Value,
                                                CoolSimColors.Instance["Diffuser Outline"].A.Value);
                diffuserObject.Translation.Set(diffuser.Transform.Translation.X.Value,
                    diffuser.Transform.Translation.Y.Value,
                    diffuser.Transform.Translation.Z.Value);
                bo.AddChild(diffuserObject);
            }
            // Each CRAC brick becomes an outlined box with its left and right faces hidden,
            // coloured from the brick's own Color.
            foreach (GeometryBrickComm cracduct in CracDucts)
            {
                BoxObject crac = new BoxObject();
                crac.Scribe = true;
                crac.HiddenFaces = AlignFaces.Left | AlignFaces.Right;
                crac.ScribeColor.Set(CoolSimColors.Instance["Duct Outline"].R.Value,
                                CoolSimColors.Instance["Duct Outline"].G.Value,
                                CoolSimColors.Instance["Duct Outline"].B.Value,
                                CoolSimColors.Instance["Duct Outline"].A.Value);
                crac.Color.Set(cracduct.Color.R.Value, cracduct.Color.G.Value, cracduct.Color.B.Value, cracduct.Color.A.Value);
                crac.Size.Set(cracduct.Size.X.Value, cracduct.Size.Y.Value, cracduct.Size.Z.Value);
                crac.Translation.Set(cracduct.Transform.Translation.X.Value, cracduct.Transform.Translation.Y.Value,
                                            cracduct.Transform.Translation.Z.Value);
                bo.AddChild(crac);
            }
            // All children are attached before the box is handed to CreateObject.
            CreateObject(bo);
        }
    }
}

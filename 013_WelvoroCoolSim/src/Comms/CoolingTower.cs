/*
 * Represents a box-shaped geometry object that refreshes room bounds on repair and draws itself as
 * a box, with an orange frame added when highlighted. Repair returns early for inactive geometry,
 * then finds the room from the enclosing CoolSimDoc or, failing that, from the GeometryParent id
 * through the search manager, refreshes that room's bounds and only then calls the base repair.
 * updateEngine builds the box from the stored color, size and translation plus the display offset,
 * and draws nothing while the geometry is inactive or being edited.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Graphics.Base;
using System.Drawing;


namespace Welvoro.CoolSim.Comms
    {
    /// <summary>
    /// CoolingTower container for Grouping together coolingtowers containers
    /// </summary>
    public class CoolingTower : GeometryBrickComm
        {
        /// <summary>
        /// Read only in updateEngine; the setter itself triggers no redraw, so a change shows on
        /// the next engine update.
        /// </summary>
        private bool m_highlightCoolingTower = false;
        public bool HighlightCoolingTower
            {
            get { return m_highlightCoolingTower; }
            set { m_highlightCoolingTower = value; }
            }

        /// <summary>
        /// Constructor
        /// </summary>
        public CoolingTower()
            {
            SmallIconResource = "CoolingTower_Button_42x67.png";
            ContainerNotStoredInDB = false;
            UseDirectEditDialog = true;
            }
            
        // Override repair to exit for non own CoolingTowers!
            protected override void repair(Dictionary<string, object> data, Welvoro.Comm.Context.ICommContext context)
            {
            if (!IsGeometryActive)
                return;  //this is a comm pasted from clipboard

            //create Bounds so it can be quickly found later via Search manager.
            IContainerComm cd = GetNextCommParentByType("CoolSimDoc");
            Room room = null;
            // A CoolSimDoc ancestor takes priority; the GeometryParent lookup is tried only when
            // none is found, and a parent that is not a Room leaves room null so no bounds are
            // refreshed.
            if (cd is CoolSimDoc)
            {
                room = ((CoolSimDoc)cd).GetRoom();
            }
            else
            {
                if (string.IsNullOrEmpty(GeometryParent) == false)
                {
                    IGeometryComm igparent = Welvoro.Comm.Singletons.SearchManager.Instance.GetGuidById<IGeometryComm>(GeometryParent, context);
                    if (igparent != null && igparent is Room)
                        room = (Room)igparent;
                }
            }

            if (room != null)
                room.GetAllBounds(context);

            // Base repair runs after the bounds refresh, and is skipped entirely for inactive
            // geometry because of the early return.
            base.repair(data, context);

            }


            protected override void updateEngine(Welvoro.Graphics.Interfaces.IGraphicsEngine engine, Welvoro.Comm.Context.ICommContext context)
            {
            if (IsGeometryActive && !IsEditing)
                {
                CBTriple<double> offset = getDisplayOffset(context);

                BoxObject mainBox = new BoxObject();
                mainBox.Name = Name;
                mainBox.TextFaces = Welvoro.Graphics.Base.AlignFaces.Top | Welvoro.Graphics.Base.AlignFaces.Back | Welvoro.Graphics.Base.AlignFaces.Front;

                mainBox.Color = new Welvoro.Graphics.Base.Color(Color.R.Value,
                    Color.G.Value,
                    Color.B.Value,
                    Color.A.Value);
                mainBox.Size.Set(Size.X.Value, Size.Y.Value, Size.Z.Value);

                // Position is the stored translation shifted by the display offset, e.g.
                // translation (2, 0, 3) with offset (10, 0, -1) places the box at (12, 0, 2).
                mainBox.Translation.Set(Transform.Translation.X.Value + offset.First,
                    Transform.Translation.Y.Value + offset.Second,
                    Transform.Translation.Z.Value + offset.Third);

                if (HighlightCoolingTower)
                    {
                    // Create Hilight Object
                    FrameObject highlightBox = new FrameObject();
                    //set size to be sure it displays correctly
                    highlightBox.Size.Set(Size.X.Value, Size.Y.Value, Size.Z.Value);
                    highlightBox.Translation.Set(0.0, 0.0, 0.0);
                    highlightBox.Margin = 0.025;
                    highlightBox.Color.Set(1, .4, 0.0);
                    highlightBox.TextFaces = Welvoro.Graphics.Base.AlignFaces.Front;
                    mainBox.AddChild(highlightBox);
                    }
                CreateObject(mainBox);

                }
            }

            protected override string getBaseName()
            {
            // Fixed base name, so generated names start from CoolingTower rather than the default
            // comm name.
            return "CoolingTower";
            }

        }
    }

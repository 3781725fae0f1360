/*
 * Represents a rectangular cable cutout as a flat box geometry. The constructor sets a Normal
 * triplet, a 20 percent open area and a 0.3 ft by 0.3 ft footprint. RefreshFromLegacy copies the
 * legacy Cable Cutout fields into the object or removes it. updateEngine builds a scribed
 * BoxObject for drawing, and repair clips the cutout to its enclosing room. Both RefreshFromLegacy
 * and repair call their base versions last, after this class has set Size, Transform and Color.
 */
using System;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Utils;
using Welvoro.Graphics.Base;
using Welvoro.Graphics.Interfaces;
using Welvoro.RSFLib;
using System.Collections.Generic;
using Welvoro.Comm;
using Welvoro.CoolSim.Singletons;

namespace Welvoro.CoolSim.Comms
{
    public  class Cutout : GeometryBrickComm
    {
        #region Properties
        

        public virtual TripletComm Normal
        {
            get { return (TripletComm)this["Normal"]; }
        }

        /// <summary>
        /// Reads the child named "Percent Open Area"; RefreshFromLegacy overwrites the 20.0 set in
        /// the constructor with the legacy value.
        /// </summary>
        public DoubleComm PercentOpenArea { get { return (DoubleComm)this["Percent Open Area"]; } }

        /// <summary>
        /// Overridden to hide Add to Library functionality.
        /// </summary>
        public override bool CanAddToLibrary
        {
            get { return false; }
            // Assignments are discarded, so the property always reads false.
            set { }
        }
        #endregion

        public Cutout() : base()
        {
            this.SmallIconResource = "Cable_Cutout_Button_48x48.png";
            // The triplet and each of its X, Y and Z components get an empty Quantity, whereas
            // Size below takes values written in feet.
            TripletComm normal = new TripletComm { Name = "Normal", Quantity = "", X = { Quantity = "" }, Y = { Quantity = "" }, Z = { Quantity = "" } };
            this.Add(normal);
            this.Add("Percent Open Area", new DoubleComm(20.0));
            // Only X and Z get a default extent here; RefreshFromLegacy later forces Size.Y to 0.
            Size.X.ValueFromString("0.3 ft");
            Size.Z.ValueFromString("0.3 ft");
        }

        #region Methods

        /// <summary>
        /// Returns the base part of the name of this object.
        /// This is prepended to the guid to name this object.
        /// getBaseName()+"_"+Guid
        /// </summary>
        /// <returns></returns>
        protected override string getBaseName()
        {
            return "Cable";
        }
        /// <summary>
        /// Refreshes the values in the .NET object using the legacy data.
        /// </summary>
        /// <param name="context">
        /// A <see cref="ICommContext"/>
        /// </param>
        [LaunchableMethod("Geometry")]
        public override void RefreshFromLegacy(ICommContext context)
        {
            // With no legacy data nothing is refreshed, and the base refresh is skipped as well.
            if (Legacy == null) return;
            // Archival items skip the existence check and the renaming, but still take size,
            // position and color from the legacy data below.
            if (IsArchivalItem == false)
            {
                this.IsGeometryActive = ((BoolComm)Legacy["Cable Cutout Existence Flag"]).Value;
                this.IsGeometryVisible = ((BoolComm)Legacy["Cable Cutout Visibility Flag"]).Value;
                string CutoutName = ((StringComm)Legacy["Cable Cutout Name"]).Value;
                // An inactive or unnamed cutout is detached from its container and from any
                // geometry parent, and is recycled only in debug mode. The method then returns
                // before the base refresh.
                if(!IsGeometryActive || string.IsNullOrEmpty(CutoutName))
                {
                    RemoveFromParent();
                    if(!string.IsNullOrEmpty(GeometryParent))
                    {
                        GetGeometryParent(context).RemoveChildGeometry(GUID);
                        this.GeometryParent = "";
                    }
                    if (context.CurrentMainApplication.IsRunningInDebugMode(context))
                    {
                        context.CurrentMainApplication.GetRecycleLibrary().RecycleObject(this, context);
                    }
                    return;
                }
                // Keeps the legacy name unless a sibling already uses it, in which case the parent
                // supplies the next free name.
                this.Name = String.IsNullOrEmpty(CutoutName) ? Parent.GetNextAvailableName(getCommonName()) : (Parent.Contains(CutoutName) ? Parent.GetNextAvailableName(CutoutName) : CutoutName);
            }
                PercentOpenArea.Value = ((DoubleComm)Legacy["Cable Cutout Percent Open Area"]).Value;
                Size.X.Value = ((DoubleComm)Legacy["Cable Cutout Length"]).Value;
                // The cutout is flat: it has zero height and sits at Y = 0.
                Size.Y.Value = 0;
                Size.Z.Value = ((DoubleComm)Legacy["Cable Cutout Width"]).Value;

                // Legacy stores the start corner, while the translation is the box center, so half
                // the extent is added. For example, start X 2.0 and length 0.6 give X 2.3; Z works
                // the same way with the width.
                Transform.Translation.X.Value = ((DoubleComm)Legacy["Cable Cutout Start X"]).Value + 0.5*Size.X.Value;
                Transform.Translation.Y.Value = 0;
                Transform.Translation.Z.Value = ((DoubleComm)Legacy["Cable Cutout Start Z"]).Value+0.5*Size.Z.Value;
                
                // The legacy color is copied channel by channel, including alpha.
                Color.R.Value = ((ColorComm)Legacy["Cable Cutout Color"]).R.Value;
                Color.G.Value = ((ColorComm)Legacy["Cable Cutout Color"]).G.Value;
                Color.B.Value = ((ColorComm)Legacy["Cable Cutout Color"]).B.Value;
                Color.A.Value = ((ColorComm)Legacy["Cable Cutout Color"]).A.Value;
            
            // The base refresh runs after size, translation and color are set.
            base.RefreshFromLegacy(context);
        }
        protected override void updateEngine(IGraphicsEngine engine, ICommContext context)
        {
            // An inactive cutout creates no engine object.
            if(IsGeometryActive)
            {
                BoxObject brickObj = new BoxObject();
                brickObj.Name = Name;
                brickObj.Color.Set(Color.R.Value, Color.G.Value, Color.B.Value, Color.A.Value);
                // The outline color comes from the shared CoolSimColors table, not from the
                // cutout's own Color.
                ColorComm scribeColor = CoolSimColors.Instance["Cable Cutout Outline"];
                brickObj.ScribeColor.Set(scribeColor.R.Value, scribeColor.G.Value, scribeColor.B.Value, scribeColor.A.Value);
                brickObj.Scribe = true;
                CBTriple<double> dispTrans = getDisplayOffset(context);
                brickObj.Size.Set(Size.X.Value, Size.Y.Value, Size.Z.Value);
                // X and Z get the first and third components of the display offset, while Y is
                // raised by twice TileOffset above the stored translation.
                brickObj.Translation.Set(Transform.Translation.X.Value + dispTrans.First, Transform.Translation.Y.Value + 2*CoolSimConstants.Instance.TileOffset.Value, Transform.Translation.Z.Value + dispTrans.Third);
                brickObj.Rotation.Set(Transform.Axis.X.Value, Transform.Axis.Y.Value, Transform.Axis.Z.Value, Transform.Angle.Value);
                brickObj.Scale.Set(Transform.Scale.X.Value, Transform.Scale.Y.Value, Transform.Scale.Z.Value);
                // Text is placed on the four side faces only, not on the top or bottom.
                brickObj.TextFaces = AlignFaces.Front | AlignFaces.Back | AlignFaces.Left | AlignFaces.Right;
                
                CreateObject(brickObj);
            }
        }
        protected override void repair(Dictionary<string, object> data, ICommContext context)
        {
            // Inactive cutouts and those whose geometry parent is a Rack return here, so they skip
            // both clipping and base.repair.
            if (!IsGeometryActive || GetGeometryParent(context) is Rack) return;


            // The room is taken from the nearest CoolSimDoc ancestor when there is one; otherwise
            // the GeometryParent GUID is looked up.
            IContainerComm docPar = this.GetNextCommParentByType("CoolSimDoc");
            Room room = null;
            if(docPar is CoolSimDoc)
            {
                room = ((CoolSimDoc)docPar).GetRoom();
            }
            else
            {
                if(!string.IsNullOrEmpty(GeometryParent))
                {
                    IGeometryComm parComm = SearchManager.Instance.GetGuidById<IGeometryComm>(GeometryParent, context);
                    if(parComm != null && parComm is Room)
                    {
                         room = (Room)parComm;
                    }
                }
            }
            if(room!= null)
            {
                CBTuple<DoubleTriple> boundsToClip = room.GetRoomBounds(context);
                // Clips the cutout to the room bounds on any side, then puts it back at Y = 0.
                clipObject(boundsToClip, ClipType.ClipAnySide, context);
                Transform.Translation.Y.Value = 0;
            }
            // Runs even when no room was found and no clipping took place.
            base.repair(data, context);
        }

        


        #endregion
    }
}

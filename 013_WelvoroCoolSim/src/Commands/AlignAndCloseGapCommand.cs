/*
 * Aligns selected geometry, or closes the gaps between it, relative to one reference object. The
 * state properties Operation, AlignAlong and AlongAxis choose what run does. run takes the
 * reference from DataPath or, when that is empty, from the first of at least two graphics
 * selections, and passes it to a PositioningManager. CanArrange is a static check a caller can
 * make first. AlignChoices and CloseGapChoices pair display labels with the enum values the
 * properties accept.
 */
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Commands;
using System;
using System.ComponentModel;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Extensions;
using Welvoro.Graphics.Base;
using Welvoro.Comm.Containers;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Extensions;
using Welvoro.Comm.Base;
using System.Linq;
using Welvoro.Graphics.Interfaces;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Singletons;

namespace Welvoro.CoolSim.Commands
{
    public class AlignAndCloseGapCommand : Welvoro.Comm.Commands.ModelCommand
    {
        #region Fields
        /// <summary>
        /// The positioning operations the command can perform.
        /// </summary>
        public enum OperationType { Align, CloseGaps, None };
        #endregion
        #region Overrides

        //*********************************************************************

        /// <summary>
        /// The constructor for the command sets the CommandKey and 4 properties
        /// that are the parameters that form the command argument data. The
        /// 4 argument names and their sequence are defined by the MDArgPropertyNames
        /// string.
        /// </summary>
        public AlignAndCloseGapCommand()
        {
            CommandKey = "AlignAndCloseGapCommand";
            m_dataArgPropertyNames = "ForObjectType,AlignAlong,SelectionGroup,DataPath";
            // AlignAlong starts at Front; AlongAxis is not set here, so it holds the enum's
            // default until assigned.
            m_alignAlong = AlignFaces.Front;
        }

        //*********************************************************************

        /// <summary>
        /// Determines whether at least two objects are selected and none of
        /// them is a supplemental cooler.
        /// </summary>
        /// <param name="context"></param>
        /// 
        public static bool CanArrange(Welvoro.Comm.Context.ICommContext context)
        {
            // With no root document or no "Graphics" selection, the null-conditional yields null
            // and the check returns false instead of throwing.
            var selection = context.CurrentRootDocument?.GetSelection("Graphics", true, context);
            if (selection == null)
                return false;
            var sel = selection.GetCommChildren<ISelectionComm>(false);
            if (sel.Count < 2) return false;

            foreach (ISelectionComm s in sel)
            {
                // Each selection entry is resolved from its DataPath. A single SupplementalCooler
                // anywhere fails the whole check: for three racks plus one cooler, the result is
                // false.
                var comm = Welvoro.Comm.Singletons.SearchManager.Instance.GetGuidById(s.DataPath, context);
                if (comm is SupplementalCooler) return false;
            }
            return true;
        }


        /// <summary>
        /// Because this starts at None, a command run without Operation set performs only the
        /// lookup and returns.
        /// </summary>
        OperationType m_operation = OperationType.None;
        protected override void run(Welvoro.Comm.Base.ICommBase sender, Welvoro.Comm.Commands.CommandEventArgs args)
        {
            // The document comes from the session's current context rather than args.Context. A
            // root document that is not an IGeometryDocument makes this cast throw
            // InvalidCastException.
            var doc = (IGeometryDocument)args.Context.CurrentApplication.Session.CurrentContext.CurrentRootDocument;
            var dataPath = this.DataPath;
            // get a datapaths if defined in the command
            Welvoro.Comm.Base.ICommBase targetObj;
            if (string.IsNullOrEmpty(dataPath))
            {
                // With no DataPath, fewer than two selected items ends the command. Otherwise the
                // first selected item becomes the reference the others are positioned against.
                var temp = ((IContainerComm)doc.GetSelection("Graphics", true, args.Context))?.GetCommChildren<ISelectionComm>(false);
                if (temp == null || temp.Count < 2) return;
                dataPath = temp[0].DataPath;
            }
            // A DataPath given in the command is used as is, with no check on how many items are
            // selected.
            targetObj =  doc.FindObject<ICommBase>(dataPath, args.Context);
            var pos = new PositioningManager();
            if (m_operation == OperationType.Align)
            {
                //
                // Base selected objects on first object selected
                //
                pos.AlignSelectedObjects((IGeometryComm)targetObj, m_alignAlong, args.Context);
            }
            else if (m_operation == OperationType.CloseGaps)
            {
                // Gap closing reads m_closeGapsAlong, the field behind AlongAxis, while alignment
                // reads m_alignAlong.
                pos.CloseGapsBetweenSelectedObjects((IGeometryComm)targetObj, m_closeGapsAlong, args.Context);
            }
        }
        //*********************************************************************
        #endregion

        public static readonly (string label, AlignFaces value)[] AlignChoices =
          {
            ("Left Sides",  AlignFaces.Left),
            ("Right Sides", AlignFaces.Right),
            ("Front Sides", AlignFaces.Front),
            ("Back Sides",  AlignFaces.Back),
            ("Bottoms",     AlignFaces.Bottom),
            ("Tops",        AlignFaces.Top)
          };
        #region Properties
        /// <summary>
        /// Face that the selected objects align along when Operation is Align.
        /// </summary>
        [System.ComponentModel.Category("AlignSelected")]
        [System.ComponentModel.Description("")]
        [Welvoro.Comm.Base.StatePropertyAttribute(Welvoro.Comm.Base.FieldTypes.String50)]
        public virtual AlignFaces AlignAlong { get { return m_alignAlong; } set { m_alignAlong = value; } }
        private AlignFaces m_alignAlong;

        /// <summary>
        /// The labels map to axes: choosing "Front and Back" sets AlongAxis to Z, "Above and Below"
        /// sets Y, and "Left and Right" sets X.
        /// </summary>
        public static readonly (string label, AxisDirection value)[] CloseGapChoices =
            {
                ("Left and Right",  AxisDirection.X),
                ("Front and Back",  AxisDirection.Z),
                ("Above and Below", AxisDirection.Y)
            };
        /// <summary>
        /// Axis along which gaps are closed when Operation is CloseGaps.
        /// </summary>
        [System.ComponentModel.Category("CloseGapsOnSelectedObjects")]
        [System.ComponentModel.Description("Direction of gap closing.")]
        [Welvoro.Comm.Base.StatePropertyAttribute(Welvoro.Comm.Base.FieldTypes.String50)]
        public virtual AxisDirection AlongAxis { get { return m_closeGapsAlong; } set { m_closeGapsAlong = value; } }
        private AxisDirection m_closeGapsAlong;

        /// <summary>
        /// Chooses the branch run takes; None leaves every object where it is.
        /// </summary>
        [System.ComponentModel.Category("OperationType")]
        [System.ComponentModel.Description("Positioning method")]
        [Welvoro.Comm.Base.StatePropertyAttribute(Welvoro.Comm.Base.FieldTypes.String50)]
        public OperationType Operation { get { return m_operation; } set { m_operation = value; } }
        #endregion 
    }

}

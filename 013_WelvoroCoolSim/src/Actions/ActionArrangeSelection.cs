/*
 * Lets the user set an arrange operation, an alignment face and a gap-closing axis, then carries
 * them out. The three values are integer-typed state properties that are set on the action before
 * it runs. They are read only when doAction builds an AlignAndCloseGapCommand from them. That
 * command is run with the action's own caller and arguments, so all alignment and gap-closing work
 * happens inside it.
 */
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing;

using Welvoro.Comm;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Base;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Gui.Singletons;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Utils;
using Welvoro.Comm.Gui.ViewSpecs;

using Welvoro.Graphics.Interfaces;
using Welvoro.Graphics;
using Welvoro.Graphics.Base;

using Welvoro.RSFLib;

using Welvoro.CoolSim.Commands;
using Welvoro.Comm.Gui;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Graphics.Extensions;
using Welvoro.Comm.Graphics.ViewSpecs;


namespace Welvoro.CoolSim.Actions
{
    public class ActionArrangeSelection : ActionGuiCommand
    {
        //fields
        protected Welvoro.CoolSim.Commands.AlignAndCloseGapCommand.OperationType m_operation = AlignAndCloseGapCommand.OperationType.None;
        /// <summary>
        /// Face used when the operation aligns. It holds the enum's default value until the
        /// AlignAlong property sets it.
        /// </summary>
        protected Welvoro.Graphics.Base.AlignFaces m_alignAlong;
        /// <summary>
        /// Axis used when the operation closes gaps. It also keeps its enum default until AlongAxis
        /// is set.
        /// </summary>
        protected Welvoro.Comm.Graphics.Interfaces.AxisDirection m_alongAxis;

        //ctor
        public ActionArrangeSelection()
            : base()
        {
            // Key that identifies this action's command.
            m_commandKey = "ArrangeSelection";
        }

        //perform
        protected override void run(ICommBase caller, CommandEventArgs args)
        {
            //perform
            doAction(string.Empty, string.Empty, caller, args);
        }

        /// <summary>
        /// A new command is built on every call, so property changes made between runs take effect
        /// and no command state carries over. The objectId and viewSpecId arguments are not used.
        /// </summary>
        protected override void doAction(string objectId, string viewSpecId, ICommBase caller, CommandEventArgs args)
        {
            //create and perform a new command again
            AlignAndCloseGapCommand aacGap = new AlignAndCloseGapCommand() { 
                Operation = m_operation,
                AlignAlong = m_alignAlong,
                AlongAxis = m_alongAxis
            };    
            // Passes the original caller and arguments through, so the command works in the same
            // context the action was invoked with.
            aacGap.Run(caller, args);
        }

        #region properties we have changeable

        /// <summary> Which operation ,align or which gap </summary>
        [StateProperty(FieldTypes.Integer)]   
        [Category("ArrangeSelection")]
        [Description("Align or Close Gaps.")]
        public virtual Welvoro.CoolSim.Commands.AlignAndCloseGapCommand.OperationType Operation
        {
            get { return m_operation; }
            set { 
                m_operation = value;
            }
        }


        /// <summary>
        /// The face to align along(-ve XAxis etc)
        /// </summary>
        [StateProperty(FieldTypes.Integer)]
        [Category("ArrangeSelection")]
        [Description("The side to line up, for Align.")]
        public virtual Welvoro.Graphics.Base.AlignFaces AlignAlong {
            get { return m_alignAlong; }
            set { m_alignAlong = value; }
        }   

        /// <summary> Axis along which to close gaps</summary>
        [StateProperty(FieldTypes.Integer)]
        [Category("ArrangeSelection")]
        [Description("The axis to close gaps along, for Close Gaps.")]
        public virtual Welvoro.Comm.Graphics.Interfaces.AxisDirection AlongAxis
        {
            get { return m_alongAxis; }
            set { m_alongAxis = value; }
        }  

        #endregion

    }
}

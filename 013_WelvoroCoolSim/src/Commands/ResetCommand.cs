/*
 * Publishes reset progress through the Status property, raising the command's event after each
 * change. Listeners see ResetStart first and ResetComplete last for every application.
 * BackingUpData is set between them only when the current application is a CoolSimApplication.
 */
using System;

using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Singletons;
using Welvoro.CoolSim.Comms;
using Welvoro.Comm.Graphics.Interfaces;
using static Welvoro.Comm.Utils.ArrayUtilities;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Gui.ViewSpecs;
using System.ComponentModel;
using System.Windows;


namespace Welvoro.CoolSim.Commands
{
    public class ResetCommand : ModelCommand
    {
        #region Constructors

        public ResetCommand()
        {
            CommandKey = "Reset";
            // Status and Section are the command's data arguments, and both are state properties.
            m_dataArgPropertyNames = "Status,Section";
        }
        #endregion

        #region Fields
        private ResetStatus m_status;
        private string m_section;
        #endregion


        #region Properties


        /// <summary>
        /// Status is stored with the String50 field type.
        /// </summary>
        [StateProperty(FieldTypes.String50)]
        [Category("ResetCommand")]
        [Description("")]
        public ResetStatus Status
        {
            get { return m_status; }
            set { m_status = value; }
        }
        
        [StateProperty(FieldTypes.Text)]
        [Category("OpenCommand")]
        [Description("")]
        public virtual string Section
        {
            get { return m_section; }
            set { m_section = value; }
        }
        #endregion


        #region ICommBase Members

        /// <summary>
        /// RaiseEvent follows every change of Status, so each state is published in order rather
        /// than only the last one.
        /// </summary>
        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            ICommContext ctx = args.Context;
            IApplicationComm cmnApp = ctx.CurrentApplication;
            Status = ResetStatus.ResetStart;
            RaiseEvent(this, ctx);
            if (cmnApp is CoolSimApplication)
            {
                DocumentComm oldDoc = (DocumentComm)((CommBase)(CoolSimApplication)cmnApp).CurrentContext.CurrentRootDocument;
                Status = ResetStatus.BackingUpData;
                RaiseEvent(this, ctx);
                RaiseEvent(this, ctx);
            }
            // This step runs whatever the application type, so a reset always ends in
            // ResetComplete.
            Status = ResetStatus.ResetComplete;
            RaiseEvent(this, ctx);
        }

        #endregion
    }
}

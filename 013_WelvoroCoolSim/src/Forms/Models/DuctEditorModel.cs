/*
 * Connects the duct editor view to a DuctSystemManager created with HasDuctTree off. Load clears
 * the graphics selection, builds the manager, stores its ViewData and raises "UpdateAndShow" with
 * it. HandleCommandEvent maps ten command names onto manager calls with the command's Data. These
 * cover position, size, sub-duct length direction, renaming, lock and connection state, extension
 * to the next object, units, and applying or restoring the system. Editing commands resend the
 * stored ViewData as "ReloadData", while apply and restore do not. The manager is created only in
 * Load, so Load must run before commands or RefreshData.
 */
using System;
using System.Collections.Generic;

using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.CoolSim.Extensions;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.Graphics;
using Welvoro.Graphics.Interfaces;

namespace Welvoro.CoolSim.Forms.Models
{
    /// <summary>
    /// Class that holds the Duct view Model.
    /// </summary>
    public class DuctEditorModel : ModelBase
    {
        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="context"></param>
        public DuctEditorModel(ICommContext context)
            : base(context)
        {

        }
        /// <summary>
        /// Handle form Command Event.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="args"></param>
        public override void HandleCommandEvent(IView sender, Comm.Commands.CommandEventArgs args)
        {
            // Any exception thrown by a command is caught and added to the application's
            // "Messages" library rather than thrown to the view.
            try
            {
                // Clears the selection before the switch, so this happens even for a command name
                // that is not handled.
                this.CoolSimDocument.GraphicsEngine.DeselectAll();
                // Only the ten names below reach the manager. Others fall through with no reload
                // event.
                switch (args.CommandName)
                {
                    case "UpdatePosition":
                        {
                            m_ductManager.UpdateObjectPosition(args.Data);
                            fireReloadDataEvent();
                            break;
                        }
                    case "UpdateSize":
                        {
                            m_ductManager.UpdateObjectSize(args.Data);
                            fireReloadDataEvent();
                            break;
                        }
                    case "UpdateSubDuctLengthDirection":
                        {
                            m_ductManager.UpdateSubDuctLengthDirection(args.Data);
                            fireReloadDataEvent();
                            break;
                        }
                    case "RenameObject":
                        {
                            m_ductManager.RenameObject(args.Data);
                            fireReloadDataEvent();
                            break;
                        }
                    case "UpdateLockState":
                        {
                            m_ductManager.UpdateSubDuctLockState(args.Data);
                            fireReloadDataEvent();
                            break;
                        }
                    // Followed by a reload like the other edits, so the view picks up whatever the
                    // manager changed.
                    case "ExtendToNextObject":
                        {
                            m_ductManager.ExtendToNextObject(args.Data);
                            fireReloadDataEvent();
                            break;
                        }
                    case "UpdateConnectedState":
                        {
                            m_ductManager.UpdateSubDuctConnectedState(args.Data);
                            fireReloadDataEvent();
                            break;
                        }
                    case "UpdateUnit":
                        {
                            m_ductManager.UpdateUnits(args.Data);
                            fireReloadDataEvent();
                            break;
                        }
                    // ApplyModifications and RestoreDuctSystem do not raise ReloadData afterwards.
                    case "ApplyModifications":
                        {
                            m_ductManager.ApplyModifications(args.Data);
                            break;
                        }
                    case "RestoreDuctSystem":
                        {
                            m_ductManager.RestoreSystem(args.Data);
                            break;
                        }
                }
            }
            catch (Exception ex)
            {
                ((MessageLibrary)((ContainerComm)this.CoolSimApplication)["Messages"]).AddException(ex, this.Context);
            }
        }

        /// <summary>
        /// Load form data.
        /// </summary>
        public override void Load()
        {
            this.CoolSimDocument.GraphicsEngine.DeselectAll();
            // Each Load rebuilds the manager and ViewData through populateData.
            populateData();
        }

        /// <summary>
        /// Re-populate the view
        /// </summary>
        public void RefreshData()
        {
            // Depends on m_ductManager, which stays null until Load has run.
            m_ductManager.RefreshData();
            fireReloadDataEvent();
        }

        private void populateData()
        {
            try
            {
                // The manager is recreated from the model's context on every load, replacing the
                // previous one.
                m_ductManager = new DuctSystemManager(this.Context);
                // HasDuctTree is set off before the view data is read.
                m_ductManager.HasDuctTree = false;
                m_viewData = m_ductManager.GetViewData();

                Dictionary<string, object> dt = new Dictionary<string, object>();
                dt.Add("ViewData", m_viewData);
                // "UpdateAndShow" is used only here. Later updates send "ReloadData" with the same
                // "ViewData" entry.
                CommandEventArgs a = this.CreateCommandEventArgs("UpdateAndShow", dt);

                this.FireModelPropertyChanged(this, a);

            }
            catch (Exception ex)
            {
                // Keeps only the message of the caught exception, after a fixed prefix.
                throw new Exception("Error initiating Duct System Manager\n" + ex.Message);
            }
        }
        /// <summary>
        /// Sends the ViewData reference taken at load, without calling GetViewData again.
        /// </summary>
        private void fireReloadDataEvent()
        {
            Dictionary<string, object> dt = new Dictionary<string, object>();
            dt.Add("ViewData", m_viewData);
            CommandEventArgs a = this.CreateCommandEventArgs("ReloadData", dt);
            this.FireModelPropertyChanged(this, a);
        }

        // variables
        private DuctSystemManager.ViewData m_viewData;
        /// <summary>
        /// Assigned only by populateData, so it is null until Load runs.
        /// </summary>
        private DuctSystemManager m_ductManager;

    }
}

/*
 * Drives the rotation dialog for the selected baffle. Load takes "SelectedBaffle" from the context
 * and works out its rotation edge. If an edge is found, it stores the starting angle in m_oldAngle
 * and fires "UpdateAndShowDialog" with the plane and angle. HandleCommandEvent then routes the
 * view's commands: "UpdateRotationAngle" tries a new angle and sends the angle actually reached
 * back through "ReloadData", while apply, restore and reset keep the current angle, return to
 * m_oldAngle, or set it to zero. Every handler uses m_baffle, so Load has to run first.
 */
using System;
using System.Collections.Generic;

using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Properties;

using Welvoro.Comm.Gui;

using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Graphics.Geometry;


using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.CoolSim.Comms;



namespace Welvoro.CoolSim.Forms.Models
{
    internal class BaffleRotationModel : ModelBase
    {
        /// <summary>
        /// The baffle being edited; assigned by Load.
        /// </summary>
        Baffle      m_baffle;
        /// <summary>
        /// The angle captured by Load, which restoreData rotates back to.
        /// </summary>
        int         m_oldAngle;
        
        public BaffleRotationModel(ICommContext context ) : base(context)
        {
            
        }

        public override void HandleCommandEvent(IView sender, CommandEventArgs args)
        {
            // Exceptions from any handler, including the wrapped ones thrown by restoreData and
            // applyData, are caught here and handed to the application's "Messages" library rather
            // than propagated.
            try
            {
                switch (args.CommandName)
                {
                    case "ApplyData":
                        applyData();
                        break;

                    case "RestoreData":
                        restoreData();
                        break;

                    case "UpdateRotationAngle":

                        updateRotationAngle(args.Data);

                        break;
                    case "ResetData":

                        resetData();
                        break;

                    default:
                        break;
                }
            }
            catch (Exception ex)
            {
                MessageLibrary  messageManager =(MessageLibrary)CoolSimApplication["Messages"];
                messageManager.AddException(ex, Context);
               
            }


        }

        private void updateRotationAngle(Dictionary<string, object> data)
        {
            // The angle has to arrive as a boxed int; a double or long fails the type test and the
            // resulting exception is reported by the catch in HandleCommandEvent.
            if (!data.ContainsKey("RotationAngle") || !(data["RotationAngle"] is int))
            {
                throw new Exception("Invalid Input Data");
            }
            int currentAngle = (int)m_baffle.Transform.Angle.Value;
            int newAngle = (int)data["RotationAngle"];

            // The location is switched to Custom before the attempt, so it stays Custom even when
            // the new angle is rejected.
            m_baffle.Location = BaffleLocation.Custom;
            // When UpdateRotation reports failure, the previous angle is applied again; for
            // example, going from 0 to a rejected 45 re-applies 0.
            if (!m_baffle.UpdateRotation(newAngle, Context))
            {
                m_baffle.UpdateRotation(currentAngle, Context);
            }
            m_baffle.RefreshObject(Context);

            // The angle is re-read after the refresh so the dialog shows the angle the baffle
            // actually holds, not the one requested.
            currentAngle = (int)m_baffle.Transform.Angle.Value;
            string bafflePlane = m_baffle.Plane.ToString();
            // generate cmargs event
            CommandEventArgs cmargs = CreateCommandEventArgs("ReloadData", new Dictionary<string, object>(){
	                                                            {"BafflePlane", bafflePlane},
                                                                {"RotationAngle", currentAngle},
                                                                });

            FireModelPropertyChanged(this, cmargs);
           
        }

        private void restoreData()
        {
            try
            {
                m_baffle.UpdateRotation(m_oldAngle, Context);
                // A restored angle of zero clears the rotation edge, so the next Load recomputes
                // it.
                if (m_baffle.Transform.Angle.Value == 0)
                {
                    m_baffle.RotationEdge = BaffleEdge.Unknown_Edge;
                }
                m_baffle.Invalidate();
                m_baffle.RefreshObject(Context);
            }
            catch (Exception ex)
            {
                // Only the inner message is carried into the new exception.
                throw new Exception("Error occured during restoring Data.\n" + ex.Message);
            }
        }
        
        private void resetData()
        {
            // Sets the angle to zero without clearing RotationEdge, unlike restoreData and
            // applyData.
            m_baffle.UpdateRotation(0, Context);
            m_baffle.Invalidate();
            m_baffle.RefreshObject(Context);
        }

        public override void Load()
        {
            object? data = Context.GetDataItem("SelectedBaffle");
            // Throws when no baffle has been loaded yet and the context item is not a Baffle.
            if (m_baffle == null && data is not Baffle)
            {
                throw new Exception("Invalid Input Data");
            }
            m_baffle = data as Baffle;
            // The edge is recomputed when it is unknown or when the baffle is unrotated.
            if (m_baffle.RotationEdge == BaffleEdge.Unknown_Edge || m_baffle.Transform.Angle.Value == 0)
            {
                m_baffle.ComputeSelectedEdge();
            }
            // If the edge is still unknown, nothing is highlighted, m_oldAngle keeps its previous
            // value and no dialog event is fired.
            if (m_baffle.RotationEdge != BaffleEdge.Unknown_Edge)
            {
                m_oldAngle = (int)m_baffle.Transform.Angle.Value;
                m_baffle.HighlightRotationEdge = true;
                m_baffle.Invalidate();
                m_baffle.RefreshObject(Context);

                string bafflePlane = m_baffle.Plane.ToString();
                int lastAngle = (int)m_baffle.Transform.Angle.Value;

                CommandEventArgs args = CreateCommandEventArgs("UpdateAndShowDialog", new Dictionary<string, object>(){
                                                            {"BafflePlane", bafflePlane},
                                                            {"RotationAngle", lastAngle},
                                                        });
                FireModelPropertyChanged(this, args);

            }

        }

        /// <summary>
        /// Keeps whatever angle the baffle already has; it only clears the edge when the angle is
        /// zero and then refreshes.
        /// </summary>
        private void applyData()
        {
            try
            {
               m_baffle.Invalidate();
               
               if(m_baffle.Transform.Angle.Value == 0)
                {
                    m_baffle.RotationEdge = BaffleEdge.Unknown_Edge;
                }
                m_baffle.RefreshObject(Context);
            }
            catch (Exception ex)
            {
                throw new Exception("Invalid Input Data.\n" + ex.Message);
            }
        }

    }
}

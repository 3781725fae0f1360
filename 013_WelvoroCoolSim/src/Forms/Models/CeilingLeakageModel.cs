/*
 * Model for the ceiling leakage dialog. Its constructor ends the long-operation wait state through
 * a private StandardFormViewSpec subclass that calls fireEndLongOperationEvent. Load requires a
 * Room in the context item "Room" and fires "UpdateAndShowDialog" with an empty data dictionary.
 * Commands coming from the view are ignored.
 */
using System;
using System.Collections.Generic;

using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Properties;

using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.ViewSpecs;

using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Graphics.Geometry;


using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.CoolSim.Comms;


namespace Welvoro.CoolSim.Forms.Models
{
    public class CeilingLeakageModel : ModelBase
    {
        Room m_room;

		/// <summary>
		/// Subclassing gives access to fireEndLongOperationEvent, which is inherited from
		/// StandardFormViewSpec.
		/// </summary>
		private class UseWaitingCursor : StandardFormViewSpec
		{
			public void StopWaiting(ICommContext context)
			{
				fireEndLongOperationEvent(context);
			}
		}


		public CeilingLeakageModel(ICommContext context) : base(context)
        {
			UseWaitingCursor u = new UseWaitingCursor();
            u.StopWaiting(context);
		}

        public override void HandleCommandEvent(IView sender, CommandEventArgs args)
        {
        }

        public override void Load()
        {
            object? data = Context.GetDataItem("Room");
            // Throws only when no room has been loaded yet and the context item is not a Room.
            if (m_room == null && data is not Room)
            {
                throw new Exception("Invalid Input Data");
            }
            m_room = data as Room;
            
   

            Dictionary<string, object> dataDict = new Dictionary<string, object>();
     		CommandEventArgs cmargs = CreateCommandEventArgs("UpdateAndShowDialog", dataDict);

			FireModelPropertyChanged(this, cmargs);

        }
    }
}

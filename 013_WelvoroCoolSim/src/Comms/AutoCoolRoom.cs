using System;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.CoolSim.DataComms;

namespace Welvoro.CoolSim.Comms
{
    /// <summary>
    /// Room class to hold Room information for AutoCoolComm class
    /// </summary>
    public class AutoCoolRoom : AutoCoolComponent
    {
        #region Properties

        public double SupplyHeight
        {
            get;
            set;
        }

        public double ReturnHeight
        {
            get;
            set;
        }        
        #endregion

        /// <summary>
        /// A lazily created shared room. It is not thread-safe, so two threads calling Instance()
        /// at once could each create a room.
        /// </summary>
        private static AutoCoolRoom m_Room = null;

        /// <summary>
        /// Retrieves the singleton instance of the Room class.
        /// Creates a new instance if one does not already exist.
        /// </summary>
        /// <returns>Instance</returns>
        public static AutoCoolRoom Instance()
        {
            if (m_Room == null)
            {
                m_Room = new AutoCoolRoom();
            }

            return m_Room;
        }

        #region Constructor
        /// <summary>
        /// The constructor is private, so the only way to get a room is through Instance().
        /// </summary>
        private AutoCoolRoom()
            : base("Room")
        {
            this.Type = "Room";
            SupplyHeight = 0;
            ReturnHeight = 0;
            // The default room box runs from Y 0 to 12. The supply and return heights start at 0.
            BoundsMax.Y = 12;            
        }

        #endregion
    }
}

using Welvoro.Comm.AtomLists;

namespace Welvoro.CoolSim.Comms
    {
    /// <summary>
    /// Static class for CoolSimComms of CanvasLineManager.
    /// </summary>
    public static class CanvasLineManager
        {
        /// <summary>
        /// The first point of the CBLine as a TripletComm.
        /// </summary>
        public static TripletComm m_firstPoint;

        /// <summary>
        /// The second point of the CBLine as a TripletComm.
        /// </summary>
        public static TripletComm m_secondPoint;


        /// <summary>
        /// Get the first point of the CBLine as a TripletComm.
        /// </summary>
        public static TripletComm FirstPoint
            {
            // Returns null until m_firstPoint has been assigned; the public field can be written
            // directly.
            get
                {
                return m_firstPoint;
                }
            }

        /// <summary>
        /// Get the second point of the CBLine as a TripletComm.
        /// </summary>
        public static TripletComm SecondPoint
            {
            // Returns null until m_secondPoint has been assigned.
            get
                {
                return m_secondPoint;
                }
            }

        /// <summary>
        /// Creat a new line.
        /// </summary>
        public static void CreateLine(TripletComm location)
            {
            // The location argument is not read here, and the stored points are left unchanged.
            CSLine csline= new CSLine();
            }
        }
    }

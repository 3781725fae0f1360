/*
 * Keeps one shared list of VelocityIO entries behind a lazily created single instance. It offers
 * index and count access, appending without checks, and a name-based presence test.
 */
using System.Collections.Generic;


namespace Welvoro.CoolSim.Comms
{
    public class VelContainer
    {
        private static VelContainer instance = null;
        public List<VelocityIO> velocityIOList;
        public static VelContainer GetInstance()
        {
            // The first call builds the instance and later calls return it, so all callers share
            // one list.
            if (instance == null)
            {
                if (instance == null)
                {
                    instance = new VelContainer();
                }
            }
            return instance;
        }

        private VelContainer()
        {
            velocityIOList = new List<VelocityIO>();
        }

        public VelocityIO this[int index]
        {
            get
            { return velocityIOList[index]; }
        }

        public int Count
        {
            get { return velocityIOList.Count; }
        }

        public void AddVelocityIO(VelocityIO velocityIO)
        {
            this.velocityIOList.Add(velocityIO);
        }

        public bool NotContain(VelocityIO velocityIO)
        {
            // Compares names only, and an empty list returns true.
            foreach (var t in velocityIOList)
            {
                if (velocityIO.Name == t.Name)
                {
                    return false;
                }
            }
            return true;
        }
    }


}

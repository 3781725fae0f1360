/*
 * Holds one shared, lazily created list of PDU objects, reached through GetInstance and read by
 * index, with Count and a name-based membership check.
 */
using System.Collections.Generic;
using Welvoro.Comm.Base;



namespace Welvoro.CoolSim.Comms
{
    public class HDUSortContainer
    {
        private static HDUSortContainer instance;

        public List<PDU> PDUList;

        public PDU this[int index]
        {
            get { return PDUList[index]; }
        }

        /// <summary>
        /// The first call creates the single instance, and every later call returns that same
        /// object, so all callers share one list.
        /// </summary>
        public static HDUSortContainer GetInstance()
        {
            if (instance == null)
                if (instance == null)
                {
                    instance = new HDUSortContainer();
                }

            return instance;
        }

        private HDUSortContainer()
        {
            PDUList = new List<PDU>();
        }

        /// <summary>
        /// Adds the PDU without checking for duplicates, so callers who need unique names should
        /// call NotContain first.
        /// </summary>
        public void AddPDU(PDU pdu)
        {
            PDUList.Add(pdu);
        }

        public int Count
        {
            get { return PDUList.Count; }
        }

        /// <summary>
        /// Matches only on Name, returning false as soon as any stored PDU has the same name, and
        /// true for an empty list.
        /// </summary>
        public bool NotContain(PDU pdu)
        {
            foreach (var thisPDU in PDUList)
            {
                if (pdu.Name == thisPDU.Name)
                {
                    return false;
                }
            }

            return true;
        }
    }
}

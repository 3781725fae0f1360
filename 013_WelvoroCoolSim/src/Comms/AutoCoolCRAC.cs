/*
 * CRAC component record for the auto-cool model. It adds a cooling capacity and a flow type to the
 * name, type and bounding box it gets from AutoCoolComponent.
 */
using System;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.CoolSim.DataComms;
using System.Windows.Forms;
using Welvoro.Comm.AtomLists;

namespace Welvoro.CoolSim.Comms
{
/// <summary>
    /// Class to hold CRAC information for AutoCoolComm class.
    /// </summary>
    public class AutoCoolCRAC : AutoCoolComponent
    {
        #region Properties
        public double CracCoolingCapacity
        {
            get;
            set;
        }

        public FlowType CracFlow
        {
            get;
            set;
        }
        #endregion

        #region Constructor
        public AutoCoolCRAC()
            : base("CRAC")
        {
            // The base constructor has already set Name to CRAC and Type to Component, so this
            // overwrites only Type. Capacity defaults to 1 and flow to front flow until a caller
            // sets them.
            this.Type = "Crac";
            this.CracCoolingCapacity = 1;            
            this.CracFlow = FlowType.FrontFlow ;
        }
        #endregion
    }
}

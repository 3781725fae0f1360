/*
 * Power distribution unit entry for the auto-cool model, named and typed PDU. It carries a heat
 * load that defaults to 1, on top of the unit-box bounds from AutoCoolComponent.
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
    public class AutoCoolPDU : AutoCoolComponent
    {
        #region Properties
        /// <summary>
        /// Property to create access to the HeatLoad
        /// </summary>
        public double HeatLoad
        {
            get;
            set;
        }
        #endregion

        #region Constructor

        public AutoCoolPDU() : base("PDU")
        {
            this.Type = "PDU";
            HeatLoad = 1;
        }
        #endregion
    }
}

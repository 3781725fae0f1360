/*
 * A brick-shaped duct that owns a DiffuserContainer child under "Diffusers" and reaches a legacy
 * diffuser container through its Legacy value; both are hidden from property browsing.
 */
using Welvoro.Comm.Graphics.Geometry;
using System.ComponentModel;
using Welvoro.Comm.Base;

namespace Welvoro.CoolSim.Comms
{
    public class Duct : GeometryBrickComm
    {
        [Browsable(false)]
        public DiffuserContainer Diffusers { get { return (DiffuserContainer)this["Diffusers"]; } }
        [Browsable(false)]
        public IContainerComm LegacyDiffuserContainer { get { return (IContainerComm)((IContainerComm)Legacy)["Diffuser Container"]; } }
        public Duct()
        {
            SmallIconResource = "ductbtn.png";
            Add("Diffusers", new DiffuserContainer());
            
        }

    }
}

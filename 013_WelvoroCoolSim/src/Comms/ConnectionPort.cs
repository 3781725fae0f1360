using Welvoro.Comm;
using Welvoro.Comm.Containers;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using System.Drawing;
using Welvoro.Graphics.Base;
using Welvoro.Comm.Graphics.Geometry;

namespace Welvoro.CoolSim.Comms
    {
    internal class ConnectionPort : Welvoro.Comm.Graphics.Geometry.GeometryCylinderComm
        {

        public TripletComm ConnectionPortLocation
            {
            // The cast relies on the constructor having added "Port Location".
            get { return (TripletComm)this["Port Location"]; }
            }
        /// <summary>
        /// constructor
        /// </summary>
        public ConnectionPort()
            {
            this.Add("Port Location", new TripletComm());

            // add a visual object - a Sphere for the cable tray Connection Port
            SphereObject sphere = new SphereObject();
            sphere.Name = "Connection Port";
            // The sphere is magenta at an alpha of 0.7.
            sphere.Color = new Welvoro.Graphics.Base.Color(1.0, 0, 1.0, 0.7);
            // The radius is 2 inches: 0.0254 m per inch times 2 gives 0.0508 m.
            sphere.Radius = 0.0254 * 2; // convert inch to meter - radius is 2 inch

            // make sphere selectable
            sphere.Selectable = true;

            // create sphere
            CreateObject(sphere);
            }

        /// <summary>
        /// Returns a fixed base name for new ports.
        /// </summary>
        protected override string getBaseName()
            {
            return "Connection Port";
            }
        }
    }

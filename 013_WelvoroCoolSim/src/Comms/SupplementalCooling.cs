/*
 * Defines a geometry comm that adds one child property to what GeometryComm supplies: a
 * TripletComm registered under the name "Row Direction".
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Utils;
using Welvoro.Graphics.Interfaces;

namespace Welvoro.CoolSim.Comms
{
    public class SupplementalCooling : Welvoro.Comm.Graphics.Geometry.GeometryComm
	{
		public SupplementalCooling()
		{
            Add("Row Direction" , new TripletComm());

		}

	}
}

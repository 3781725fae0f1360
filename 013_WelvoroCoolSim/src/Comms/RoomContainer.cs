/*
 * Groups rooms: a geometry container that reports Room as its group type.
 */
using System;
using Welvoro.Comm.Graphics.Geometry;

namespace Welvoro.CoolSim.Comms
{
	public class RoomContainer : GeometryContainer
	{
		public override Type GetGroupType()
		{
			return typeof(Room);
		}

		public RoomContainer()
		{
		}
	}
}

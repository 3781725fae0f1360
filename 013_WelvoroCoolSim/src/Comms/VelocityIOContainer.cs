/*
 * Adapts the base geometry container to VelocityIO: it sets a small icon, adds a "VelocityIO"
 * document type, and reports VelocityIO as its group type.
 */
using System;
using Welvoro.Comm;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Graphics.Interfaces;
using Welvoro.RSFLib;

namespace Welvoro.CoolSim.Comms
{
	public class VelocityIOContainer : GeometryContainer
	{
		public VelocityIOContainer() : base()
		{
			this.SmallIconResource = "velocity_in_01_42_70.png";
			// This is added to m_documentTypes after base() has run.
			m_documentTypes.Add("VelocityIO");
		}

		public override System.Type GetGroupType()
		{
			return typeof(VelocityIO);
		}
	}
}

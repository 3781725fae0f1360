using System;
using Welvoro.Comm;
using Welvoro.Comm.ToolBox;
using Welvoro.Comm.Rsf;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Request;
using Welvoro.Comm.Graphics.Load;
using Welvoro.Comm.Graphics.ToolBox;
using Welvoro.Comm.Graphics.Render;
using Welvoro.Graphics.Interfaces.Actions;
using Welvoro.Graphics.Interfaces;
using Welvoro.Graphics.Interfaces.Events;
using Welvoro.RSFLib;

namespace Welvoro.CoolSim.Comms
{
	public class VelocityIOContainer : GeometryContainer
	{
		public VelocityIOContainer() : base()
		{
			this.SmallIconResource = "velocity_in_01_42_70.png";
			// Registers "VelocityIO" as a document type this container accepts, so matching
			// documents can be grouped here.
			m_documentTypes.Add("VelocityIO");
		}

		public override System.Type GetGroupType()
		{
			// Must match the document type registered in the constructor, or grouped objects and
			// accepted documents disagree.
			return typeof(VelocityIO);
		}
	}
}

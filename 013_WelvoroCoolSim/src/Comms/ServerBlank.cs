/*
 * Draws a blank rack panel as a box. Like Server, it is drawn shorter by the shared ServerGap.
 * Unlike Server, it also applies the transform's rotation and scale. Its label faces follow
 * FrontDirection.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.CoolSim.Singletons;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.AtomLists;
using Welvoro.Graphics.Base;
using Welvoro.Graphics.Interfaces;

namespace Welvoro.CoolSim.Comms
{
	public class ServerBlank : ServerBase
	{
		/// <summary>
		/// Read-only and stored under "Front Direction"; it decides which faces carry text.
		/// </summary>
		public NormalVectorComm FrontDirection
		{
			get { return (NormalVectorComm)this["Front Direction"]; }
		}

		public ServerBlank()
		{
			Add("Front Direction", new NormalVectorComm());
		}

		protected override void updateEngine(IGraphicsEngine engine, ICommContext context)
		{
			if (IsGeometryActive)
			{
				var serverBlank = new BoxObject();
				serverBlank.Name = Name;
				serverBlank.Color.Set(Color.R.Value, Color.G.Value, Color.B.Value, Color.A.Value);
				// Height is reduced by ServerGap, the same as a Server, so blanks line up with
				// servers in a stack.
				serverBlank.Size.Set(Size.X.Value, Size.Y.Value - CoolSimConstants.Instance.ServerGap.Value, Size.Z.Value);
				serverBlank.Translation.Set(Transform.Translation.X.Value, Transform.Translation.Y.Value, Transform.Translation.Z.Value);
				serverBlank.Rotation.Set(Transform.Axis.X.Value, Transform.Axis.Y.Value, Transform.Axis.Z.Value, Transform.Angle.Value);
				serverBlank.Scale.Set(Transform.Scale.X.Value, Transform.Scale.Y.Value, Transform.Scale.Z.Value);

				// X is checked before Z. If both are zero, TextFaces keeps its default.
				if (FrontDirection.X.Value != 0)
				{
					serverBlank.TextFaces = AlignFaces.Right | AlignFaces.Left;
				}
				else if (FrontDirection.Z.Value != 0)
				{
					serverBlank.TextFaces = AlignFaces.Front | AlignFaces.Back;
				}


				CreateObject(serverBlank);
			}
		}
	}
}

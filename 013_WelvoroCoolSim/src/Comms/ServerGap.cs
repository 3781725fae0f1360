/*
 * Draws a rack gap filler as a box. The gap is cut from width and depth rather than height. It
 * shows no text. It hides every face except the pair that FrontDirection selects.
 */
using System;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.CoolSim.Singletons;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.AtomLists;
using Welvoro.Graphics.Base;
using Welvoro.Graphics.Interfaces;

namespace Welvoro.CoolSim.Comms
{
	public class ServerGap : ServerBlank
	{
		protected override void updateEngine(IGraphicsEngine engine, ICommContext context)
		{
			if (IsGeometryActive)
			{
				var serverBlank = new BoxObject();
				serverBlank.Name = Name;
				serverBlank.Color.Set(Color.R.Value, Color.G.Value, Color.B.Value, Color.A.Value);
				// For example, a 0.6 by 1.0 footprint with a 0.01 gap draws 0.59 by 0.99, at full
				// height.
				serverBlank.Size.Set(Size.X.Value - CoolSimConstants.Instance.ServerGap.Value, Size.Y.Value, Size.Z.Value - CoolSimConstants.Instance.ServerGap.Value);
				serverBlank.Translation.Set(Transform.Translation.X.Value, Transform.Translation.Y.Value, Transform.Translation.Z.Value);
				serverBlank.Rotation.Set(Transform.Axis.X.Value, Transform.Axis.Y.Value, Transform.Axis.Z.Value, Transform.Angle.Value);
				serverBlank.Scale.Set(Transform.Scale.X.Value, Transform.Scale.Y.Value, Transform.Scale.Z.Value);

				serverBlank.TextFaces = AlignFaces.None;
				// Rounding to two places treats tiny components as zero, so 0.004 counts as no X
				// direction.
				if (Math.Round(FrontDirection.X.Value, 2) != 0)
				{
					// With an X front, Front and Back stay visible; with a Z front, Left and Right
					// stay visible. If both components round to zero, no face is hidden.
					serverBlank.HiddenFaces = AlignFaces.Right | AlignFaces.Top | AlignFaces.Left | AlignFaces.Bottom;
				}
				else if (Math.Round(FrontDirection.Z.Value, 2) != 0)
				{
					serverBlank.HiddenFaces = AlignFaces.Top | AlignFaces.Front | AlignFaces.Bottom | AlignFaces.Back;
				}

				CreateObject(serverBlank);
			}
		}
	}
}

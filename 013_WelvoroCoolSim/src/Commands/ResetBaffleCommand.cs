/*
 * Resets the baffle found at the command's DataPath. It sets the rotation back to zero, clears the
 * rotation edge and its highlight, and then invalidates and refreshes the object so the view
 * redraws. A path that resolves to anything other than a Baffle is ignored.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.CoolSim.Comms;
using Welvoro.Comm.Graphics.Interfaces;


namespace Welvoro.CoolSim.Commands
{
    public class ResetBaffleCommand : ModelCommand
    {
        #region ICommBase Members
        public ResetBaffleCommand()
        {
            CommandKey = "ResetBaffle";
            // The data argument is named TargetPaths.
            m_dataArgPropertyNames = "TargetPaths";
        }     

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            IGeometryComm w = args.Context.CurrentDocument.FindObject<IGeometryComm>(DataPath, args.Context);
            if (w is Baffle)
            {
                Baffle b = w  as Baffle;
                b.UpdateRotation(0, args.Context);
                b.HighlightRotationEdge = false;
                b.RotationEdge = BaffleEdge.Unknown_Edge;
                b.Invalidate();
                b.RefreshObject(args.Context);

            }
        }


        #endregion
    }
}

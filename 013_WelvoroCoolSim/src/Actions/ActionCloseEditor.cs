using System.Windows.Forms;
using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;

namespace Welvoro.CoolSim.Actions
{
    /// <summary>
    /// The action close editor.
    /// </summary>
    public class ActionCloseEditor : ActionEditorBase
    {
        /// <summary>
        /// The is match.
        /// </summary>
        /// <param name="args">
        /// The args.
        /// </param>
        /// <returns>
        /// The is match.
        /// </returns>
        public override bool IsMatch(CommandEventArgs args)
        {
            // Matches only the literal command name "CloseEditor".
            if (args.CommandName == "CloseEditor")
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// The do action.
        /// </summary>
        /// <param name="objectId">
        /// The object id.
        /// </param>
        /// <param name="viewSpecId">
        /// The view spec id.
        /// </param>
        /// <param name="caller">
        /// The caller.
        /// </param>
        /// <param name="args">
        /// The args.
        /// </param>
        protected override void doAction(string objectId, string viewSpecId, ICommBase caller, CommandEventArgs args)
        {
           
            // Matching the command has no effect here; doAction does nothing.
            return;
        }
    }
}

/*
 * A model for a welcome dialog that keeps no state. Load only tells the view to show itself by
 * firing "UpdateAndShowDialog" with an empty dictionary.
 */
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui.ViewSpecs;

using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.Comm.Context;

namespace Welvoro.CoolSim.Forms.Models
{
    public class WelcomeBoxModel : ModelBase
    {
        #region CONSTRUCTOR 

        public WelcomeBoxModel(ICommContext context)
            : base(context)
        {
        }

        #endregion

        #region IMPLEMENTATIONS

        /// <summary>
        /// Left empty, so nothing the view sends changes this model.
        /// </summary>
        public override void HandleCommandEvent(IView sender, CommandEventArgs args)
        {
            
        }

        public override void Load()
        {
            // An empty dictionary rather than null, so the view receives a dictionary it can read
            // that holds no entries.
            Dictionary<string, object> data = new Dictionary<string, object> { };

            CommandEventArgs command = CreateCommandEventArgs("UpdateAndShowDialog", data);
            FireModelPropertyChanged(this, command);
        }

        #endregion
    }
}

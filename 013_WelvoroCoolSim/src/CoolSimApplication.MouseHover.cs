/*
 * Adds a virtual mouse-hover handler to the partial application class that does nothing unless
 * overridden.
 */
using System;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Graphics.Interfaces;
using System.Windows.Forms;

namespace Welvoro.CoolSim
{
    public partial class CoolSimApplication : MainApplicationComm, IEngineHolder
    {
        /// <summary>
        /// Its (object, EventArgs) signature lets it be attached directly to any EventHandler-typed
        /// event.
        /// </summary>
        public virtual void control_MouseHover(object sender, EventArgs e)
        {
        }
    }
}

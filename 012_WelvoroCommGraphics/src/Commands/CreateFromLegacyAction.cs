/*
 * Binds the inherited GraphicsCommand flow to the command key CreateFromLegacy. GraphicsDocument
 * is its only data argument name, and run and HandleCommandEvent come unchanged from the base.
 */
using Welvoro.Comm.Containers;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Base;
using Welvoro.Comm.Graphics.Setup;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Graphics.Web;
using Welvoro.Graphics.Interfaces;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Graphics.Commands
{
    public class CreateFromLegacyAction : GraphicsCommand
    {
        public CreateFromLegacyAction()
        {
            CommandKey = "CreateFromLegacy";
            m_dataArgPropertyNames = "GraphicsDocument";
        }
    }
}

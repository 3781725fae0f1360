/*
 * Container that flags itself as a non-database container at construction; removal from its parent
 * is left entirely to ContainerComm.
 */
using Welvoro;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Graphics.Geometry;

using Welvoro.Graphics.Base;
using Welvoro.Graphics.Interfaces;


namespace Welvoro.Comm.Graphics.Geometry
{
    public class LegacyContainer : ContainerComm, ILegacyContainer
    {
        public LegacyContainer() : base()
        {
            // Set in the constructor, so every instance starts with this flag on before any other
            // call.
            this.m_isContainerNotDB = true;
        }

        public override void RemoveFromParent()
        {
            base.RemoveFromParent();
        }
    }
}

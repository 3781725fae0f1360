/*
 * Adds a duct to an existing duct. run resolves DataPath in the current root document. If the
 * result is a NewDuct, it is stored under "Object" in the context and a DuctSystemManager on that
 * context adds the new duct on the selected face.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.ViewSpecs;
using System;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Utility;
using Welvoro.CoolSim.Extensions;

namespace Welvoro.CoolSim.Commands
{
    public class AddDuctCommand : Welvoro.Comm.Commands.ModelCommand
    {
        /// <summary>
        /// The AddDuctCommand constructor.
        /// </summary>
        public AddDuctCommand()
        {
            CommandKey = "AddDuct";
            m_dataArgPropertyNames = "TargetPaths";
        }

        protected override void run(Welvoro.Comm.Base.ICommBase sender, Welvoro.Comm.Commands.CommandEventArgs args)
        {
            Welvoro.Comm.Base.ICommBase tempObj = args.Context.CurrentRootDocument.FindObject<Welvoro.Comm.Base.ICommBase>(this.DataPath, args.Context);
            // A null result or one of any other type skips all work and gives no message or error.
            if (tempObj != null && tempObj is NewDuct)
            {
                args.Context.AddDataItem("Object", tempObj);
                var _dsm = new DuctSystemManager(args.Context);
                _dsm.AddDuctOnSelectedFace();
            }
        }
    }
}

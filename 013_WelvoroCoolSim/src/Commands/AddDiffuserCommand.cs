/*
 * Adds a diffuser to a duct. run resolves the command's DataPath in the current root document.
 * Only when the result is a NewDuct does it store that object in the context under "Object" and
 * create a DuctSystemManager on the same context to add the diffuser on the selected face. Any
 * other target does nothing.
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
    public class AddDiffuserCommand : Welvoro.Comm.Commands.ModelCommand
    {
        /// <summary>
        /// The AddDiffuserCommand constructor.
        /// </summary>
        public AddDiffuserCommand()
        {
            CommandKey = "AddDiffuser";
            m_dataArgPropertyNames = "TargetPaths";
        }

        protected override void run(Welvoro.Comm.Base.ICommBase sender, Welvoro.Comm.Commands.CommandEventArgs args)
        {
            Welvoro.Comm.Base.ICommBase tempObj = args.Context.CurrentRootDocument.FindObject<Welvoro.Comm.Base.ICommBase>(this.DataPath, args.Context);
            if (tempObj != null && tempObj is NewDuct)
            {
                // The duct is placed in the context before the manager is created on that context,
                // because AddDiffuserOnSelectedFace itself takes no arguments.
                args.Context.AddDataItem("Object", tempObj);
                var _dsm = new DuctSystemManager(args.Context);
                _dsm.AddDiffuserOnSelectedFace();
            }
        }
    }
}

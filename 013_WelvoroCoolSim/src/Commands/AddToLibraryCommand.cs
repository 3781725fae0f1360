/*
 * Opens the add-to-library form for one object. run finds DataPath in the current document, not
 * the root document, and stores the result under "Object" even when nothing was found. It then
 * builds the AddToLibrary form on args.Context, calls Load, and raises the command's event.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.ViewSpecs;
using System;
using System.IO.Compression;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Utility;
using Welvoro.CoolSim.Forms;

namespace Welvoro.CoolSim.Commands
{
    public class AddToLibraryCommand : Welvoro.Comm.Commands.ModelCommand
    {
        /// <summary>
        /// The AddToLibraryCommand constructor.
        /// </summary>
        public AddToLibraryCommand()
        {
            CommandKey = "AddToLibrary";
            m_dataArgPropertyNames = "TargetPaths";
        }

        protected override void run(Welvoro.Comm.Base.ICommBase sender, Welvoro.Comm.Commands.CommandEventArgs args)
        {
            Welvoro.Comm.Base.ICommBase rootDoc = args.Context.CurrentRootDocument;
            // The lookup passes the command's own CurrentContext, while the stored item and the
            // form both use args.Context.
            var tempObj = args.Context.CurrentDocument.FindObject<Welvoro.Comm.Base.ICommBase>(this.DataPath, this.CurrentContext);
            args.Context.AddDataItem("Object", tempObj);
            var ff = new Welvoro.CoolSim.Forms.AddToLibrary(args.Context);
            ff.Load();
            // The event is raised only after the form's Load call has returned.
            this.RaiseEvent(sender, args.Context);
        }
    }
}

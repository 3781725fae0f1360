/*
 * Saves selected objects into zip packages. run takes the command's targets, or the context's
 * "CurrentExportObject" when there are none, and proceeds only under a CoolSimApplication. A
 * single target is written to ExportFilename itself, while several targets each get a derived
 * name. csoCreation creates the package, saves the object as "Object.xml" and adds that file to
 * the archive; for a NewDuct, the object saved is its root duct.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.CoolSim.Comms;
using System.ComponentModel;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;
using Welvoro.Comm;
using Welvoro.Comm.Containers;
using System.IO.Compression;

namespace Welvoro.CoolSim.Commands
{
    public class ExportCommand : ModelCommand
    {
        /// <summary>
        /// The default is the "${COOLSIM_WORKAREA}" token, not a concrete file name.
        /// </summary>
        protected string m_exportFilename = "${COOLSIM_WORKAREA}";

        [StateProperty(FieldTypes.Text)]
        [Category("ExportCommand"), Description("")]
        public virtual string ExportFilename { get { return m_exportFilename; } set { m_exportFilename = value; } }

        public ExportCommand()
        {
            CommandKey = "ExportObject";
        }

        override protected void run(ICommBase sender, CommandEventArgs args)
        {
            List<ICommBase> targetCommList = GetTargets(args.Context);

            string Path = ExportFilename;

            if (targetCommList.Count == 0)
            {
                if (args.Context.HasObject("CurrentExportObject")){
                    targetCommList.Add(args.Context.GetObject("CurrentExportObject"));
                }
            }

            if ((targetCommList.Count > 0) && (args.Context.CurrentApplication is CoolSimApplication))
            {
                int id = 0;
                // For example, with ExportFilename "out" and targets named A and B, the files are
                // "out_A_0.xml" and "out_B_1.xml". Because id counts across all targets, names
                // stay distinct even when two targets share a name.
                if (targetCommList.Count > 1)
                {
                    foreach (ICommBase comm in targetCommList)
                    {
                        csoCreation(String.Format("{0}_{1}_{2}.xml", Path, comm.Name, id++), comm, args.Context);
                    }
                }
                else
                {
                    csoCreation(Path, targetCommList[0], args.Context);
                }

            }
        } 

        private void csoCreation(string FileName, ICommBase comm, ICommContext context)
        {
            using (ZipArchive packageZip = PackageZip.CreateNew(FileName))
            {
                StateBuilder sBuild = new StateBuilder();
                sBuild.InitializeSAX(false, true, this.CurrentContext);


               comm.GetState(sBuild, StateTypes.FullStorage, null, this.CurrentContext);

                if (comm is NewDuct)
                {
                    // A duct is replaced by its root, so the saved object is the root of its duct
                    // tree.
                    comm = (comm as NewDuct).GetRootDuct(comm as NewDuct, context);
                }


                comm.SaveComm("Object.xml");
                PackageZip.AddFile(packageZip, "Object.xml");
                // Fired inside the using block, before the archive is disposed.
                fireEndLongOperationEvent(context);
            }
        }

    }
}

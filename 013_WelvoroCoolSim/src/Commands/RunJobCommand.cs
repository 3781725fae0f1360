/*
 * Starts a job upload from the main graphics window. run walks the GUI spec tree Graphics,
 * RootSpec, MainGraphicsLink, Design, Main Graphics to find the graphics window spec. It then
 * disables the "View Report" and "Run Job" toolbar buttons, stores them in the context under
 * "Senders", and hands the context to JobUploadingManager to check slot availability. run keeps
 * its sender and arguments in static fields, and the static saveModel_jobUpload reuses them to
 * open the save dialog, so that path depends on run having executed first.
 */
using System;
using System.Collections.Generic;
using System.IO;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim.Comms;
using System.Text;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Graphics.Setup;
using Welvoro.Graphics.Interfaces;
using System.IO.Compression;
using Welvoro.CoolSim.Extensions;
using Welvoro.CoolSim.Specs;

namespace Welvoro.CoolSim.Commands
{
    public class RunJobCommand : RSFCommandBase
    {
        IStandardFormView m_rsfDialog;
        CoolSimApplication m_app;
        DocumentComm m_doc;
        CoolSimPackage m_package;
        /// <summary>
        /// Static so that the static saveModel_jobUpload can pass the latest run's sender and
        /// arguments to the Save As action; each call to run overwrites both.
        /// </summary>
        static ICommBase m_sender;
        static CommandEventArgs m_args;

        /// <summary>
        /// Both are filled by run: reportButtons holds every matched toolbar item, and senderButton
        /// ends up holding the last button disabled in the loop.
        /// </summary>
        public static ButtonViewSpec senderButton = null;
        public static List<ICommBase> reportButtons = null; 

        public RunJobCommand()
        {
            this.CommandKey = "RunJob";
        }

        public void writeStringToFile(String filename, String data)
        {
            // The replacement fallback is an empty string, so any non-ASCII character is dropped
            // rather than substituted; for example "café" is written as the three bytes of "caf".
            var fileData = Encoding.GetEncoding("us-ascii",
                                     new EncoderReplacementFallback(string.Empty),
                                     new DecoderExceptionFallback());
            fileData.GetBytes(data);
            // WriteAllBytes creates the file or overwrites an existing one.
            System.IO.File.WriteAllBytes(filename, fileData.GetBytes(data));
        }
        protected override CommandEventArgs getArgs(ICommContext context)
        {
            Dictionary<string, Object> data = new Dictionary<string, Object>();
            // Status is inherited; the event is named JobStatusEvent and carries it under the key
            // "JobStatus".
            data["JobStatus"] = Status;
            return new CommandEventArgs("JobStatusEvent", this, this.CurrentContext, data);
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            m_sender = sender;
            m_args = args;

            // Stays null unless every level of the lookup below has the expected type, in which
            // case the final else branch throws.
            var m_graphicsSpec = (CoolSimGraphicsWinManViewSpec)null ;
            m_context = args.Context;

            ICommBase appGraphics = m_context.CurrentApplication.GetChildByName("Graphics");

            // Each level is type-checked before the next child lookup, so a missing or differently
            // typed node leaves the spec null instead of raising a cast error.
            if (appGraphics is IGuiSpecSystem)
            {
                ICommBase rootFolder = ((IGuiSpecSystem)appGraphics).GetChildByName("RootSpec");

                if (rootFolder is RootNodeViewSpec)
                {
                    ICommBase childFolder = ((RootNodeViewSpec)rootFolder).GetChildByName("MainGraphicsLink");

                    if (childFolder is LinkRootViewSpec)
                    {
                        ICommBase childTab = ((LinkRootViewSpec)childFolder).GetChildByName("Design");

                        if (childTab is TabViewSpec)
                        {
                            ICommBase anWin = ((TabViewSpec)childTab).GetChildByName("Main Graphics");

                            if (anWin is CoolSimGraphicsWinManViewSpec)
                            {
                                m_graphicsSpec = anWin as CoolSimGraphicsWinManViewSpec;
                            }
                        }
                    }
                }
            }
            if (m_graphicsSpec != null)
            {
                var bottomMenu = m_graphicsSpec.GetCommChildrenByName<ICommBase>("MainToolbar", true);

                reportButtons = new List<ICommBase>();
                foreach (ICommBase item in bottomMenu)
                {
                    // Only the two job-related buttons are kept; all other items are ignored.
                    if (item.Name == "View Report" || item.Name == "Run Job")
                    {
                        reportButtons.Add(item);
                    }
                }

                // If neither button is found the method returns quietly: nothing is disabled and
                // no slot check starts.
                if (reportButtons.Count <= 0)
                {
                    return;
                }
                var menus = new List<ButtonViewSpec>();
                foreach (ICommBase childMenu in reportButtons)
                {
                    // Every kept item must be a ButtonViewSpec with a control proxy, otherwise the
                    // run throws, possibly after earlier buttons in the list were already
                    // disabled.
                    if (childMenu != null && childMenu is ButtonViewSpec)
                    {
                        senderButton = (ButtonViewSpec)childMenu;
                        if (senderButton.ControlProxy != null)
                        {
                            senderButton.ControlProxy.Enabled =false ;
                            menus.Add(senderButton);                            
                        }
                        else
                        {
                            throw new Exception("Main UI Exception");
                        }
                    }
                    else
                    {
                        throw new Exception("Main UI Exception");
                    }
                }

                // The disabled buttons go into the context before the manager is constructed from
                // that same context.
                args.Context.AddDataItem("Senders", menus);

                JobUploadingManager slotManager = new JobUploadingManager(args.Context);
                slotManager.CheckAvailableSlotStatus();
            }
            else
            {
                throw new Exception("Main UI Exception");
            }
        }

        /// <summary>
        /// Returns 1 on success and -1 on failure. A saveType of 0 saves in place to
        /// LastKnownFileLocation; any other value runs the Save As dialog action with the sender
        /// and args stored by the most recent run.
        /// </summary>
        public static int saveModel_jobUpload(int saveType, CoolSimPackage m_package)
        {
            if (saveType == 0)
            {
                try
                {
                    m_package.Save(m_package.LastKnownFileLocation);
                    return 1;
                }
                catch
                {
                    return -1;
                }

            }
            else
            {
                Welvoro.Comm.Gui.Actions.ActionActivateSpec m_saveAsAction;

                m_saveAsAction = new Welvoro.Comm.Gui.Actions.ActionActivateSpec();

                m_saveAsAction.TargetPaths = "$(CurrentApplication)/Dialogs/[0]/CommonDialogs/SaveDialog";

                try
                {
                    String tempPath = null;

                    if (m_package.LastKnownShortFileName != null)
                    {
                        tempPath = m_package.LastKnownShortFileName.ToString();
                    }

                    // The dialog outcome is inferred afterwards. A changed short file name counts
                    // as saved. An unchanged name counts as saved only if the package has no
                    // pending modifications; for example, "A" before and after with IsModified
                    // true returns -1.
                    m_saveAsAction.Run(m_sender, m_args);

                    if (String.Equals(m_package.LastKnownShortFileName.ToString(), tempPath))
                    {
                        if (m_package.IsModified || m_package.IsPostModified)
                        {
                            return -1;
                        }
                        else
                        {
                            return 1;
                        }
                    }
                    else
                    {
                        return 1;
                    }
                }
                catch
                {
                    // Any exception maps to -1, including one from the dialog action or from
                    // calling ToString on a null short file name.
                    return -1;
                }
            }
        }
    }
}

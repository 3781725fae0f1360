/*
 * Opens the clone-objects form when at least one geometry is selected in the current root
 * document's "Graphics" selections; otherwise it shows a message dialog. run passes empty ids to
 * doAction, which ignores them. The dialog path requires the application to be a
 * CoolSimApplication whose AppSpec is an ApplicationViewSpec, or the casts throw.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Singletons;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Forms;
using System.Collections.Generic;

namespace Welvoro.CoolSim.Actions
{
    internal class ActionOpenCopyPastePanel : ActionGuiCommand
    {
        protected override void run(ICommBase caller, CommandEventArgs args)
        {
            doAction(string.Empty, string.Empty, caller, args);
        }

        protected override void doAction(string objectId, string viewSpecId, ICommBase caller, CommandEventArgs args)
        {
            var appspec = (ApplicationViewSpec)((((CoolSimApplication)args.Context.CurrentApplication))).AppSpec;  //Assumes we are in App GUI

            // Selections are grouped by key, and each list is scanned for an IGeometryComm.
            Dictionary<string, List<IDocumentComm>> selections = args.Context.CurrentRootDocument.GetSelections("Graphics", this.CurrentContext);// geometries

            bool found = false;
            foreach (string key in selections.Keys)
            {
                List<IDocumentComm> myList = selections[key];
                foreach (IDocumentComm item in myList)
                {
                    if (item is IGeometryComm geometry)
                    {
                        found = true;
                        // The break leaves only the inner loop; the outer loop keeps going, but
                        // found stays true.
                        break;
                    }
                }
            }
            // Example: an empty selection dictionary, or lists holding only non-geometry
            // documents, leave found false.
            if (!found)
            {

                IStandardFormView standardForm = GuiSpecManager.Instance.GetNewMessageDialog("Nothing is selected.\nSelect at least one object to clone.", 
                                                                                            "Clone Objects", 
                                                                                            StandardFormType.NoIcon, 
                                                                                            StandardFormSizeType.Medium, 
                                                                                            StandardFormPositionType.ScreenCentered, 
                                                                                            "");

                // The dialog gets Cancel/Ok buttons, and the method returns right after opening it
                // without reading the result.
                standardForm.FormButtonType = StandardFormButtonType.CancelOk;


                appspec.OpenDialog(standardForm, args.Context);

                return;
            }

            // The form is built with the current context and loaded right away.
            CloneObjects cloneFrm = new CloneObjects(args.Context);

            cloneFrm.Load();
        }
    }
}

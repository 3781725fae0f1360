/*
 * Decides whether an open package may close and, when it may, detaches and closes it. The user can
 * be offered a chance to save unsaved changes first. doAction does nothing, so the work lives in
 * IsOkToClosePackage. Callers pass it the package, a notify flag and the context, and its boolean
 * result says whether the package was closed. NotifyUnsaved is a settable boolean state property
 * that this class does not read itself.
 */
using System;
using System.ComponentModel;
using System.Linq;
using Welvoro.Comm;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Base;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Singletons;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;


namespace Welvoro.CoolSim.Actions
{
    public class ActionClosePackage : ActionGuiCommand
    {
        public ActionClosePackage()
            : base() 
        { 
            CommandKey = "ClosePackage"; 
        }

        /// <summary>
        /// Matches only a command whose name equals this action's key, which the constructor sets
        /// to ClosePackage.
        /// </summary>
        public override bool IsMatch(CommandEventArgs args) 
        { 
            if (args.CommandName == CommandKey) 
                return true; 
            return false; 
        }

        protected override void doAction(string objectId, string viewSpecId, ICommBase caller, CommandEventArgs args){}

        #region properties we can change

        private bool m_notifyUnsaved = false;
        /// <summary> Give a notification of unsaved changes </summary>
        [StateProperty(FieldTypes.Boolean)]
        [Category("ActionOpenEditor")]
        [Description("")]
        public virtual bool NotifyUnsaved
        {
            get { return m_notifyUnsaved; }
            set
            {
                m_notifyUnsaved = value;
            }
        }


        #endregion

        #region other utility methods

        /// <summary>
        /// Returns false only when the user picks Cancel; an unmodified package closes without any
        /// prompt. With notify off, a modified package is saved silently to its last known location
        /// if it has one, and it is closed either way.
        /// </summary>
        public virtual bool IsOkToClosePackage(IPackageComm package, bool notify, ICommContext context)
        {
            //check for unsaved Comm changes
            bool ok = true;
            if (package.IsModified)
            {
                if (notify)
                {
                    bool done = false;
                    // The question repeats until one of these happens: Don't Save, Cancel, a save
                    // in place, or a save dialog that returns the name of a file that does not yet
                    // exist.
                    while (!done)
                    {
                        IStandardFormView dialog = GuiSpecManager.Instance.GetNewMessageDialog("Save changes to \"" + package.Name + "\" before closing?",
                            "Confirm Close", StandardFormType.Question, StandardFormSizeType.Medium, StandardFormPositionType.ApplicationCentered, "");
                        dialog.FormButtonType = StandardFormButtonType.Button1Button2Button3;
                        dialog.ButtonLabels = "Save,Don't Save,Cancel";
                       // The chosen button label comes back under DialogClosingResults and is
                       // compared with the labels set just above.
                       IContainerComm dialogResults = (context.CurrentApplication.AppSpec as ApplicationViewSpec).OpenDialog(dialog, context);
                       if ((dialogResults["DialogClosingResults"] as StringComm).Value == "Save")
                       {
                           if (package.CanModify)
                           {
                               // A modifiable package with a known file location is saved in place
                               // with no further dialog.
                               if (!string.IsNullOrEmpty(package.LastKnownFileLocation))
                               {
                                   package.Save(package.LastKnownFileLocation);
                                   ok = true;
                                   done = true;
                               }
                               else if (this.Contains("Dialogs"))
                               {
                                   FileDialogViewSpec savefile = ((this["Dialogs"] as IGuiSpecSystem).Root["CommonDialogs.SaveDialog"] as FileDialogViewSpec);
                                   savefile.Activate(context, false);
                                   ok = true;
                                   // Finished only when the dialog gave a non-empty name of a file
                                   // that does not exist yet. An empty name or an existing path
                                   // leaves done false, and the question is asked again.
                                   done = (!(string.IsNullOrEmpty(savefile.FileName) || System.IO.File.Exists(savefile.FileName)));
                               }
                           }
                           else
                           {
                               // A package that cannot be modified goes straight to the save
                               // dialog rather than being saved in place.
                               FileDialogViewSpec savefile = ((this["Dialogs"] as IGuiSpecSystem).Root["CommonDialogs.SaveDialog"] as FileDialogViewSpec);
                               savefile.Activate(context, false);
                               ok = true;
                               done = (!(string.IsNullOrEmpty(savefile.FileName) || System.IO.File.Exists(savefile.FileName)));
                           }

                      }
                       else if ((dialogResults["DialogClosingResults"] as StringComm).Value == "Cancel")
                       {
                           ok = false;
                           done = true;
                       }
                       else
                       {
                           // Any other answer, such as Don't Save, closes the package without
                           // saving.
                           ok = true;
                           done = true;
                       }
                    }


                }
                else if (!string.IsNullOrEmpty(package.LastKnownFileLocation))
                {
                    package.Save(package.LastKnownFileLocation);
                }

            }

            // Closing means detaching the package from its parent and then calling CloseOut with
            // the same context. Neither step runs after Cancel.
            if (ok)
            {
                package.RemoveFromParent();
                package.CloseOut(context);
               
            }

            return ok;
        } 
        #endregion
    }
}

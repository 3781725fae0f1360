/*
 * Builds the application's dialog tree as a GuiSpecSystem named "Dialogs" and registers it with
 * the current application. Four empty named containers sit under its root, and the dialog specs
 * are placed in "CommonDialogs". Each file dialog (save, save as, open, import, export, snapshot)
 * has child actions attached. CopyPropertyCommand entries move dialog properties such as FileName
 * into a command under the application's CommonCommands path, and an ActionRunCommand then
 * triggers that command with the "PostActivate" key. Several specs are also stored in fields so
 * other members of this partial class can reach them after the method returns.
 */
using Welvoro.CoolSim.Specs;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecGroups;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Context;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Base;
using System;
using System.Text;
using System.Windows.Forms;

namespace Welvoro.CoolSim
{
    public partial class CoolSimApplication : MainApplicationComm, Welvoro.Comm.Graphics.Interfaces.IEngineHolder
    {
        /// <summary>
        /// Virtual, so a derived application can replace the whole dialog tree. The caller receives
        /// the same system that has already been added to the application.
        /// </summary>
        public virtual IGuiSpecSystem CreateDialogSystem(ICommContext context)
        {
            IApplicationComm app = context.CurrentApplication;
            IGuiSpecSystem dialogs = new GuiSpecSystem()
            {
                ManualSetup = true,
                Name = "Dialogs"
            };
            // The system is registered before it is populated, so the containers and dialogs below
            // are added to a system the application already holds.
            app.AddSystem(dialogs);
            var root = dialogs.Root;
            #region Dialog Containers
            // Each container is keyed by name under the root. In this method only "CommonDialogs"
            // receives children; the editor, direct-edit and monitor containers are left empty.
            NullProxyViewSpec commonDialogContainer = new NullProxyViewSpec();
            root.Add("CommonDialogs", commonDialogContainer);
            NullProxyViewSpec editorDialogsContainer = new NullProxyViewSpec();
            root.Add("EditorDialogs", editorDialogsContainer);

            NullProxyViewSpec directEditDialogsContainer = new NullProxyViewSpec();
            root.Add("DirectEditDialogs", directEditDialogsContainer);

            NullProxyViewSpec monitorDialogsContainer = new NullProxyViewSpec();
            root.Add("MonitorDialogs", monitorDialogsContainer);
            #endregion


            #region SaveControl
            // The Save and Save As dialogs share the same type, data path and filter. They differ
            // only in label and in which command they trigger.
            FileDialogViewSpec saveControlFileDialog = new FileDialogViewSpec()
            {
                DialogType = FileDialogType.SaveFile,
                DataPath = "$(CurrentPackage)",
                Filter = "CoolSim Package|*.csp",
                Label = "Save Project"
            };
            commonDialogContainer.Add("SaveDialog", saveControlFileDialog);

            // In each target path, "[0]" selects the first entry under the application's Commands
            // node; every command addressed in this method lives under its CommonCommands group.
            ActionRunCommand runSave = new ActionRunCommand()
            {
                TargetPaths = "$(CurrentApplication)/Commands/[0]/CommonCommands/CmdSave",
                CommandKey = "PostActivate"
            };
            saveControlFileDialog.Add(runSave);
            #endregion

            #region SaveAsControl
            FileDialogViewSpec saveAsControlFileDialog = new FileDialogViewSpec()
            {
                DialogType = FileDialogType.SaveFile,
                DataPath = "$(CurrentPackage)",
                Filter = "CoolSim Package|*.csp",
                Label = "Save Project As"
            };
            commonDialogContainer.Add("SaveAsDialog", saveAsControlFileDialog);

            ActionRunCommand runSaveAs = new ActionRunCommand()
            {
                TargetPaths = "$(CurrentApplication)/Commands/[0]/CommonCommands/CmdSaveAs",
                CommandKey = "PostActivate"
            };
            saveAsControlFileDialog.Add(runSaveAs);
            #endregion

            #region OpenControl
            FileDialogViewSpec openControlFileDialog = new FileDialogViewSpec()
            {
                DialogType = FileDialogType.OpenFile,
                DataPath = "$(CurrentPackage)",
                Filter = "CoolSim Package|*.csp",
                Label = "Open Project"
            };
            commonDialogContainer.Add("OpenDialog", openControlFileDialog);

            // The copy finds its source dialog by GUID, not by its container key. It is keyed
            // "OpenFile", unlike the run action's "PostActivate", and it writes the chosen
            // FileName into the Args of the OpenWorkflow command.
            CopyPropertyCommand copyOpenFilename = new CopyPropertyCommand()
            {
                CommandKey = "OpenFile",
                SourcePath = openControlFileDialog.GUID,
                SourceName = "FileName",
                DestinationName = "FileName",
                DestinationPath = "$(CurrentApplication)/Commands/[0]/CommonCommands/OpenWorkflow/Args"
            };
            openControlFileDialog.Add(copyOpenFilename);

            // This is added after the filename copy, so the open dialog's action list holds the
            // copy first and the run second.
            ActionRunCommand RunOpenWorkflow = new ActionRunCommand()
            {
                TargetPaths = "$(CurrentApplication)/Commands/[0]/CommonCommands/OpenWorkflow",
                CommandKey = "PostActivate"
            };
            openControlFileDialog.Add(RunOpenWorkflow);
            #endregion

            #region Import
            FileDialogViewSpec importControlFileDialog = new FileDialogViewSpec()
            {
                DialogType = FileDialogType.OpenFile,
                DataPath = "$(CurrentPackage)",
                Filter = "CoolSim Legacy|*.dtc",
                Label = "Import Legacy Project"
            };
            commonDialogContainer.Add("ImportDialog", importControlFileDialog);

            // Same pattern as the open dialog, but the legacy file name goes into an argument
            // called ImportFilename rather than FileName.
            CopyPropertyCommand copyImportFilename = new CopyPropertyCommand()
            {
                CommandKey = "OpenFile",
                SourcePath = importControlFileDialog.GUID,
                SourceName = "FileName",
                DestinationName = "ImportFilename",
                DestinationPath = "$(CurrentApplication)/Commands/[0]/CommonCommands/ImportWorkflow/Args"
            };
            importControlFileDialog.Add(copyImportFilename);

            ActionRunCommand RunImportWorkflow = new ActionRunCommand()
            {
                TargetPaths = "$(CurrentApplication)/Commands/[0]/CommonCommands/ImportWorkflow",
                CommandKey = "PostActivate"
            };

            importControlFileDialog.Add(RunImportWorkflow);
            #endregion

            #region ExportControl
            // Unlike the package dialogs, export binds to $(CurrentExportObject) and presets
            // ChosenExt to "cso" to match its only filter entry.
            FileDialogViewSpec exportControlFileDialog = new FileDialogViewSpec()
            {
                DialogType = FileDialogType.SaveFile,
                ChosenExt = "cso",
                DataPath = "$(CurrentExportObject)",
                Filter = "CoolSim Objects|*.cso",
                Label = "Export Object"
            };
            commonDialogContainer.Add("ExportDialog", exportControlFileDialog);

            // The destination here is the CmdExportObject command itself, not an Args child as in
            // the open and import workflows.
            CopyPropertyCommand copyExportFilename = new CopyPropertyCommand()
            {
                CommandKey = "SaveFile",
                SourcePath = exportControlFileDialog.GUID,
                SourceName = "FileName",
                DestinationName = "ExportFilename",
                DestinationPath = "$(CurrentApplication)/Commands/[0]/CommonCommands/CmdExportObject"
            };
            exportControlFileDialog.Add(copyExportFilename);

            ActionRunCommand cmdExportObject = new ActionRunCommand()
            {
                TargetPaths = "$(CurrentApplication)/Commands/[0]/CommonCommands/CmdExportObject",
                CommandKey = "PostActivate"
            };
            exportControlFileDialog.Add(cmdExportObject);
            #endregion

            #region Snapshot
            // The snapshot dialog offers four image formats in a single filter string. It proposes
            // "CoolSimScreen" as the default file name and binds DataPath to $(CurrentPackage).
            FileDialogViewSpec snapControlFileDialog = new FileDialogViewSpec()
            {
                DialogType = FileDialogType.SaveFile,
                Label = "Save Screen as Image",
                FileName = "CoolSimScreen",
                DataPath = "$(CurrentPackage)",
                Filter = "PNG Image|*.png" +
                         "|JPEG Image|*.jpg"
                         + "|Bitmap Image|*.bmp"
                         + "|TIFF Image|*.tif"
            };
            commonDialogContainer.Add("SavePicture", snapControlFileDialog);

            CopyPropertyCommand copySnapFilename = new CopyPropertyCommand()
            {
                CommandKey = "SaveFile",
                SourcePath = snapControlFileDialog.GUID,
                SourceName = "FileName",
                DestinationName = "FileName",
                DestinationPath = "$(CurrentApplication)/Commands/[0]/CommonCommands/CmdSavePicture"
            };
            snapControlFileDialog.Add(copySnapFilename);

            // The chosen extension is passed on as its own value, so CmdSavePicture receives it
            // next to the file name.
            CopyPropertyCommand copySnapChosenExt = new CopyPropertyCommand()
            {
                CommandKey = "SaveFile",
                SourcePath = snapControlFileDialog.GUID,
                SourceName = "ChosenExt",
                DestinationName = "ChosenExt",
                DestinationPath = "$(CurrentApplication)/Commands/[0]/CommonCommands/CmdSavePicture"
            };
            snapControlFileDialog.Add(copySnapChosenExt);

            // The dialog's DataPath reaches the command as ViewToCaptureFrom. With the value set
            // above, the command is told to capture from $(CurrentPackage) unless DataPath changes
            // before "SaveFile" fires.
            CopyPropertyCommand copySnapDataPath = new CopyPropertyCommand()
            {
                CommandKey = "SaveFile",
                SourcePath = snapControlFileDialog.GUID,
                SourceName = "DataPath",
                DestinationName = "ViewToCaptureFrom",
                DestinationPath = "$(CurrentApplication)/Commands/[0]/CommonCommands/CmdSavePicture"
            };
            snapControlFileDialog.Add(copySnapDataPath);

            // Three copy actions precede this run action on the snapshot dialog: file name,
            // extension and capture source.
            ActionRunCommand cmdSavePicture = new ActionRunCommand()
            {
                TargetPaths = "$(CurrentApplication)/Commands/[0]/CommonCommands/CmdSavePicture",
                CommandKey = "PostActivate"
            };
            snapControlFileDialog.Add(cmdSavePicture);

            #endregion
            // This and the following dialog specs are kept in fields as well as added to the
            // container.
            m_debugSpec = new DebugDialogViewSpec();
            commonDialogContainer.Add("DebugDialog", m_debugSpec);

            // ScriptsToRun and GroupsToRunScripts are comma-separated lists. Each group entry has
            // the form "Name::Name", for example "General::Units".
            m_preferencesSpec = new PreferenceDialogViewSpec()
            {
                ScriptsToRun = "Reset,PostRefreshValues",
                RuleKeys = "PreferenceDialog",
                GroupsToRunScripts = "General::Units,Graphics::Snap"
            };

            commonDialogContainer.Add("PreferenceDialog", m_preferencesSpec);

            #region AboutDialog
            // The About dialog shows the full display name of the assembly running this code and a
            // logo taken from the resource "coolsim_logo.png".
            m_aboutDialog = new AboutDialogViewSpec()
            {
                AssemblyName = System.Reflection.Assembly.GetExecutingAssembly().FullName,
                ResourceId = "coolsim_logo.png"
            };
            // The license resource is read as raw bytes and decoded as UTF-8 to fill the About
            // text.
            byte[] licenseText = GetResourceAsBytes("license.txt");
            m_aboutDialog.AboutDescription = Encoding.UTF8.GetString(licenseText);
            commonDialogContainer.Add("AboutDialog", m_aboutDialog);

            #endregion
            #region WhatsNew
            m_whatsNewDialog = new WelcomeDialogViewSpec();
            commonDialogContainer.Add("WelcomeDialog", m_whatsNewDialog);
            #endregion

            m_sensorConnectionEditorDialog = new SensorConnectionEditorViewSpec();
            commonDialogContainer.Add("SensorConnectionEditorDialog", m_sensorConnectionEditorDialog);

            m_modelDescriptionDialog = new ModelDescriptionViewSpec();
            commonDialogContainer.Add("ModelDescription", m_modelDescriptionDialog);

            #region LibraryBrowser
            // This Add overload takes no key, so the spec's Name "LibraryBrowser" identifies it.
            // The pickers and message view below are added the same way.
            m_libraryBrowser = new LibraryBrowserViewSpec()
            {
                Name = "LibraryBrowser"
            };
            commonDialogContainer.Add(m_libraryBrowser);
            #endregion

            #region LibraryPicker
            // The library picker and the catalog picker below share one form setup: Question type,
            // Large size, Cancel and OK buttons. They differ in spec type, label and name.
            LibraryActionDialogViewSpec libraryPicker = new LibraryActionDialogViewSpec()
            {
                Label = "Choose Library",
                Name = "LibraryPicker",
                FormType = StandardFormType.Question,
                FormSizeType = StandardFormSizeType.Large,
                FormButtonType = StandardFormButtonType.CancelOk
            };
            commonDialogContainer.Add(libraryPicker);
            #endregion
            #region Catalog Picker
            LibraryTableActionDialogViewSpec catalogPicker = new LibraryTableActionDialogViewSpec()
            {
                Label = "Choose Catalog",
                Name = "CatalogPicker",
                FormType = StandardFormType.Question,
                FormSizeType = StandardFormSizeType.Large,
                FormButtonType = StandardFormButtonType.CancelOk
            };
            commonDialogContainer.Add(catalogPicker);
            #endregion

            #region "Message View"
            // The message view is a Large, centered Question form with no buttons, unlike the two
            // pickers above.
            MessageItemViewSpec messageView = new MessageItemViewSpec()
            {
                Label = "View Message",
                Name = "MessageView",
                FormSizeType = StandardFormSizeType.Large,
                FormType = StandardFormType.Question,
                WindowStartCentered = true,
                FormButtonType = StandardFormButtonType.NoButton
            };
            commonDialogContainer.Add(messageView);
            #endregion
            #region RSF Info
            // The key for this dialog contains spaces ("RSF Status Dialog"), so anything looking
            // it up must use that exact string.
            m_rsfInfoDialog = new RSFInfoDialogViewSpec();
            commonDialogContainer.Add("RSF Status Dialog", m_rsfInfoDialog);
            #endregion RSF Info


            // The system returned here is already registered with the application and fully built.
            return dialogs;
        }

    }
}

/*
 * Builds the application's main menu bar: File, Edit, View, Simulation and Help menus with their
 * items, separators and keyboard shortcut text. buildSpec registers this spec for the
 * package-modified and end-busy data items and then fills the menus. The static helpers create
 * each item, add it to its parent and attach one command that the item triggers. Most commands are
 * addressed by path strings under the common Commands or Dialogs container. Per-item AvailableWhen
 * and CheckedWhen callbacks decide enablement and check marks from the live context. The Save
 * item's enabled state is driven by command events, and the Debug item's visibility is set on each
 * reset.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Graphics.Commands;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.Specs;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Utils;

using Welvoro.Graphics.Base;

using Welvoro.CoolSim.Actions;
using Welvoro.CoolSim.Commands;
using Welvoro.CoolSim.Comms;

namespace Welvoro.CoolSim.Specs
{
    public class CoolSimMenuStripViewSpec : MenuStripViewSpec
    {
        /// <summary>
        /// Prefix for command target paths; runCommand and the typed commands append a command
        /// name, so "CmdSave" resolves to
        /// "$(CurrentApplication)/Commands/[0]/CommonCommands/CmdSave".
        /// </summary>
        const string c_commands = "$(CurrentApplication)/Commands/[0]/CommonCommands/";
        /// <summary>
        /// Prefix for dialog target paths used by activateDialog and the Help menu's
        /// ActionActivateSpec items.
        /// </summary>
        const string c_dialogs = "$(CurrentApplication)/Dialogs/[0]/CommonDialogs/";

        /// <summary>
        /// Assigned in buildHelpMenu; reset toggles its visibility, so buildSpec must have run
        /// before any reset.
        /// </summary>
        MenuItemViewSpec m_debugMenu;
        /// <summary>
        /// Assigned in buildFileMenu and starts disabled; HandleCommandEvent writes its Enabled
        /// state, so it is null until buildSpec has run.
        /// </summary>
        MenuItemViewSpec m_saveMenu;

        /// <summary>
        /// The empty override means activating this spec runs no base activation logic and does not
        /// recurse into children.
        /// </summary>
        public override void Activate(ICommContext context, bool recurse)
        {
        }

        /// <summary>
        /// Updates the Save item's enabled state on package modification or end-of-busy events,
        /// then always forwards every event to the base handler. Save is enabled only when the
        /// package can be modified and is either modified or post-modified. For example, CanModify
        /// true, IsModified false and IsPostModified true gives Enabled true, while CanModify false
        /// gives false whatever the flags are. When no package is found, Save keeps its previous
        /// state.
        /// </summary>
        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            if (args.CommandName == "Package.IsModified")
            {
                // The event data must hold a string "PackageId"; any other shape throws a cast or
                // key exception here.
                IPackageComm package = GuidComm.GetGuid<IPackageComm>((string)args.Data["PackageId"], args.Context);
                // A package id that does not resolve to an IPackageComm leaves the menu unchanged.
                if (package != null)
                {
                    if (package.CanModify)
                    {
                        m_saveMenu.Enabled = package.IsModified || package.IsPostModified;
                        // MinimalReset is called after the Enabled write so that the item picks up
                        // the new state. RefreshValues and PerformLayout then refresh and re-lay
                        // out the whole strip.
                        m_saveMenu.MinimalReset(args.Context, true);
                    }
                    else
                    {
                        m_saveMenu.Enabled = false;
                        m_saveMenu.MinimalReset(args.Context, true);
                    }
                    RefreshValues(args.Context, true);
                    PerformLayout(args.Context, true);
                }
            }
            else if (args.CommandName == "EndAllBusy")
            {
                // Unlike the modified branch, this branch reads the context's current package
                // rather than an id from the event data.
                IPackageComm package = args.Context.CurrentPackage;
                if (package != null)
                {
                    if (package.CanModify)
                    {
                        m_saveMenu.Enabled = package.IsModified || package.IsPostModified;
                        m_saveMenu.MinimalReset(args.Context, true);
                    }
                    else
                    {
                        m_saveMenu.Enabled = false;
                        m_saveMenu.MinimalReset(args.Context, true);
                    }
                    RefreshValues(args.Context, true);
                    PerformLayout(args.Context, true);
                }
            }

            // The base handler runs after the Save update for every command name, including ones
            // this override ignores.
            base.HandleCommandEvent(sender, args);
        }

        /// <summary>
        /// Calls base.reset first, then shows the Debug item only when the application runs in
        /// debug mode.
        /// </summary>
        protected override void reset(ICommContext context)
        {
            base.reset(context);

            bool isDebug = context.CurrentApplication.IsRunningInDebugMode(context);
            // The property is written only when the state differs, which avoids a redundant change
            // on every reset.
            if (m_debugMenu.Visible != isDebug)
            {
                m_debugMenu.Visible = isDebug;
            }
        }

        protected override void refreshValues(ICommContext context)
        {
            base.refreshValues(context);
        }


        /// <summary>
        /// Registers this spec, by GUID and under "MainMenu", for two data items so that the
        /// related command events reach it. It then builds the five menus. Each builder adds its
        /// top-level menu to this spec, so the menus are added in call order: File, Edit, View,
        /// Simulation, Help.
        /// </summary>
        protected override void buildSpec(ICommContext context)
        {
            IDataSystem ds = context.CurrentApplication.GetDataSystem(context);
            ds.AddDataItem("Package.IsModified", "MainMenu", GUID, context);
            ds.AddDataItem("Application.EndAllBusy", "MainMenu", GUID, context);
            
            // Beta mode is read once here. It fixes which optional items exist for the life of the
            // built spec and is not re-evaluated on reset.
            bool beta = context.CurrentApplication.IsRunningInBetaMode(context);

            buildFileMenu(beta);
            buildEditMenu(beta);
            buildViewMenu();
            buildSimulationMenu();
            buildHelpMenu();
        }

        /// <summary>
        /// In beta mode the Import submenu gains a Multiple Objects item, and a separate Export
        /// submenu holds the report, model and energy exports. Otherwise only the report export
        /// appears, as a single item directly in File.
        /// </summary>
        void buildFileMenu(bool beta)
        {
            MenuItemViewSpec fileMenu = menu(this, "FileMenu", "&File");
            item(fileMenu, "NewMenuItem", "&New", "Ctrl+N", runCommand("CmdNew"));
            item(fileMenu, "OpenProjectMenuItem", "&Open...", "Ctrl+O", activateDialog("OpenDialog"));
            // The recent-projects entry is a specialised view spec added directly, not created
            // through the item helper, so it carries no command trigger or shortcut text.
            var recentMenu = new RecentProjectsMenuItemViewSpec
            {
                Name = "RecentMenuItem", Label = "Open &Recent"
            };
            fileMenu.Add(recentMenu);
            separator(fileMenu, "SaveSeparator");
            m_saveMenu = item(fileMenu, "SaveMenuItem", "&Save", "Ctrl+S", runCommand("CmdSave"));
            // Save starts disabled and is only enabled later, by HandleCommandEvent.
            m_saveMenu.Enabled = false;
            item(fileMenu, "SaveAsMenuItem", "Save &As...", null, activateDialog("SaveAsDialog"));
            separator(fileMenu, "ImportSeparator");
            MenuItemViewSpec importMenu = menu(fileMenu, "ImportMenuItem", "&Import");
            item(importMenu, "ImportLegacyMenuItem", "&Legacy Project...", null, activateDialog("ImportDialog"));
            // These import items use typed command objects whose TargetPaths are built from
            // c_commands. They set no TriggerCommands, unlike the runCommand helper.
            item(importMenu, "ImportXMLObjectsMenuItem", "&Object...", null, new ImportComponentCommand { TargetPaths = c_commands + "ImportComponent" });
            item(importMenu, "ImportCSVMenuItem", "Rack &Heat Loads (CSV)...", null, new ImportCSVCommand { TargetPaths = c_commands + "ImportCSV" });
            item(importMenu, "ImportFromAutoCool", "From &AutoCAD...", null, new AutoCoolImportCommand { TargetPaths = c_commands + "ImportAutoolComponent" });
            if (beta)
            {
                item(importMenu, "ImportObjectsMenuItem", "&Multiple Objects...", null, runCommand("ImportObjects"));
                MenuItemViewSpec exportMenu = menu(fileMenu, "ExportMenuItem", "&Export");
                item(exportMenu, "ExportCSRCommand", "&CoolSim Report...", null, runCommand("ExportCSRCommand"));
                item(exportMenu, "ExportReportCommand", "&Report...", null, runCommand("ExportReportCommand"));
                item(exportMenu, "IntegrateReport", "&Integrate Report...", null, runCommand("IntegrateReportCommand"));
                separator(exportMenu, "AirpakSeparator");
                item(exportMenu, "ExportForAirpack", "Model for &Airpak...", null, runCommand("ExportForAirpack"));
                item(exportMenu, "ExportToAirpack", "Model and &Open in Airpak...", null, runCommand("Export To Airpack And Launch Airpack"));
                item(exportMenu, "ExportEnergyParaItem", "&Energy Parameters...", null, new ExportEnergyParaCommand { TargetPaths = c_commands + "ExportEnergyPara" });
            }
            else
            {
                item(fileMenu, "ExportCSRCommand", "&Export CoolSim Report...", null, runCommand("ExportCSRCommand"));
            }
            separator(fileMenu, "ViewImageSeparator");
            viewportItem(fileMenu, "SaveViewImageMenuItem", "Save &View as Image...", "Save Image");
            viewportItem(fileMenu, "PrintViewMenuItem", "&Print View...", "Print");
            separator(fileMenu, "FilesSeparator");
            item(fileMenu, "OpenBackupsCommand", "Open &Backup Folder", null, runCommand("OpenBackupsCommand"));
            separator(fileMenu, "ExitSeparator");
            item(fileMenu, "ExitMenuItem", "E&xit", "Alt+F4", runCommand("CmdExit"));
        }

        /// <summary>
        /// Builds the Edit menu. Undo and Redo are available only when the recycle library holds at
        /// least one snapshot of the matching kind. Copy, Duplicate, Delete, Group and Ungroup need
        /// a graphics selection, and Paste needs clipboard text that parses as GUIDs. The Align and
        /// Close Gaps submenus get one item per entry in the AlignAndCloseGapCommand choice lists.
        /// </summary>
        void buildEditMenu(bool beta)
        {
            MenuItemViewSpec editMenu = menu(this, "EditMenu", "&Edit");
            var editUndo = item(editMenu, "UndoMenu", "&Undo", "Ctrl+Z", new UndoCommand { Name = "Undo", DataPath = "$(CurrentPackage)" });
            editUndo.AvailableWhen = (c) =>
            {
                return c.CurrentApplication.GetRecycleLibrary().UndoSnapShots.Count > 0;
            };
            var editRedo = item(editMenu, "RedoMenu", "&Redo", "Ctrl+Y", new RedoCommand { Name = "RedoCommand", DataPath = "$(CurrentPackage)" });
            editRedo.AvailableWhen = (c) =>
            {
                return c.CurrentApplication.GetRecycleLibrary().RedoSnapShots.Count > 0;
            };
            separator(editMenu, "ClipboardSeparator");
            var editCopy = item(editMenu, "CopyMenuItem", "&Copy", "Ctrl+C", new CopyObjectsToClipboard() { Name = "CopySelectedObjects" });
            editCopy.AvailableWhen = hasSelection;
            var editPaste = item(editMenu, "PasteMenuItem", "&Paste", "Ctrl+V", new PasteObjects() { Name = "PasteObjects" });
            editPaste.AvailableWhen = hasCopiedObjects;
            var editDuplicate = item(editMenu, "DuplicateMenuItem", "D&uplicate", "Ctrl+D", new DuplicateSelectedObjects() { Name = "DuplicateSelectedObjects" });
            editDuplicate.AvailableWhen = hasSelection;
            var editDelete = item(editMenu, "DeleteMenuItem", "&Delete", "Del", new DeleteSelectedObjectsCommand() { Name = "DeleteSelectedObjects" });
            editDelete.AvailableWhen = hasSelection;
            separator(editMenu, "GroupSeparator");
            var groupMenu = item(editMenu, "GroupMenuItem", "&Group", "Ctrl+G", new GroupObjectsCommand() { Name = "GroupObjects" });
            groupMenu.AvailableWhen = hasSelection;
            var ungroupMenu = item(editMenu, "UngroupMenuItem", "U&ngroup", "Ctrl+U", new UngroupObjectsCommand() { Name = "UngroupObjects" });
            ungroupMenu.AvailableWhen = hasSelection;
            MenuItemViewSpec alignMenu = menu(editMenu, "AlignMenu", "&Align");
            alignMenu.AvailableWhen = AlignAndCloseGapCommand.CanArrange;
            // Each choice is a (label, face) tuple. The item name embeds the face, so a face whose
            // ToString is "Left" yields "AlignLeftMenuItem".
            foreach (var choice in AlignAndCloseGapCommand.AlignChoices)
            {
                string label = choice.Item1;
                AlignFaces face = choice.Item2;
                item(alignMenu, "Align" + face.ToString() + "MenuItem", label, null, new ActionArrangeSelection() { Operation = AlignAndCloseGapCommand.OperationType.Align, AlignAlong = face });
            }
            MenuItemViewSpec closeGapsMenu = menu(editMenu, "CloseGapsMenu", "C&lose Gaps");
            closeGapsMenu.AvailableWhen = AlignAndCloseGapCommand.CanArrange;
            // Each choice is a (label, axis) tuple, and the item name embeds the axis name in the
            // same way as the Align items.
            foreach (var choice in AlignAndCloseGapCommand.CloseGapChoices)
            {
                string label = choice.Item1;
                Comm.Graphics.Interfaces.AxisDirection axis = choice.Item2;
                item(closeGapsMenu, "CloseGaps" + axis.ToString() + "MenuItem", label, null, new ActionArrangeSelection() { Operation = AlignAndCloseGapCommand.OperationType.CloseGaps, AlongAxis = axis });
            }
            separator(editMenu, "ModelSeparator");
            item(editMenu, "ModelDescMenuItem", "Model D&escription...", null, new ModelDescriptionCommand { TargetPaths = c_commands + "ModelDescription" });
            // The energy calculation item exists only in beta mode.
            if (beta)
            {
                item(editMenu, "EnergyMenuItem", "Energy &Calculation...", null, runCommand("EnergyCalculation"));
            }
            separator(editMenu, "preferences seperator");
            item(editMenu, "OptionsMenuItem", "&Options...", null, activateDialog("PreferenceDialog"));
        }

        /// <summary>
        /// Builds the View menu. Toolbar-backed items are available only when their toolbar button
        /// can be pressed, and viewport-backed items only when their viewport button can. Toggle
        /// items show a check mark from the current toggle state, queried by the same button name
        /// that the item presses. Split View is enabled through the "TwoWindowsVertical" toolbar
        /// button and checked while the view is split.
        /// </summary>
        void buildViewMenu()
        {
            MenuItemViewSpec viewMenu = menu(this, "ViewMenu", "&View");
            item(viewMenu, "ModelTreeMenuItem", "Model &Tree", "Ctrl+T", new ModelTreeCommand { Name = "ModelTree" });
            toolbarItem(viewMenu, "LibraryMenuItem", "&Library", "Libraries");
            separator(viewMenu, "ToolsSeparator");
            toolbarItem(viewMenu, "PowerViewMenuItem", "&Power View", "PowerView").CheckedWhen = (c) =>
            {
                return RackRowContainer.IsPowerViewOn(c);
            };
            toolbarItem(viewMenu, "SmartMeasureMenuItem", "&Smart Measure", "Smart Measure");
            separator(viewMenu, "CameraSeparator");
            viewportItem(viewMenu, "HomeViewMenuItem", "&Home View", "Home Position");
            viewportItem(viewMenu, "FitViewMenuItem", "Fit to &Window", "Fit to Window");
            MenuItemViewSpec standardViews = menu(viewMenu, "StandardViewsMenuItem", "Standard &Views");
            standardViewItem(standardViews, "&Top", "Top");
            standardViewItem(standardViews, "&Bottom", "Bottom");
            standardViewItem(standardViews, "&Front", "Front");
            standardViewItem(standardViews, "B&ack", "Back");
            standardViewItem(standardViews, "&Left", "Left");
            standardViewItem(standardViews, "&Right", "Right");
            separator(standardViews, "Standard3DSeparator");
            standardViewItem(standardViews, "&3D View", "Perspective");
            separator(viewMenu, "DisplaySeparator");
            viewportItem(viewMenu, "PerspectiveMenuItem", "P&erspective", "Toggle Perspective").CheckedWhen = (c) =>
            {
                return ActionPressViewportButton.IsChecked(c.CurrentApplication, "Toggle Perspective");
            };
            viewportItem(viewMenu, "LightingMenuItem", "Li&ghting", "Toggle Lighting").CheckedWhen = (c) =>
            {
                return ActionPressViewportButton.IsChecked(c.CurrentApplication, "Toggle Lighting");
            };
            viewportItem(viewMenu, "ShadowsMenuItem", "Sh&adows", "Toggle Shadows").CheckedWhen = (c) =>
            {
                return ActionPressViewportButton.IsChecked(c.CurrentApplication, "Toggle Shadows");
            };
            viewportItem(viewMenu, "ObjectNamesMenuItem", "Object &Names", "Toggle Text Display").CheckedWhen = (c) =>
            {
                return ActionPressViewportButton.IsChecked(c.CurrentApplication, "Toggle Text Display");
            };
            separator(viewMenu, "LayoutSeparator");
            var splitViewMenu = item(viewMenu, "SplitViewMenuItem", "Spl&it View", null, new ActionToggleSplitView());
            splitViewMenu.AvailableWhen = (c) => ActionPressToolbarButton.CanPress(c.CurrentApplication, "TwoWindowsVertical");
            splitViewMenu.CheckedWhen = (c) => ActionToggleSplitView.IsSplit(c.CurrentApplication);
        }
        
        /// <summary>
        /// Builds the Simulation menu. The last two items use ActionRunCommand with CommandKey
        /// "PostActivate" rather than the runCommand helper, which sets TriggerCommands instead.
        /// </summary>
        void buildSimulationMenu()
        {
            MenuItemViewSpec simulationMenu = menu(this, "SimulationMenu", "&Simulation");
            toolbarItem(simulationMenu, "PreSimulationReportMenuItem", "&Pre-Simulation Report", "PreSimulationReport");
            item(simulationMenu, "AdvPostMenuItem", "P&lot Setup...", null, runCommand("AdvPostProcessing"));
            separator(simulationMenu, "RunSeparator");
            toolbarItem(simulationMenu, "RunJobMenuItem", "&Run Simulation...", "Run Job");
            toolbarItem(simulationMenu, "ViewReportMenuItem", "&Status Report...", "View Report");
            separator(simulationMenu, "StudiesSeparator");
            item(simulationMenu, "CracFailureAnalysisMenuItem", "&CRAC Parameter Variation...", null, new ActionRunCommand { TargetPaths = c_commands + "CracFailureAnalysis", CommandKey="PostActivate" });
            item(simulationMenu, "AttachDetachSensorsMenuItem", "S&ensor Connections...", null, new ActionRunCommand { TargetPaths = c_commands + "SensorConnectionEditor", CommandKey = "PostActivate" });
        }

        void buildHelpMenu()
        {
            MenuItemViewSpec helpMenu = menu(this, "HelpMenu", "&Help");
            item(helpMenu, "Help1MenuItem", "&Quick Reference", null, runCommand("OpenQuickReference"));
            item(helpMenu, "AutoCoolHelpMenuItem", "&AutoCAD Quick Reference", null, runCommand("OpenCoolsimForAutocadQuickReference"));
            item(helpMenu, "KeyboardShortcutsMenuItem", "&Keyboard Shortcuts", "Ctrl+H", new ActionShowKeyboardShortcuts());
            separator(helpMenu, "SupportSeparator");
            item(helpMenu, "Online Help", "Online &Training and Support", null, runCommand("OpenOnlineHelp"));
            item(helpMenu, "Email Support", "&Email Support", null, runCommand("EmailSupport"));
            separator(helpMenu, "Separator7");
            item(helpMenu, "WhatsNewDialogMenuItem", "&What's New", null, new ActionActivateSpec { TargetPaths = c_dialogs + "WelcomeDialog" });
            item(helpMenu, "AboutDialogMenuItem", "A&bout CoolSim", null, new ActionActivateSpec { TargetPaths = c_dialogs + "AboutDialog" });
            m_debugMenu = item(helpMenu, "DebugDialogMenuItem", "&Debug", null, new ActionActivateSpec { TargetPaths = c_dialogs + "DebugDialog" });
            m_debugMenu.Visible = false;
        }
        
        /// <summary>
        /// Returns true as soon as any list in the root document's "Graphics" selections is
        /// non-empty. A missing root document or missing selections gives false, and so do
        /// selections whose lists are all empty.
        /// </summary>
        static bool hasSelection(ICommContext context)
        {          
            var selections = context.CurrentRootDocument?.GetSelections("Graphics", context);
            if (selections == null)
            {
                return false;
            }
            foreach (var list in selections.Values)
            {
                if (list.Count > 0)
                {
                    return true;
                }
            }
            return false;
        }
                
        /// <summary>
        /// Decides Paste availability from the clipboard text. Blank text gives false, and the text
        /// is otherwise valid only when every comma-separated part, once trimmed, parses as a GUID.
        /// For example, two GUIDs separated by ", " give true, but if any part fails to parse the
        /// result is false. When the clipboard throws ExternalException, the item is left
        /// available.
        /// </summary>
        static bool hasCopiedObjects(ICommContext context)
        {
            string text;
            try
            {
                // Clipboard.GetText accesses the Windows clipboard and can throw ExternalException
                // when the clipboard cannot be read.
                text = Clipboard.GetText();
            }
            catch (System.Runtime.InteropServices.ExternalException)
            {
                //  Cannot enable or disable the paste command: clipboard does not respond
                return true;
            }
            if (string.IsNullOrWhiteSpace(text))
            {
                return false;            
            }
            //  See if all items are guid strings            
            foreach (var item in StringUtilities.SplitByComma(text))
            {
                Guid guid;
                if (!Guid.TryParse(item.Trim(), out guid))
                {
                    return false;
                }
            }
            return true;
        }
        
        /// <summary>
        /// Creates a named, labelled menu entry and adds it to the parent before returning it.
        /// Every item and submenu in this class is therefore attached as soon as it is created.
        /// </summary>
        static MenuItemViewSpec menu(IContainerComm parent, string name, string label)
        {
            MenuItemViewSpec menu = new MenuItemViewSpec()
            {
                Name = name,
                Label = label,
            };
            parent.Add(menu);
            return menu;
        }

        /// <summary>
        /// Builds an entry through menu, so it is already added to the parent, then sets the
        /// shortcut display text (null leaves it unset) and attaches the single command that the
        /// item triggers.
        /// </summary>
        static MenuItemViewSpec item(IContainerComm parent, string name, string label, string shortcut, ICommandBase command)
        {
            MenuItemViewSpec item = menu(parent, name, label);
            item.ShortcutText = shortcut;
            item.AddCheckedTrigger(new List<ICommandBase>() { command });
            return item;
        }
     
        /// <summary>
        /// The lambda captures buttonName, so availability is always checked against the same
        /// toolbar button that the item presses.
        /// </summary>
        static MenuItemViewSpec toolbarItem(IContainerComm parent, string name, string label, string buttonName)
        {
            var item = CoolSimMenuStripViewSpec.item(parent, name, label, null, new ActionPressToolbarButton
            {
                ButtonName = buttonName
            });
            item.AvailableWhen = (c) =>
            {
                return ActionPressToolbarButton.CanPress(c.CurrentApplication, buttonName);
            };
            return item;
        }

        /// <summary>
        /// Same pattern as toolbarItem, but for viewport buttons; the captured buttonName is used
        /// for both the action and the availability check.
        /// </summary>
        static MenuItemViewSpec viewportItem(IContainerComm parent, string name, string label, string buttonName)
        {
            var item = CoolSimMenuStripViewSpec.item(parent, name, label, null, new ActionPressViewportButton()
            {
                ButtonName = buttonName                
            });
            item.AvailableWhen = (c) =>
            {
                return ActionPressViewportButton.CanPress(c.CurrentApplication, buttonName);
            };
            return item;
        }

        /// <summary>
        /// The item name is derived from the view name, so "Top" gives "TopViewMenuItem".
        /// Availability checks the generic "View" viewport button, not the individual view, so all
        /// standard views are enabled or disabled together.
        /// </summary>
        static void standardViewItem(IContainerComm parent, string label, string viewName)
        {
            MenuItemViewSpec item = CoolSimMenuStripViewSpec.item(parent, viewName + "ViewMenuItem", label, null, new ActionPressViewportButton()
            {
                ViewName = viewName
            });
            item.AvailableWhen = (c) => ActionPressViewportButton.CanPress(c.CurrentApplication, "View");
        }

        static void separator(IContainerComm parent, string name)
        {
            SeparatorViewSpec separator = new SeparatorViewSpec
            {
                Name = name
            };
            parent.Add(separator);
        }

        /// <summary>
        /// Wraps a command name into an ActionRunCommand targeting c_commands plus that name,
        /// triggered on "PostActivate".
        /// </summary>
        static ActionRunCommand runCommand(string name)
        {
            return new ActionRunCommand
            {
                TargetPaths = c_commands + name,
                TriggerCommands = "PostActivate"
            };
        }

        /// <summary>
        /// Wraps a dialog name into an ActionActivateSpec targeting c_dialogs plus that name,
        /// triggered on "PostActivate".
        /// </summary>
        static ActionActivateSpec activateDialog(string name)
        {
            return new ActionActivateSpec
            {
                TargetPaths = c_dialogs + name,
                TriggerCommands = "PostActivate"
            };
        }
    }
}

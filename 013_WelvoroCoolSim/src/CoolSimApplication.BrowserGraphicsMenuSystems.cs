/*
 * Builds three GUI spec systems (a browser panel with Overview and Search tabs, a graphics panel
 * holding the main design view, and a menu system with a base context menu) and provides editor
 * lookup and dialog add/remove on the dialogs system. Each Create method makes a GuiSpecSystem
 * with ManualSetup set, hangs view specs under its Root through a keyed link or proxy node, and
 * registers the system with the current application. The browser method keeps its tabs and
 * overview tree in m_browserTabs and m_overviewTree and wires event triggers whose child actions
 * run a script or activate a spec. The lookup and add/remove methods all work on m_dialogs.Root,
 * so m_dialogs must be set before any of them is called.
 */
using System;
using System.Collections.Generic;

using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Graphics.Interfaces;

using Welvoro.CoolSim.Specs;

namespace Welvoro.CoolSim
{
    public partial class CoolSimApplication : MainApplicationComm, IEngineHolder
    {

        /// <summary>
        /// Builds Root, then the "BrowserLink" link root, then the tabs docked to fill with the tab
        /// strip at the bottom, then an Overview tab holding a multi-column tree and a Search tab
        /// holding the search view. The fields m_browserTabs and m_overviewTree are overwritten on
        /// each call, so after a second call they point at the newer system's specs.
        /// </summary>
        public virtual IGuiSpecSystem CreateBrowserPanelSystem(ICommContext context)
        {

            var a_application = context.CurrentApplication;

            var a_browserPanelSystem = (IGuiSpecSystem) new GuiSpecSystem() { ManualSetup = true, Name = "Browser" };

            //Root node of the System
            var a_systemRoot = a_browserPanelSystem.Root;

            var a_browserContent = new LinkRootViewSpec();

            a_systemRoot.Add("BrowserLink", a_browserContent);

            m_browserTabs = new TabsViewSpec() { Name = "Browser Tabs", ShowTabsAtBottom = true, Dock = AlignmentTypes.DockFill };

            a_browserContent.Add(m_browserTabs);

            // The Rules value "Rebuild" is the same string as the Name of the ActionRunRule
            // attached to this tab below.
            var a_overviewTab = new TabViewSpec() { Name = "Overview", Label = "Overview", Rules = "Rebuild", RuleKeys = "Overview Tab", PassEventsToActions = true };

            m_browserTabs.Add(a_overviewTab);

            string a_overviewTreeName = "Overview Tree";

            // The name is kept in a local so the tree's Name and RuleKeys stay identical.
            m_overviewTree = new MultiColumnTreeViewSpec() { Name = a_overviewTreeName, RuleKeys = a_overviewTreeName, Dock = AlignmentTypes.DockFill };

            a_overviewTab.Add(m_overviewTree);

            // The graphics engine sends InvalidateGraphicsView after objects are added, removed,
            // undone or opened; the tab passes it to this trigger, which runs the tab's tree
            // script again.
            a_application.GetDataSystem(context).AddDataItem("Graphics.InvalidateGraphicsView", "Overview", a_overviewTab.GUID, context);
            var rebuildEventTrigger = new ActionHandleEventTrigger() { Name = "Rebuild On Events", EventNames = "InvalidateGraphicsView" };
            a_overviewTab.Add(rebuildEventTrigger);
            // The rule targets the Overview tab's GUID rather than the tree, and its ScriptComm
            // runs on the "GUI" script engine as soon as the action fires.
            var rebuildTree = new ActionRunRule() { Name = "Rebuild", TargetPaths = a_overviewTab.GUID };
            rebuildEventTrigger.Add(rebuildTree);
            rebuildTree.Add(new Welvoro.Comm.Atoms.ScriptComm() { Name = "OverviewTree", ScriptEngineName = "GUI", ExecuteImmediately = true, UseScriptEntry = true });
            // A row picked in the tree selects its object, through the same script.
            var selectEventTrigger = new ActionHandleEventTrigger() { Name = "Select On Events", EventNames = "Selected" };
            m_overviewTree.Add(selectEventTrigger);
            // This action also targets the tab's GUID, not the tree, and its script has the same
            // name, "OverviewTree", as the rebuild script. The two actions differ only in Name:
            // "Selected" here and "Rebuild" above.
            var selectObject = new ActionRunRule() { Name = "Selected", TargetPaths = a_overviewTab.GUID };
            selectEventTrigger.Add(selectObject);
            selectObject.Add(new Welvoro.Comm.Atoms.ScriptComm() { Name = "OverviewTree", ScriptEngineName = "GUI", ExecuteImmediately = true, UseScriptEntry = true });

            var a_searchTab = new TabViewSpec() { Name = "Search", Label = "Search", PassEventsToActions = true };

            m_browserTabs.Add(a_searchTab);

            // BuddyId is set to this application object's GUID.
            var mainSearch = new CoolSimSearchViewSpec() { Name = "Main Search", BuddyId = GUID, Rules = "Activate", RuleKeys = "Main Search" };

            a_searchTab.Add(mainSearch);

            // The trigger sits on the Search tab and listens for the MainSearch event. Its child
            // action then activates the search view below, so raising that event from elsewhere
            // brings the search forward.
            // The search view sends MainSearch to the listeners of that name, the tab among them.
            a_application.GetDataSystem(context).AddDataItem("MainSearch", "Search", a_searchTab.GUID, context);
            var activateEventTrigger = new ActionHandleEventTrigger() { Name = "Activate On Events",EventNames = "MainSearch"};
            a_searchTab.Add(activateEventTrigger);

            // The activation is aimed at the search view's GUID, so only that view is brought
            // forward, not the whole tab.
            activateEventTrigger.Add(new ActionActivateSpec() { TargetPaths = mainSearch.GUID });


            //Add newly crated system to application
            a_application.AddSystem(a_browserPanelSystem);

            // Unlike the graphics and menu methods, this one calls AddSystem only after the whole
            // tree is built.
            return a_browserPanelSystem;
        }

        /// <summary>
        /// Registers the system first and then links Root to "MainGraphicsLink", then to a filling
        /// "Design" tab, then to a filling CoolSimGraphicsWinManViewSpec. No field keeps these
        /// specs, so callers reach them only through the returned system.
        /// </summary>
        public virtual IGuiSpecSystem CreateGraphicsSystem(ICommContext context)
        {
            var a_application = context.CurrentApplication;
            var graphicsSystem = (IGuiSpecSystem) new GuiSpecSystem() { ManualSetup = true, Name = "Graphics" };
            var a_systemRoot = graphicsSystem.Root;

            //Add newly crated system to application
            a_application.AddSystem(graphicsSystem);

            //Add graphics panel/s
            var a_graphicsPage = new LinkRootViewSpec();
            a_systemRoot.Add("MainGraphicsLink", a_graphicsPage);

            var mainTab = new TabViewSpec() { Name = "Design", Label = "Design", Dock = AlignmentTypes.DockFill};
            a_graphicsPage.Add(mainTab);
            var mainGraphics = new CoolSimGraphicsWinManViewSpec() { Name = "Main Graphics", Dock = AlignmentTypes.DockFill };
            mainTab.Add(mainGraphics);

            return graphicsSystem;
        }

        /// <summary>
        /// Registers the system first, then hangs two NullProxyViewSpec nodes under the keys
        /// "CommonMenus" and "ObjectMenus". The base context menu and its items go under
        /// CommonMenus.
        /// </summary>
        public virtual IGuiSpecSystem CreateMenuSystem(ICommContext context)
        {
            var a_application = context.CurrentApplication;
            // spec for creating a new menu system that has to be added to the application
            var a_menuSystem = (IGuiSpecSystem) new GuiSpecSystem() { ManualSetup = true, Name = "Menus" };

            //Add newly crated system to application
            a_application.AddSystem(a_menuSystem);

            //Root node of the System
            var a_systemRoot = a_menuSystem.Root;

            var a_commonMenus = new NullProxyViewSpec();
            a_menuSystem.Root.Add("CommonMenus", a_commonMenus);

            var a_objectMenus = new NullProxyViewSpec();
            a_menuSystem.Root.Add("ObjectMenus", a_objectMenus);

            //the base context menu
            var a_mainContextMenu = new ContextMenuViewSpec() { Name = "BaseContextMenu", Manual = false };
            a_commonMenus.Add(a_mainContextMenu);

            // The Save label passes through Tr with the context before it is shown.
            var a_saveCtxMenuItem = new MenuItemViewSpec() { Name = "SaveMenuItem", Label = Tr("Save", context) };
            a_mainContextMenu.Add(a_saveCtxMenuItem);
            var a_saveCtxCommand = new ActionActivateSpec() { TargetPaths = "$(CurrentApplication)/Dialogs/[0]/CommonDialogs/SaveDialog" };
            a_saveCtxMenuItem.AddCheckedTrigger(new List<ICommandBase> { a_saveCtxCommand });

            var a_openCtxMenuItem = new MenuItemViewSpec() { Name = "OpenMenuItem", Label = "Open" };
            a_mainContextMenu.Add(a_openCtxMenuItem);
            var a_openMenuCommand = new ActionActivateSpec() { TargetPaths = "$(CurrentApplication)/Dialogs/[0]/CommonDialogs/OpenDialog" };
            a_openCtxMenuItem.AddCheckedTrigger(new List<ICommandBase> { a_openMenuCommand });

            var a_importCtxMenuItem = new MenuItemViewSpec() { Name = "ImportMenuItem", Label = "Import" };
            a_mainContextMenu.Add(a_importCtxMenuItem);
            var a_importCtxCommand = new ActionActivateSpec() { TargetPaths = "$(CurrentApplication)/Dialogs/[0]/CommonDialogs/ImportDialog" };
            a_importCtxMenuItem.AddCheckedTrigger(new List<ICommandBase> { a_importCtxCommand });

            var a_debugDialogMenuItem = new MenuItemViewSpec() { Name = "DebugDialogMenuItem", Label = "Debug" };
            a_mainContextMenu.Add(a_debugDialogMenuItem);
            var a_debugDialogCommand = new ActionActivateSpec() { TargetPaths = "$(CurrentApplication)/Dialogs/[0]/CommonDialogs/DebugDialog" };
            a_debugDialogMenuItem.AddCheckedTrigger(new List<ICommandBase> { a_debugDialogCommand });

            var a_aboutDialogMenuItem = new MenuItemViewSpec() { Name = "AboutDialogMenuItem", Label = "About" };
            a_mainContextMenu.Add(a_aboutDialogMenuItem);
            var a_aboutDialogCommand = new ActionActivateSpec() { TargetPaths = "$(CurrentApplication)/Dialogs/[0]/CommonDialogs/AboutDialog" };
            a_aboutDialogMenuItem.AddCheckedTrigger(new List<ICommandBase> { a_aboutDialogCommand });

            var a_whatsNewMenuItem = new MenuItemViewSpec() { Name = "WhatsNewMenuItem", Label = "What's New?" };
            a_mainContextMenu.Add(a_whatsNewMenuItem);
            // The "What's New?" item activates WelcomeDialog, not a dialog named after the item.
            var a_whatsNewCommand = new ActionActivateSpec() { TargetPaths = "$(CurrentApplication)/Dialogs/[0]/CommonDialogs/WelcomeDialog" };
            a_whatsNewMenuItem.AddCheckedTrigger(new List<ICommandBase> { a_whatsNewCommand });

            // if is running in alpha mode, add check for updates menu item
            if (IsRunningInAlphaMode(context))
            {
                // This item exists only when IsRunningInAlphaMode returns true, and it is then the
                // last entry in the menu.
                var a_checkForUpdatesMenuItem = new MenuItemViewSpec() { Name = "CheckForUpdates", Label = Tr("Check For Updates", context) };
                a_mainContextMenu.Add(a_checkForUpdatesMenuItem);
                var a_checkForUpdatesCommand = new ActionActivateSpec() { TargetPaths = "$(CurrentApplication)/Dialogs/[0]/CommonDialogs/CheckForUpdatesDialog" };
                a_checkForUpdatesMenuItem.AddCheckedTrigger(new List<ICommandBase> { a_checkForUpdatesCommand });
            }


            // The system was already registered at the top of the method, so the caller only gets
            // the reference back.
            return a_menuSystem;
        }

        /// <summary>
        /// Scans the EditorViewSpec children of m_dialogs.Root and returns true at the first whose
        /// DataPath equals dataId under ordinal, case-sensitive string ==. A null dataId matches an
        /// editor whose DataPath is null, and an empty dialogs root gives false.
        /// </summary>
        public bool DoesEditorExist(string dataId)
        {
            var editors = m_dialogs.Root.GetCommChildren<EditorViewSpec>(false);
            foreach (var editor in editors)
            {
                if (editor.DataPath == dataId)
                {
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Uses the same scan and comparison as DoesEditorExist but returns the first matching
        /// editor, or null if none matches. When several editors share a DataPath, the first in
        /// enumeration order wins, and DoesEditorExist(x) is true exactly when this returns
        /// non-null.
        /// </summary>
        public EditorViewSpec GetEditor(string dataId)
        {
            EditorViewSpec editor = null;
            var editors = m_dialogs.Root.GetCommChildren<EditorViewSpec>(false);
            foreach (EditorViewSpec e in editors)
            {
                if (e.DataPath == dataId)
                {
                    editor = e;
                    break;
                }
            }
            return editor;
        }

        /// <summary>
        /// Only a null or empty id leads to creation: CommFactory.GetComm(type) builds the object,
        /// and the "as" cast turns anything that is not an IViewSpec into null. A non-empty id
        /// returns null without touching the factory.
        /// </summary>
        public IViewSpec CreateEditor(string type, string id)
        {
            IViewSpec editor = null;

            //if no id is given, create from type
            if (String.IsNullOrEmpty(id))
            {
                var spec = CommFactory.GetComm(type);
                editor = spec as IViewSpec;
            }
            return editor;
        }

        public void AddDialog(IViewSpec spec, ICommContext context)
        {
            // Adds the spec directly under the dialogs root, the same root that DoesEditorExist
            // and GetEditor search.
            m_dialogs.Root.Add(spec);
        }

        public void RemoveDialog(IViewSpec spec, ICommContext context)
        {
            // Removes the spec from that same root, undoing AddDialog for that spec.
            m_dialogs.Root.Remove(spec);
        }
    }
}

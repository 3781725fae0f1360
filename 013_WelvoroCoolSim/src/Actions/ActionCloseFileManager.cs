/*
 * Hides the file manager tab and the main menu's close-tab item when the command registered under
 * the key "CloseReport" runs. run passes empty object and view-spec ids to doAction. doAction
 * looks both view specs up by name in the current CoolSimApplication, clears Visible on each and
 * then calls Reset so the change reaches the shown controls.
 */
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Base;
using Welvoro.Comm.Specs;
using Welvoro.CoolSim.Specs;
using System.Windows.Forms;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Containers;

namespace Welvoro.CoolSim.Actions
{
    class ActionCloseFileManager : ActionGuiCommand
    {
         protected IGuiSpecSystem m_reportSystem1;
        public ActionCloseFileManager()
        {
            m_commandKey = "CloseReport";
        }

        protected override void run(ICommBase caller, CommandEventArgs args)
        {
            doAction(string.Empty, string.Empty, caller, args);
        }
        
        protected override void doAction(string objectId, string viewSpecId, ICommBase caller, CommandEventArgs args)
        {
            CoolSimApplication myApp = (CoolSimApplication)args.Context.CurrentApplication;
            // This is the same lookup path ActionFileManager uses, so this command hides exactly
            // the tab and menu item that command shows.
            GuiSpecSystem fileManagerSystem = (GuiSpecSystem)myApp["FileManager"];
            TabViewSpec fileManagerTab = (TabViewSpec)((LinkRootViewSpec)fileManagerSystem.Root["FileManagerLink"])["FileManager Panel"];
            fileManagerTab.Visible = false;
            fileManagerTab.Reset(args.Context, true);
            CoolSimMenuStripViewSpec mainMenu = (CoolSimMenuStripViewSpec)((ApplicationViewSpec)myApp.AppSpec)["MainMenu"];
            MenuItemViewSpec closeTabItem = (MenuItemViewSpec)mainMenu["CloseTabButton1"];
            closeTabItem.Visible = false;
            closeTabItem.Reset(args.Context, true);
            
        }


    }
}

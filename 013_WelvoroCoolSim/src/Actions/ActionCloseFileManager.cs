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
            GuiSpecSystem reportSystem1 = (GuiSpecSystem)myApp["FileManager"];
            TabViewSpec myReportTab1 = (TabViewSpec)((LinkRootViewSpec)reportSystem1.Root["FileManagerLink"])["FileManager Panel"];
            myReportTab1.Visible = false;
            myReportTab1.Reset(args.Context, true);
            CoolSimMenuStripViewSpec mainMenu = (CoolSimMenuStripViewSpec)((ApplicationViewSpec)myApp.AppSpec)["MainMenu"];
            MenuItemViewSpec myReportEditItem = (MenuItemViewSpec)mainMenu["CloseTabButton1"];
            myReportEditItem.Visible = false;
            myReportEditItem.Reset(args.Context, true);
            
        }


    }
}

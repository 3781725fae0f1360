using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Gui.ViewSpecs;
using static Welvoro.CoolSim.Test.CoolSimStart;

namespace Welvoro.CoolSim.Test
{
    /// <summary>The "View Message" window that a double-click on a row of the Messages panel opens.</summary>
    [TestClass]
    public class ViewMessageTest
    {
        /// <summary>The message's tabs fill the window, and its body fills the tab under the Type, Date and Priority fields (the tabs kept a 200x100 default, and the body 1x1) and shows its text.</summary>
        [TestMethod]
        public void DoubleClickedMessageFillsTheWindow()
        {
            App.GetMessageLibrary().AddWarning("Viewed", "A message to view", Context);
            var table = ((IContainerComm)App["MessageView"]).GetCommChildByName<MessageTableViewSpec>("MessageTable", true);
            table.RefreshValues(Context, true);
            table.SelectedId = App.GetMessageLibrary().GetCommChildren<Welvoro.Comm.Extensions.IMessageComm>(true).Last().GUID;
            table.HandleCommandEvent(table, new CommandEventArgs("DoubleClicked", table.GUID, Context, new System.Collections.Generic.Dictionary<string, object>()));
            Application.DoEvents();
            Form view = Application.OpenForms.Cast<Form>().Single(f => f.Text == "View Message");
            try
            {
                Control panel = ((Welvoro.Comm.Gui.Forms.StandardForm)view).MainPanel;
                TabControl tabs = panel.Controls.OfType<TabControl>().Single();
                Assert.AreEqual(panel.DisplayRectangle.Size, tabs.Size, "the tabs do not fill the window");
                Control body = tabs.SelectedTab.Controls[0].Controls.Cast<Control>().Last();
                Assert.IsTrue(body.Height > tabs.SelectedTab.Height / 2, "the message's body is " + body.Size);
                // the body shows the message's text (a notice stood in the web control's place under Mono)
                var web = DialogsTest.All(body).OfType<Microsoft.Web.WebView2.WinForms.WebView2>().Single();
                for (int i = 0; i < 100 && View3DTest.DarkPixels(web) <= 20; i++)
                {
                    Application.DoEvents();
                    System.Threading.Thread.Sleep(20);
                }
                Assert.IsTrue(View3DTest.DarkPixels(web) > 20, "the message's body is blank");
            }
            finally { view.Close(); }
        }
    }
}

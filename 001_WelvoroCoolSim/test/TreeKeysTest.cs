using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.Comm.Extensions;
using Welvoro.CoolSim.Forms.Views;
using static Welvoro.CoolSim.Test.CoolSimStart;
using static Welvoro.CoolSim.Test.DialogsTest;
using static Welvoro.CoolSim.Test.View3DTest;

namespace Welvoro.CoolSim.Test
{
    /// <summary>
    /// Keys typed where the Model Tree or the shortcut list has the keyboard, and a file that is no
    /// design opened from the shown main window.
    /// </summary>
    [TestClass]
    public class TreeKeysTest
    {
        /// <summary>The shown main window with its 3D view clicked, as the shortcut tests start.</summary>
        readonly ShortcutJobsTest m_shown = new ShortcutJobsTest();

        [TestInitialize]
        public void ShowRoom() => m_shown.ShowRoom();

        [TestCleanup]
        public void HideMain() => m_shown.HideMain();

        /// <summary>The control's key events, as the window that has the keyboard hands them on.</summary>
        static void Type(Control control, params (string e, object args)[] events)
        {
            foreach (var (e, args) in events)
                typeof(Control).GetMethod(e, BindingFlags.Instance | BindingFlags.NonPublic).Invoke(control, new[] { args });
            Pump();
        }

        /// <summary>Ctrl+O typed in the Model Tree's list (Ctrl+T from the 3D view opened it) opens the Open dialog.</summary>
        [TestMethod]
        public void CtrlOInTheModelTreeOpensTheOpenDialog()
        {
            Form tree = Opened(() => Key(Keys.Control | Keys.T));
            try
            {
                Control list = All(tree).OfType<OutlineList>().Single();
                Modal(() => Type(list, ("OnKeyDown", new KeyEventArgs(Keys.Control | Keys.O)), ("OnKeyPress", new KeyPressEventArgs('\x0f'))),
                    f => Assert.AreEqual("Open Project", f.Text));
            }
            finally { tree.Close(); }
        }

        /// <summary>
        /// Ctrl+H in the 3D view opens the shortcut list; the list, which takes the keyboard under
        /// Mono, gets that press's key up and stays, and a second Ctrl+H closes it.
        /// </summary>
        [TestMethod]
        public void SecondCtrlHClosesTheShortcutList()
        {
            Key(Keys.Control | Keys.H);
            KeyboardShortcutsView list = KeyboardShortcutsView.Current;
            Assert.IsNotNull(list, "not opened");
            try
            {
                Type(list, ("OnKeyUp", new KeyEventArgs(Keys.Control | Keys.H)));
                Assert.IsNotNull(KeyboardShortcutsView.Current, "closed by the key up of the press that opened it");
                Type(list, ("OnKeyDown", new KeyEventArgs(Keys.Control | Keys.H)), ("OnKeyUp", new KeyEventArgs(Keys.Control | Keys.H)));
                Assert.IsNull(KeyboardShortcutsView.Current, "a second Ctrl+H left it open");
            }
            finally { list.Close(); }
        }

        /// <summary>File > Open of a text file named x.csp shows the message logged for it, though an earlier message was shown.</summary>
        [TestMethod]
        public void FileThatIsNoDesignShowsItsMessage()
        {
            App.GetMessageLibrary().AddError("Earlier", "An earlier message", Context);
            Pump();
            string file = Path.Combine(Scratch("treekeys"), "x.csp");
            File.WriteAllText(file, "not a design");
            FileJobsTest.AnswerDialog(file, () =>
            {
                Menu("OpenProjectMenuItem");
                for (int i = 0; i < 300 && App.Session.CurrentContext.CurrentPackage?.Name != "x"; i++)
                    Pump();
            }, "Open", "Don't Save");
            Pump();
            IMessageComm logged = App.GetMessageLibrary().GetCommChildren<IMessageComm>(true).Last();
            Form view = Application.OpenForms.Cast<Form>().Single(f => f.Text == "View Message");
            Assert.AreEqual(logged.Name, All(view).OfType<TabControl>().Single().SelectedTab.Text);
            StringAssert.Contains(logged.Message, file);
        }
    }
}

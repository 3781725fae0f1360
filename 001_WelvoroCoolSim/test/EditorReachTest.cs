using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.Comm.Base;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.CoolSim.Comms;
using static Welvoro.CoolSim.Test.CoolSimStart;
using static Welvoro.CoolSim.Test.DialogsTest;

namespace Welvoro.CoolSim.Test
{
    /// <summary>
    /// The editors opened as a double-click opens them: each opens, and its buttons lie where
    /// the user can click them.
    /// </summary>
    [TestClass]
    public class EditorReachTest
    {
        /// <summary>
        /// The PDU editor, the Duct Designer and a block's editor opened and closed by a double
        /// click on their rows in the Model Tree, then one on the sensor's row opens the sensor editor.
        /// </summary>
        [TestMethod]
        public void SensorEditorOpensFromTheModelTreeAfterTheOtherEditors()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            Sensor sensor = Add<Sensor>(doc, "Welvoro.CoolSim.Comms.Sensor", 6, 6);
            var others = new[] { Id("Welvoro.CoolSim.Comms.PDU", "BlockType", "InRoom"), Id("Welvoro.CoolSim.Comms.NewDuct"), Id("Welvoro.CoolSim.Comms.RectangularBlock", "BlockType", "InRoom") }
                .Select(type => Add<IGeometryComm>(doc, type, 3, 3)).ToList();
            Form tree = Opened(() => Menu("ModelTreeMenuItem"));
            Form open(IGeometryComm obj) => Opened(() => tree.GetType().GetMethod("fire", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic)
                .Invoke(tree, new object[] { "OpenEditor", new Dictionary<string, object> { { "Id", obj.GUID } } }));
            try
            {
                foreach (var obj in others) open(obj).Close();
                Form editor = open(sensor);
                editor.Close();
                Assert.IsInstanceOfType(editor, typeof(Welvoro.CoolSim.Forms.Views.SensorEditorNewView));
            }
            finally { tree.Close(); }
        }

        /// <summary>
        /// The PDU editor's Modify Supply / Modify Return (its Geometry page), the Duct Designer's,
        /// the Velocity Inlet/Outlet editor's, the Pump editor's and the Sensor editor's closing
        /// buttons each lie inside the window, its page and the screen as the window opens.
        /// </summary>
        [TestMethod]
        public void EachEditorsButtonsLieInsideItsWindow()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            var editors = new Dictionary<string, string[]>
            {
                [Id("Welvoro.CoolSim.Comms.PDU", "BlockType", "InRoom")] = new[] { "Modify Supply", "Modify Return" },
                [Id("Welvoro.CoolSim.Comms.NewDuct")] = new[] { "Apply", "Close" },
                ["Welvoro.CoolSim.Comms.VelocityIO"] = new[] { "OK", "Close" },
                ["Welvoro.CoolSim.Comms.Pump"] = new[] { "Apply", "Cancel" },
                ["Welvoro.CoolSim.Comms.Sensor"] = new[] { "OK", "Close" },
            };
            var cut = new List<string>();
            foreach (var kind in editors)
            {
                Form editor = Editor(doc, Add<ICommBase>(doc, kind.Key, 3, 3));
                try
                {
                    foreach (string text in kind.Value)
                    {
                        Button button = All(editor).OfType<Button>().First(b => b.Text == text);
                        // The user first brings up the tab page that holds the button.
                        for (Control c = button.Parent; c != null; c = c.Parent)
                            if (c is TabPage page) ((TabControl)page.Parent).SelectedTab = page;
                        Application.DoEvents();
                        var onScreen = button.RectangleToScreen(button.ClientRectangle);
                        for (Control c = button.Parent; c != null; c = c.Parent)
                            if (!c.ClientRectangle.Contains(c.RectangleToClient(onScreen)))
                                cut.Add(editor.Text + ": " + text + " " + c.RectangleToClient(onScreen) + " outside " + c.GetType().Name + " " + c.ClientRectangle);
                        if (!Screen.FromControl(editor).WorkingArea.Contains(onScreen))
                            cut.Add(editor.Text + ": " + text + " off the screen " + onScreen);
                    }
                }
                finally { editor.Close(); }
            }
            Assert.AreEqual("", string.Join("\n", cut));
        }
    }
}

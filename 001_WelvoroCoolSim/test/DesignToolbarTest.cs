using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.CoolSim.Actions;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Extensions;
using Welvoro.CoolSim.Specs;
using static Welvoro.CoolSim.Test.CoolSimStart;

namespace Welvoro.CoolSim.Test
{
    /// <summary>
    /// The Design window's tool bar: its drag buttons dropped on the floor of the 3D view, as the
    /// view takes a drop (under Mono the tool strip drags the button's spec), in the shown main
    /// window View3DTest sets up.
    /// </summary>
    [TestClass]
    public class DesignToolbarTest
    {
        readonly View3DTest m_view = new View3DTest();
        CoolSimDoc m_doc;

        [TestInitialize]
        public void ShowRoom()
        {
            m_view.ShowRoom();
            m_doc = (CoolSimDoc)Context.CurrentRootDocument;
        }

        [TestCleanup]
        public void HideMain()
        {
            m_view.HideMain();
        }

        static CoolSimGraphicsWinManViewSpec Design => ActionPressToolbarButton.FindDesignWinMan(App);

        internal static List<ButtonViewSpec> DragButtons => Design.GetCommChildren<ButtonViewSpec>(true).Where(b => b.DragEnabled && b.BuddyId == Design.GUID).ToList();

        /// <summary>The button dragged from the tool bar and dropped on the floor at (x, z); what it added.</summary>
        List<IGeometryComm> Drop(ButtonViewSpec button, double x, double z)
        {
            var before = InRoom();
            button.FireDragStarted(Point.Empty, true);
            View3DTest.DragOnto(View3DTest.View, new DataObject(button), View3DTest.OnScreen(x, 0, z));
            button.FireDragEnded(true);
            return InRoom().Except(before).ToList();
        }

        static CoolSimGraphicsComm Graphics => App.GetCommChildren<CoolSimGraphicsComm>(true).Single();

        /// <summary>
        /// What the Edit task of the object just placed (and so selected; a row is selected as its
        /// racks or tiles) opens, closed again: the rules an editor of the Dialogs system is built
        /// by, else the dialog's title; null when nothing opens.
        /// </summary>
        static string Edit()
        {
            var tasks = App.GetCommChildren<PelneRenCurrentTasksViewSpec>(true).Single();
            tasks.RefreshValues(Context, true);
            ButtonViewSpec edit = tasks.GetCommChildren<ButtonViewSpec>(false).FirstOrDefault(b => b.Label.StartsWith("Edit "));
            var forms = Application.OpenForms.Cast<Form>().ToList();
            var editors = App.GetCommChildren<EditorViewSpec>(true);
            string modal = edit == null ? null : CloseDialogs(() => edit.FirePressed(true)).FirstOrDefault();
            Application.DoEvents();
            var opened = Application.OpenForms.Cast<Form>().Except(forms).ToList();
            var editor = App.GetCommChildren<EditorViewSpec>(true).Except(editors).ToList();
            editor.ForEach(e => e.CloseOut(Context));
            opened.ForEach(f => f.Close());
            return editor.Select(e => e.RuleBuildSpecPath ?? e.Name).Concat(opened.Select(f => f.Text)).FirstOrDefault() ?? modal;
        }

        List<IGeometryComm> InRoom() => m_doc.GetActiveChildrenUnderRoot<GeometryComm>(Context).Cast<IGeometryComm>().ToList();

        /// <summary>
        /// Each kind's button, dropped twice, adds two objects of its kind, each in the document's
        /// containers (the Model Tree), its Edit task opening its editor; blocks, after the
        /// cooler's, the block editor.
        /// </summary>
        [TestMethod]
        public void EachButtonDroppedTwicePlacesTwoOfItsKindWithTheirEditor()
        {
            var failed = new List<string>();
            double x = 1;
            foreach (ButtonViewSpec button in DragButtons)
            {
                string kind = Welvoro.Comm.Context.DefaultsStateApplier.GetFullTypeFromId(button.ReferenceTypeId);
                foreach (double z in new[] { 3.0, 7.0 })
                {
                    var added = Drop(button, x, z);
                    if (added.Count != 1 || added[0].GetType().FullName != kind || added[0].Parent == null)
                        failed.Add(button.Name + ": " + string.Join(", ", added.Select(o => o.GetType().Name + " " + o.Name)));
                    else if (!(Edit() is string editor))
                        failed.Add(button.Name + ": no editor on " + added[0].Name);
                    else if (button.Name.EndsWith("Block") != editor.EndsWith("/Editors/Block"))
                        failed.Add(button.Name + ": " + editor);
                }
                x += 0.6;
            }
            Assert.AreEqual("", string.Join("\n", failed));
            Assert.AreEqual(16, DragButtons.Count, string.Join(", ", DragButtons.Select(b => b.Name)));
        }

        /// <summary>The room editor's Layout: return air through a ceiling plenum of this height, applied.</summary>
        void CeilingReturn(string height)
        {
            Form editor = DialogsTest.Opened(() => Graphics.OpenEditor(m_doc, m_doc.GetRoom(), Context));
            try
            {
                DialogsTest.Get<RadioButton>(editor, "raisedFloorCeilingPlenum").Checked = true;
                DialogsTest.Get<TextBox>(editor, "ceilingPlenumHeightTextBox").Text = height;
                DialogsTest.Get<Button>(editor, "applyButton").PerformClick();
            }
            finally { editor.Close(); }
        }

        /// <summary>
        /// A grille dropped on the floor goes flat to the ceiling (the room's height, no thickness)
        /// in the Grill Container, and stays there after its editor's OK.
        /// </summary>
        [TestMethod]
        public void GrilleDroppedOnTheFloorSitsFlatAtTheCeiling()
        {
            CeilingReturn("0.4572");
            var grill = (Grill)Drop(ActionPressToolbarButton.FindButton(App, "Grille"), 4, 4).Single();
            string Placed() => grill.Parent.Name + " " + grill.Transform.Translation.Y.Value.ToString("0.####") + " " + grill.Size.Y.Value.ToString("0.####");
            string ceiling = "Grill Container " + m_doc.GetRoom().Size.Y.Value.ToString("0.####") + " 0";
            Assert.AreEqual(ceiling, Placed());
            EditorViewSpec editor = EditorUnitsTest.Open(m_doc, grill);
            EditorUnitsTest.Type(editor, "Percent Open Area", "60");
            editor.FireEditorOK(true);
            Application.DoEvents();
            Assert.AreEqual(60, grill.PercentOpenArea.Value);
            Assert.AreEqual(ceiling, Placed());
            // File > New's room, without a ceiling return, greys the Grille button again.
            FileJobsTest.AnswerDialog(null, () => DialogsTest.Menu("NewMenuItem"), "Don't Save");
        }

        /// <summary>
        /// A grille placed at the ceiling stays flat at it when the room editor's OK raises the
        /// room, and when it lowers it by more than the ceiling plenum's depth.
        /// </summary>
        [TestMethod]
        public void PlacedGrilleFollowsTheCeilingWhenTheRoomHeightChanges()
        {
            CeilingReturn("0.4572");
            var grill = (Grill)Drop(ActionPressToolbarButton.FindButton(App, "Grille"), 4, 4).Single();
            foreach (string height in new[] { "3.6576", "2.4384" })
            {
                Form editor = DialogsTest.Opened(() => Graphics.OpenEditor(m_doc, m_doc.GetRoom(), Context));
                try
                {
                    DialogsTest.Get<TextBox>(editor, "roomHeightTextBox").Text = height;
                    DialogsTest.Click(editor, "buttonClose");
                }
                finally { editor.Close(); }
                Assert.AreEqual(height + " 0", grill.Transform.Translation.Y.Value.ToString("0.####") + " " + grill.Size.Y.Value.ToString("0.####"));
            }
            FileJobsTest.AnswerDialog(null, () => DialogsTest.Menu("NewMenuItem"), "Don't Save");
        }

        /// <summary>
        /// The Grille button can't be pressed or dragged in a room without a ceiling return, can
        /// once the room editor gives the room one (the CRAC button then places the CRAC of a
        /// raised floor and ceiling return), and can't again in the next new room.
        /// </summary>
        [TestMethod]
        public void GrilleIsGreyedUntilTheRoomEditorSetsACeilingReturn()
        {
            Assert.IsFalse(ActionPressToolbarButton.CanPress(App, "Grille"), "the grille is not greyed");
            CeilingReturn("2");
            Assert.IsTrue(m_doc.GetRoom().CeilingReturn);
            Assert.IsTrue(ActionPressToolbarButton.CanPress(App, "Grille"), "the grille stays greyed");
            var crac = (Crac)Drop(ActionPressToolbarButton.FindButton(App, "Crac"), 4, 4).Single();
            Assert.AreEqual("True", crac.GetPropertyOrAtomValue("ExpectCeilingReturn", true).ToString());
            // File > New's room, without one, greys it again.
            FileJobsTest.AnswerDialog(null, () => DialogsTest.Menu("NewMenuItem"), "Don't Save");
            Assert.IsFalse(ActionPressToolbarButton.CanPress(App, "Grille"), "the grille is not greyed in the new room");
        }

        /// <summary>
        /// One of each kind placed from the tool bar, saved and opened again with File > Open:
        /// the opened project holds them all.
        /// </summary>
        [TestMethod]
        public void PlacedObjectsAreSavedAndOpenedAgain()
        {
            double x = 1;
            var names = DragButtons.SelectMany(b => Drop(b, x += 0.6, 5)).Select(o => o.GetType().Name + " " + o.Name).OrderBy(n => n).ToList();
            Assert.AreEqual(16, names.Count, "one of each kind placed");
            string file = Path.Combine(Scratch("designtoolbar"), "placed.csp");
            ((CoolSimPackage)Context.CurrentPackage).Save(file);
            foreach (var other in App.GetCommChildren<Welvoro.Comm.Containers.IPackageComm>(false).Where(p => p != Context.CurrentPackage).ToList())
                other.RemoveFromParent();
            FileJobsTest.AnswerDialog(file, () =>
            {
                DialogsTest.Menu("OpenProjectMenuItem");
                for (int i = 0; i < 300 && App.Session.CurrentContext.CurrentPackage?.Name != "placed"; i++)
                {
                    Application.DoEvents();
                    System.Threading.Thread.Sleep(100);
                }
            }, "Open", "Don't Save");
            var opened = (CoolSimDoc)App.Session.CurrentContext.CurrentRootDocument;
            Assert.AreNotSame(m_doc, opened);
            CollectionAssert.AreEqual(names, opened.GetActiveChildrenUnderRoot<GeometryComm>(Context).Select(o => o.GetType().Name + " " + o.Name).OrderBy(n => n).ToList());
        }
    }
}

using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Setup;
using Welvoro.Comm.Graphics.ViewSpecs;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Specs;
using static Welvoro.CoolSim.Test.CoolSimStart;
using static Welvoro.CoolSim.Test.DialogsTest;
using static Welvoro.CoolSim.Test.View3DTest;

namespace Welvoro.CoolSim.Test
{
    /// <summary>
    /// The Canvas tab of beta mode: its tool bar places the chiller plant in the room and joins it,
    /// and opens Location Information; the chiller's and the pump's editors open on them. Beta mode
    /// is read where the main window is built, at the start: the tests turn it on, take the tabs'
    /// new linker from the main window's spec built as the start builds it into the shown window,
    /// and put both back at the end.
    /// </summary>
    [TestClass]
    public class CanvasJobsTest
    {
        const BindingFlags Hidden = BindingFlags.Instance | BindingFlags.NonPublic;
        static TabsViewSpec s_tabs;
        static LinkerViewSpec s_link;
        CoolSimDoc m_doc;
        Form m_main;
        List<Form> m_forms;

        static void Beta(bool on) => ((IPreferencesComm)App["Preferences"]).AddPreferenceBooleanValue("Advanced/Beta", "Beta Mode", on, true, Context);

        /// <summary>The tabs beside the Design tab, as the start builds the main window.</summary>
        static TabsViewSpec StartedTabs()
        {
            var spec = new CoolSimAppViewSpec();
            spec.BuildSpec(Context, false);
            return spec.GetCommChildren<TabsViewSpec>(true).Single(t => t.Name == "RightTabs");
        }

        [ClassInitialize]
        public static void StartInBetaMode(TestContext _)
        {
            Beta(true);
            s_link = StartedTabs().GetCommChildren<LinkerViewSpec>(false).SingleOrDefault(l => l.Name == "CanvasLink");
            Beta(false);
            if (s_link == null) return;
            s_tabs = App.GetCommChildren<TabsViewSpec>(true).Single(t => t.Name == "RightTabs");
            s_tabs.Add(s_link);
            s_link.BuildSpec(Context, true);
            s_link.InitializeSpec(Context, true);
            s_tabs.UpdateSpec(Context, true);
            s_tabs.Rebuild(Context, true);
            s_tabs.InitializeControl(Context, true);
            s_tabs.Reset(Context, true);
            s_tabs.RefreshValues(Context, true);
            s_tabs.PerformLayout(Context, true);
        }

        [ClassCleanup(ClassCleanupBehavior.EndOfClass)]
        public static void BackToTheStart()
        {
            if (s_link == null) return;
            TabPage page = CanvasPageOf();
            s_link.PrepareForCloseOut(Context);
            s_link.CloseOut(Context);
            s_tabs.Remove(s_link);
            page.Parent?.Controls.Remove(page);
        }

        [TestInitialize]
        public void ShowTheCanvas()
        {
            Beta(true);
            m_forms = Application.OpenForms.Cast<Form>().ToList();
            m_main = (Form)((Welvoro.Comm.Gui.Interfaces.IViewSpec)App.AppSpec).ControlProxy.RawControl;
            m_main.Show();
            m_main.Bounds = Screen.PrimaryScreen.Bounds;
            m_doc = Room(12, 3, 10);
            ((GraphicsComm)App["GraphicsEngine"]).FireSimpleEvent("GraphicsDocumentReady", m_doc.GUID);
            TabPage page = CanvasPageOf();
            ((TabControl)page.Parent).SelectedTab = page;
            Pump();
        }

        [TestCleanup]
        public void HideTheCanvas()
        {
            TabControl tabs = (TabControl)CanvasPageOf().Parent;
            tabs.SelectedIndex = 0;
            // what the test left open
            foreach (Form f in Application.OpenForms.Cast<Form>().Except(m_forms).ToList())
                f.Close();
            m_main.Hide();
            Beta(false);
        }

        /// <summary>The Canvas tab's page of the main window.</summary>
        static TabPage CanvasPageOf()
        {
            Control page = (Control)Canvas.ControlProxy.RawControl;
            while (!(page is TabPage)) page = page.Parent;
            return (TabPage)page;
        }

        static CSCanvasGraphicsWinManViewSpec Canvas => App.GetCommChildren<CSCanvasGraphicsWinManViewSpec>(true).First(c => c.IsPrimaryLayout);

        static ButtonViewSpec Button(string name) => Canvas.GetCommChildren<ButtonViewSpec>(true).Single(b => b.Name == name && b.BuddyId == Canvas.GUID);

        /// <summary>The canvas's graphics view shown (its panel holds the web control).</summary>
        static Control View => Canvas.GetCommChildren<GraphicsViewportViewSpec>(true)
            .Select(v => (Control)v.ControlProxy?.GetType().GetField("m_container", Hidden).GetValue(v.ControlProxy))
            .First(c => c?.Visible == true);

        /// <summary>The tool bar's button dragged onto the canvas and dropped at the point of the view.</summary>
        static void Drop(string button, Point at)
        {
            DragOnto(View, new DataObject(Button(button)), at);
            Pump();
        }

        List<T> InRoom<T>() where T : class => m_doc.GetActiveChildrenUnderRoot<GeometryComm>(Context).OfType<T>().ToList();

        static Point ChillerAt => new Point(View.Width / 4, View.Height / 2);
        static Point PumpAt => new Point(View.Width * 3 / 4, View.Height / 2);

        /// <summary>A chiller, a cooling tower and two pumps dropped apart on the canvas.</summary>
        void PlacePlant()
        {
            Drop("Chiller", ChillerAt);
            Drop("CoolingTower", new Point(View.Width / 2, View.Height / 4));
            Drop("Pump", PumpAt);
            Drop("Pump", new Point(View.Width / 2, View.Height * 3 / 4));
        }

        /// <summary>A click of the mouse's button on the canvas's web control at the point.</summary>
        static void Click(MouseButtons button, Point at, int clicks = 1)
        {
            Control web = View.Controls.OfType<Microsoft.Web.WebView2.WinForms.WebView2>().Single();
            foreach (string e in new[] { "Move", "Down", "Up" })
                typeof(Control).GetMethod("OnMouse" + e, Hidden).Invoke(web, new object[] { new MouseEventArgs(e == "Move" ? MouseButtons.None : button, e == "Move" ? 0 : clicks, at.X, at.Y, 0) });
            Pump();
        }

        /// <summary>
        /// File > New, a cutout's length unit changed, OK, its editor opened again: the Canvas
        /// tab's views refresh with the editor gone, and no exception is reported.
        /// </summary>
        [TestMethod]
        public void NoExceptionAfterAUnitChangeInANewProject()
        {
            FileJobsTest.AnswerDialog(null, () => Menu("NewMenuItem"), "Don't Save");
            var doc = (CoolSimDoc)App.Session.CurrentContext.CurrentRootDocument;
            var cutout = Add<Cutout>(doc, Id("Welvoro.CoolSim.Comms.Cutout"), 3, 3);
            int before = App.GetMessageLibrary().GetCommChildren<Welvoro.Comm.Extensions.IMessageComm>(true).Count;
            EditorUnitJobsTest.PickAndReopen(doc, cutout, "Size X", "in").CloseOut(Context);
            var added = App.GetMessageLibrary().GetCommChildren<Welvoro.Comm.Extensions.IMessageComm>(true).Skip(before).Where(m => m.Name == "Exception");
            Assert.AreEqual("", string.Join("\n", added.Select(m => m.Description + "\n" + m.DebugInfo)));
        }

        [TestMethod]
        public void CanvasTabShowsInBetaMode()
        {
            Assert.IsNotNull(s_link, "no Canvas linker in beta mode");
            Assert.AreEqual("Canvas", CanvasPageOf().Text);
            Assert.IsTrue(View.Width > CanvasPageOf().Width / 2 && View.Height > CanvasPageOf().Height / 2, "the view doesn't fill the tab: " + View.Size);
            CollectionAssert.IsSubsetOf(new[] { "Chiller", "CoolingTower", "Pump", "LineConnection", "LocationInformation" },
                Canvas.GetCommChildren<ButtonViewSpec>(true).Where(b => b.BuddyId == Canvas.GUID).Select(b => b.Name).ToList());
        }

        [TestMethod]
        public void PlantDraggedOntoTheCanvasIsListedInTheModelTree()
        {
            PlacePlant();
            Assert.AreEqual(1, InRoom<Chiller>().Count);
            Assert.AreEqual(1, InRoom<CoolingTower>().Count);
            Assert.AreEqual(2, InRoom<Welvoro.CoolSim.Comms.Pump>().Count);
            Form tree = Opened(() => Menu("ModelTreeMenuItem"));
            try
            {
                Pump();
                var listed = Get<System.Collections.IDictionary>(tree, "m_entries");
                foreach (GeometryComm placed in InRoom<GeometryComm>())
                    Assert.IsTrue(listed.Contains(placed.GUID), placed.Name + " not listed");
            }
            finally { tree.Close(); }
        }
    
        [TestMethod]
        public void PipeConnectJoinsAPumpToTheChiller()
        {
            PlacePlant();
            Chiller chiller = InRoom<Chiller>().Single();
            Button("LineConnection").FirePressed(true);
            try
            {
                Click(MouseButtons.Left, PumpAt);
                Click(MouseButtons.Left, ChillerAt);
            }
            finally { GraphicsViewportViewSpec.IsLineModeOn = false; }
            GeometryComm pump = InRoom<Welvoro.CoolSim.Comms.Pump>().Single(p => p.AttachedObjectsListForEP?.Contains(chiller) == true);
            CollectionAssert.Contains(chiller.AttachedObjectsListForEP, pump);
        }
    
        /// <summary>
        /// Location opens Location Information; the country, state and location picked from its
        /// lists (the state's and location's filled as their boxes are clicked) are kept on Apply
        /// and shown when it opens again.
        /// </summary>
        [TestMethod]
        public void LocationOpensLocationInformationAndKeepsTheLocationPicked()
        {
            string[] boxes = { "comboBoxCountry", "comboBoxState", "comboBoxLocation" };
            Modal(() => Button("LocationInformation").FirePressed(true), f =>
            {
                foreach (string box in boxes)
                {
                    ComboBox combo = Get<ComboBox>(f, box);
                    typeof(Control).GetMethod("OnClick", Hidden).Invoke(combo, new object[] { EventArgs.Empty });
                    combo.SelectedIndex = combo.Items.Count - 1;
                }
                Get<Button>(f, "buttonApply").PerformClick();
            });
            string shown = null;
            Modal(() => Button("LocationInformation").FirePressed(true), f => shown = string.Join(", ", boxes.Select(b => Get<ComboBox>(f, b).Text)));
            Assert.AreEqual("United States, Example State, Example Location", shown);
        }

        /// <summary>
        /// The canvas clicked, then the pointer over the Location button (its tool strip takes the
        /// focus): the Canvas tab closed out as File > Exit closes the main window runs through.
        /// </summary>
        [TestMethod]
        public void CloseOutRunsThroughAfterTheToolBarTookTheFocus()
        {
            Click(MouseButtons.Left, ChillerAt);
            var location = (ToolStripItem)Button("LocationInformation").ControlProxy.RawControl;
            typeof(ToolStripItem).GetMethod("OnMouseEnter", Hidden).Invoke(location, new object[] { EventArgs.Empty });
            Assert.AreSame(location.Owner, ((ContainerControl)m_main.ActiveControl).ActiveControl, "the tool strip took no focus");
            try { BackToTheStart(); }
            finally
            {
                // a canvas system as the start makes it, in place of the one closed out
                ((Welvoro.Comm.Base.ICommBase)App["Canvas"]).RemoveFromParent();
                App.CreateCanvasSystem(Context).InitializeSystem(Context);
                StartInBetaMode(null);
            }
        }

        /// <summary>The entry of the object's menu, the menu opened by a right click at the point.</summary>
        static ToolStripMenuItem MenuEntry(Point at, string text)
        {
            Click(MouseButtons.Right, at);
            return (ToolStripMenuItem)App.GetCommChildren<MenuItemViewSpec>(true)
                .Single(m => m.ControlProxy?.RawControl is ToolStripMenuItem i && i.Owner is ContextMenuStrip menu && menu.Visible && i.Text == text).ControlProxy.RawControl;
        }

        static void DoubleClick(Point at)
        {
            Click(MouseButtons.Left, at);
            Click(MouseButtons.Left, at, 2);
        }

        /// <summary>The one form of the kind shown once the action has run.</summary>
        static T Shown<T>(Action open) where T : Form
        {
            open();
            Pump();
            return Application.OpenForms.OfType<T>().Single();
        }

        /// <summary>The text box's text typed in, then the form's Apply pressed.</summary>
        static void TypeAndApply(Form editor, string box, string text)
        {
            Get<TextBox>(editor, box).Text = text;
            Get<Button>(editor, "buttonApply").PerformClick();
            Pump();
        }

        [TestMethod]
        public void ChillerEditorOpensOnTheChillerKeepsAValueAndOpensItsTables()
        {
            PlacePlant();
            Chiller chiller = InRoom<Chiller>().Single();
            var editor = Shown<Welvoro.CoolSim.Forms.Views.ChillerEditorView>(() => MenuEntry(ChillerAt, "Open Chiller Editor").PerformClick());
            Assert.AreEqual(chiller.Name, Get<TextBox>(editor, "textBoxChillerName").Text);
            TypeAndApply(editor, "textBoxRatedCapacity", "12345");
            editor = Shown<Welvoro.CoolSim.Forms.Views.ChillerEditorView>(() => DoubleClick(ChillerAt));
            try
            {
                Assert.AreEqual("12345", Get<TextBox>(editor, "textBoxRatedCapacity").Text);
                var titles = new List<string>();
                foreach (string button in new[] { "buttonChillerCapacityTempAdjust", "buttonChillerEfficiencyTempAdjust", "buttonChillerEfficiencyPartLoadAdjust" })
                    Modal(() => Get<Button>(editor, button).PerformClick(), f => titles.Add(f.Text), editor);
                Assert.AreEqual(3, titles.Distinct().Count(), string.Join(", ", titles));
            }
            finally { editor.Close(); }
        }

        /// <summary>
        /// The chiller water delta-T is a difference: in the editor's temperature unit (C in SI) it
        /// shows as the stored K difference, and Apply keeps it.
        /// </summary>
        [TestMethod]
        public void ChillerEditorShowsAndKeepsTheWaterDeltaTAsADifference()
        {
            Drop("Chiller", ChillerAt);
            Chiller chiller = InRoom<Chiller>().Single();
            double deltaT = chiller.ChillerWaterDeltaT.Value;
            var editor = Shown<Welvoro.CoolSim.Forms.Views.ChillerEditorView>(() => MenuEntry(ChillerAt, "Open Chiller Editor").PerformClick());
            string unit = Get<ComboBox>(editor, "comboBoxChillerWaterDeltaT").Text;
            Assert.AreEqual(deltaT * (unit == "F" || unit == "R" ? 1.8 : 1), double.Parse(Get<TextBox>(editor, "textBoxChillerWaterDeltaT").Text), 1e-3, unit);
            Get<Button>(editor, "buttonApply").PerformClick();
            Assert.AreEqual(deltaT, chiller.ChillerWaterDeltaT.Value, 1e-3);
        }

        /// <summary>
        /// Chiller Off applied: the editor opened again shows the chiller off, and its Apply with no
        /// change keeps it off.
        /// </summary>
        [TestMethod]
        public void ChillerEditorOpenedAgainShowsTheChillerOffAndKeepsIt()
        {
            Drop("Chiller", ChillerAt);
            Chiller chiller = InRoom<Chiller>().Single();
            var editor = Shown<Welvoro.CoolSim.Forms.Views.ChillerEditorView>(() => MenuEntry(ChillerAt, "Open Chiller Editor").PerformClick());
            Get<RadioButton>(editor, "radioButtonChillerOff").PerformClick();
            Get<Button>(editor, "buttonApply").PerformClick();
            editor = Shown<Welvoro.CoolSim.Forms.Views.ChillerEditorView>(() => MenuEntry(ChillerAt, "Open Chiller Editor").PerformClick());
            Assert.IsTrue(Get<RadioButton>(editor, "radioButtonChillerOff").Checked, "the editor opened again shows the chiller on");
            Get<Button>(editor, "buttonApply").PerformClick();
            Assert.IsFalse(chiller.ChillerOn.Value);
        }

        [TestMethod]
        public void PumpEditorOpensOnAPumpAndKeepsAValue()
        {
            PlacePlant();
            var editor = Shown<Welvoro.CoolSim.Forms.Views.PumpEditorView>(() => MenuEntry(PumpAt, "open Pump Editor").PerformClick());
            TypeAndApply(editor, "textBoxElectricPowerPerUnitFlow", "0.25");
            editor = Shown<Welvoro.CoolSim.Forms.Views.PumpEditorView>(() => DoubleClick(PumpAt));
            try { Assert.AreEqual("0.25", Get<TextBox>(editor, "textBoxElectricPowerPerUnitFlow").Text); }
            finally { editor.Close(); }
        }
    
        /// <summary>
        /// File > Export > Energy Parameters (the File menu's beta entries, as the start builds them)
        /// writes EP_para.py into the folder chosen, which the dialog opens on: the project's.
        /// </summary>
        [TestMethod]
        public void ExportEnergyParametersWritesThePlantsFile()
        {
            PlacePlant();
            string dir = Scratch("energy");
            ((CoolSimPackage)Context.CurrentPackage).FileLoadedFrom = System.IO.Path.Combine(dir, "plant.csp");
            var menus = new CoolSimMenuStripViewSpec();
            typeof(CoolSimMenuStripViewSpec).GetMethod("buildFileMenu", Hidden).Invoke(menus, new object[] { App.IsRunningInBetaMode(Context) });
            var export = menus.GetCommChildren<MenuItemViewSpec>(true).Single(m => m.Name == "ExportEnergyParaItem");
            var command = export.GetCommChildren<Welvoro.CoolSim.Commands.ExportEnergyParaCommand>(true).Single();
            Modal(() => command.Run(export, new Welvoro.Comm.Commands.CommandEventArgs("Checked", export, Context, new Dictionary<string, object>())),
                f => f.AcceptButton.PerformClick());
            string written = System.IO.File.ReadAllText(System.IO.Path.Combine(dir, "EP_para.py"));
            StringAssert.Contains(written, "CS_ep_chiller_efficiency = ");
            StringAssert.Contains(written, "CS_ep_pump_count = ");
            StringAssert.Contains(written, "#END OF PARA");
        }
    }
}

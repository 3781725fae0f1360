using System;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Singletons;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.DataComms;
using Welvoro.CoolSim.Extensions;
using static Welvoro.CoolSim.Test.CoolSimStart;

namespace Welvoro.CoolSim.Test
{
    /// <summary>
    /// The object editors as the program opens them (CoolSimGraphicsComm.OpenEditor for an object
    /// of the room, the Commands pane's action for the project settings): each shows the
    /// object's values through its refresh script and writes a typed value back through its
    /// validate and apply scripts.
    /// </summary>
    [TestClass]
    public class EditorsTest
    {
        EditorViewSpec m_editor;

        [TestCleanup]
        public void CloseEditor()
        {
            m_editor?.CloseOut(Context);
        }

        static IViewSpec Editors
        {
            get { return (IViewSpec)((IViewSpec)((IGuiSpecSystem)App["Dialogs"])[0])["EditorDialogs"]; }
        }

        void Open(CoolSimDoc doc, IGeometryComm obj)
        {
            App.GetCommChildren<CoolSimGraphicsComm>(true).Single().OpenEditor(doc, obj, Context);
            m_editor = Editors.GetCommChildren<EditorViewSpec>(true).Single(e => e.GetGuiAid().GetOriginalObject(Context) == obj);
        }

        /// <summary>Selects the object and presses its "Edit" button in the Tasks panel.</summary>
        void OpenFromTasks(IGeometryComm obj)
        {
            var graphics = (Welvoro.Comm.Graphics.Setup.GraphicsComm)App["GraphicsEngine"];
            var selected = new System.Collections.Generic.Dictionary<string, object> { { "SelectedId", obj.GUID } };
            graphics.HandleCommandEvent(graphics, new Welvoro.Comm.Commands.CommandEventArgs("RequestSelectObject", graphics.GUID, Context, selected, "", Welvoro.Comm.Commands.CommandMode.Targeted));
            var tasks = (Welvoro.CoolSim.Specs.PelneRenCurrentTasksViewSpec)((CommBase)((CommBase)((CommBase)App.GetChildByName("Tasks")).GetChildByName("RootSpec")).GetChildByName("TasksLink")).GetChildByName("TasksGroup");
            tasks.RegenerateTaskList(Context);
            ButtonViewSpec edit = tasks.GetCommChildren<ButtonViewSpec>(false).Single(b => b.Label == "Edit " + obj.Name);
            tasks.HandleCommandEvent(edit, new Welvoro.Comm.Commands.CommandEventArgs("Pressed", tasks.GUID, Context, new System.Collections.Generic.Dictionary<string, object>()));
            m_editor = Editors.GetCommChildren<EditorViewSpec>(true).Single(e => e.GetGuiAid().GetOriginalObject(Context) == obj);
        }

        /// <summary>Runs the Commands pane's action that opens a (modal) editor on a project setting; act works in it, then it is closed.</summary>
        void Open<TAction>(object edited, Action act) where TAction : class
        {
            var pane = (ContainerComm)((ContainerComm)((IGuiSpecSystem)App["Commands"]).Root)["CommonCommands"];
            var action = (Welvoro.Comm.Commands.CommandBase)(object)pane.GetCommChildren<ICommBase>(true).OfType<TAction>().Single();
            DialogsTest.Modal(() => action.Run(null, new Welvoro.Comm.Commands.CommandEventArgs("Pressed", action.GUID, Context, new System.Collections.Generic.Dictionary<string, object>())), f =>
            {
                m_editor = Editors.GetCommChildren<EditorViewSpec>(true).Single(e => e.GetGuiAid().GetOriginalObject(Context) == edited);
                act();
            });
            m_editor = null;
        }

        IViewSpec Field(string name)
        {
            return m_editor.GetCommChildren<IViewSpec>(true).First(v => v.Name == name && v.ControlProxy is IValue);
        }

        string Shown(string name)
        {
            return ((IValue)Field(name).ControlProxy).StringValue;
        }

        /// <summary>A length field's value, in metres.</summary>
        double ShownLength(string name)
        {
            string units = ((dynamic)m_editor.GetGuiAid().GetFromTemp(name, Context)).PreferredUnits;
            return UnitsManager.Instance.ConvertDouble(double.Parse(Shown(name), CultureInfo.InvariantCulture), "Length", units, "m");
        }

        /// <summary>A value typed into a field, in its own units: the field reports the change.</summary>
        void Type(string name, string value)
        {
            IViewSpec field = Field(name);
            ((IValue)field.ControlProxy).StringValue = value;
            ((dynamic)field).FireValueChanged(true);
        }

        void TypeLength(string name, double metres)
        {
            string units = ((dynamic)m_editor.GetGuiAid().GetFromTemp(name, Context)).PreferredUnits;
            Type(name, UnitsManager.Instance.ConvertDouble(metres, "Length", "m", units).ToString(CultureInfo.InvariantCulture));
        }

        /// <summary>
        /// Keys typed one by one into the CRAC's Start (X), each going to the control that has the
        /// keyboard, with the main window up; OK, then the editor opened again shows the value.
        /// </summary>
        [TestMethod]
        public void CracEditorKeepsTheKeyboardWhileAValueIsTypedAndKeepsItOnOk()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            var crac = Add<Crac>(doc, CracId, 3, 3);
            // The main window is up, as Application.Run shows it.
            ((Form)((IViewSpec)App.AppSpec).ControlProxy.RawControl).Show();
            Open(doc, crac);
            TextBox box = DialogsTest.All((Control)Field("Start Point X").ControlProxy.RawControl).OfType<TextBox>().First();
            for (Control c = box.Parent; c != null; c = c.Parent)
                if (c is TabPage page) ((TabControl)page.Parent).SelectedTab = page;
            box.FindForm().Activate();
            box.Focus();
            box.SelectAll();
            Application.DoEvents();
            foreach (char key in "1.75")
            {
                Control focused = Application.OpenForms.Cast<Form>().SelectMany(DialogsTest.All).FirstOrDefault(c => c.Focused);
                if (focused is TextBox keyboard) keyboard.SelectedText = key.ToString();
                Application.DoEvents();
            }
            m_editor.FireEditorOK(true);
            Application.DoEvents();
            Open(doc, crac);
            Assert.AreEqual(1.75, double.Parse(Shown("Start Point X"), CultureInfo.InvariantCulture), 1e-9);
        }

        /// <summary>
        /// The baffle's editor opened from the Model Tree: Start (X) and Dimension (X) typed, OK;
        /// opened again it shows both and the other coordinates as they were, and the tree goes on.
        /// </summary>
        [TestMethod]
        public void BaffleEditorKeepsATypedStartAndSizeOnOk()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            var baffle = Add<Baffle>(doc, "Welvoro.CoolSim.Comms.Baffle", 6, 4);
            Form tree = DialogsTest.Opened(() => DialogsTest.Menu("ModelTreeMenuItem"));
            try
            {
                var fire = tree.GetType().GetMethod("fire", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic);
                fire.Invoke(tree, new object[] { "OpenEditor", new System.Collections.Generic.Dictionary<string, object> { { "Id", baffle.GUID } } });
                m_editor = Editors.GetCommChildren<EditorViewSpec>(true).Single(e => e.GetGuiAid().GetOriginalObject(Context) == baffle);
                double y = ShownLength("Start Point Y"), z = ShownLength("Start Point Z");
                // The size fields lie within the editor, where the user can reach them.
                Control size = (Control)Field("End Point X").ControlProxy.RawControl;
                Assert.IsTrue(size.FindForm().RectangleToClient(size.RectangleToScreen(size.ClientRectangle)).Bottom <= size.FindForm().ClientSize.Height);
                TypeLength("Start Point X", 2.5);
                TypeLength("End Point X", 1.5);
                // The tree's poll (every 300 ms) runs while the editor is open and after its OK.
                void poll() { for (int i = 0; i < 10; i++) { System.Threading.Thread.Sleep(100); Application.DoEvents(); } }
                poll();
                m_editor.FireEditorOK(true);
                poll();
                fire.Invoke(tree, new object[] { "OpenEditor", new System.Collections.Generic.Dictionary<string, object> { { "Id", baffle.GUID } } });
                m_editor = Editors.GetCommChildren<EditorViewSpec>(true).Single(e => e.GetGuiAid().GetOriginalObject(Context) == baffle);
                Assert.AreEqual(2.5, ShownLength("Start Point X"), 1e-4);
                Assert.AreEqual(1.5, ShownLength("End Point X"), 1e-4);
                Assert.AreEqual(y, ShownLength("Start Point Y"), 1e-4);
                Assert.AreEqual(z, ShownLength("Start Point Z"), 1e-4);
            }
            finally { tree.Close(); }
        }

        /// <summary>
        /// A baffle in end-point mode turned 30 degrees about its bottom edge: its editor's
        /// "Length Along Inclined Axis" shows the baffle's length across that edge.
        /// </summary>
        [TestMethod]
        public void BaffleEditorShowsARotatedBafflesInclinedLength()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            var baffle = Add<Baffle>(doc, Id("Welvoro.CoolSim.Comms.Baffle", "Location", "InRoom"), 6, 6.5);
            baffle.UseEndPoints = true;
            baffle.RotationEdge = BaffleEdge.Y_Start_Edge;
            baffle.UpdateRotation(30, Context);
            Open(doc, baffle);
            Assert.AreEqual(baffle.GetBaffleDimensions()[1], ShownLength("End Point Z"), 1e-4);
        }

        /// <summary>The block's "Dimension" fields show its size, and a typed size is its new size.</summary>
        [TestMethod]
        public void BlockEditorShowsAndSetsTheBlocksDimensions()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            var block = Add<RectangularBlock>(doc, Id("Welvoro.CoolSim.Comms.RectangularBlock", "BlockType", "InRoom"), 4, 4);
            Open(doc, block);
            double start = block.Transform.Translation.X.Value - 0.5 * block.Size.X.Value;
            Assert.AreEqual(start, ShownLength("Start Point X"), 1e-4);
            Assert.AreEqual(block.Size.X.Value, ShownLength("End Point X"), 1e-4);

            TypeLength("End Point X", 1.0);
            Assert.AreEqual(1.0, block.Size.X.Value, 1e-6);
            Assert.AreEqual(start + 0.5, block.Transform.Translation.X.Value, 1e-6);
        }

        /// <summary>The CRAC's "Dimension" and "Height" fields show and set its size.</summary>
        [TestMethod]
        public void CracEditorShowsAndSetsTheUnitsDimensions()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            var crac = Add<Crac>(doc, CracId, 3, 3);
            Open(doc, crac);
            Assert.AreEqual(crac.Size.X.Value, ShownLength("End Point X"), 1e-4);

            TypeLength("End Point Y", 2.0);
            Assert.AreEqual(2.0, crac.Size.Y.Value, 1e-6);
        }

        /// <summary>The rack row's "Top Arrow Length" shows its arrow length and sets it.</summary>
        [TestMethod]
        public void RackEditorShowsAndSetsTheTopArrowLength()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            var row = Add<RackRow>(doc, RackRowId, 4, 4);
            Open(doc, row);
            Assert.AreEqual(0.7, double.Parse(Shown("Top Arrow Length"), CultureInfo.InvariantCulture), 1e-4);

            Type("Top Arrow Length", "0.5");
            Assert.AreEqual(0.5, ((Welvoro.Comm.Atoms.DoubleComm)row["Top Arrow Length"]).Value, 1e-6);
        }

        /// <summary>
        /// The supplemental cooler editor, opened from the Tasks panel, shows the cooler's place
        /// and method, and keeps an air flow typed on the thermal page.
        /// </summary>
        [TestMethod]
        public void SupplementalCoolerEditorShowsTheCoolerAndWritesItsFlow()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            var cooler = Add<SupplementalCooler>(doc, Id("Welvoro.CoolSim.Comms.SupplementalCooler"), 4, 4);
            OpenFromTasks(cooler);
            Assert.AreEqual(cooler.Transform.Translation.X.Value - 0.5 * cooler.Size.X.Value, ShownLength("Start Point X"), 1e-4);
            Assert.AreEqual("Supply Temperature", Shown("Cooling Method Choice"));

            Type("Flow Rate", "2000");
            Assert.AreEqual(2000, cooler.FlowRate.GetValueInUnits("cfm"), 1e-6);
        }

        /// <summary>
        /// The supplemental cooler's Make set to Liebert-XDO and its Model to XDO20, OK: opened
        /// again, its editor shows that make and model.
        /// </summary>
        [TestMethod]
        public void SupplementalCoolerEditorShowsTheModelItWasGivenWhenOpenedAgain()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            var cooler = Add<SupplementalCooler>(doc, Id("Welvoro.CoolSim.Comms.SupplementalCooler"), 4, 4);
            Open(doc, cooler);
            Type("MakerName", "Liebert-XDO");
            Type("ModelName", "XDO20");
            m_editor.FireEditorOK(true);
            Open(doc, cooler);
            Assert.AreEqual("Liebert-XDO", Shown("MakerName"));
            Assert.AreEqual("XDO20", Shown("ModelName"));
        }

        /// <summary>
        /// The supplemental cooler's editor with Keep synchronized unticked: Make changed, Reset
        /// shows the cooler's own make again where the editor was, and OK keeps that make.
        /// </summary>
        [TestMethod]
        public void EditorResetShowsTheStoredValuesWhereTheEditorWas()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            var cooler = Add<SupplementalCooler>(doc, Id("Welvoro.CoolSim.Comms.SupplementalCooler"), 4, 4);
            Open(doc, cooler);
            string make = Shown("MakerName");
            ((IEditorProxy)m_editor.ControlProxy).IsSynchronize = false;
            m_editor.FireEditorSynchronize(true);
            Type("MakerName", "Liebert-XDO");
            Form dialog = (Form)m_editor.ControlProxy.RawControl;
            var where = dialog.Location;
            m_editor.FireEditorReset(true);
            Assert.AreEqual(make + " at " + where, Shown("MakerName") + " at " + dialog.Location);
            m_editor.FireEditorOK(true);
            Assert.AreEqual(make, cooler.Make.Value);
        }

        /// <summary>
        /// The supplemental cooler's Rated Frequency shows its frequency (60 Hz at first); 50 Hz
        /// picked there, OK, is the cooler's frequency and is shown when the editor opens again.
        /// </summary>
        [TestMethod]
        public void SupplementalCoolerEditorShowsAndKeepsTheRatedFrequency()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            var cooler = Add<SupplementalCooler>(doc, Id("Welvoro.CoolSim.Comms.SupplementalCooler"), 4, 4);
            Open(doc, cooler);
            Assert.AreEqual("60 Hz", Shown("RatedFrequency"));
            Type("RatedFrequency", "50 Hz");
            m_editor.FireEditorOK(true);
            Assert.AreEqual(0, cooler.Frequency.Value);
            Open(doc, cooler);
            Assert.AreEqual("50 Hz", Shown("RatedFrequency"));
        }

        /// <summary>
        /// The post-processing editor shows the project's own scales and pathlines, and an edit
        /// writes back without resetting the others.
        /// </summary>
        [TestMethod]
        public void PostProcessingEditorShowsAndKeepsTheProjectsSettings()
        {
            Room(12, 3, 9);
            var post = (AdvPostProcessingComm)((ContainerComm)Context.CurrentPackage)["Post Processing"];
            post.Pathlines.Value = "High";
            post.TemperatureAutoScale.Value = false;
            post.MinTemperature.Value = 290;
            post.MaxTemperature.Value = 300;
            Open<Welvoro.CoolSim.Actions.ActionOpenAdvPostProcessingEditor>(post, () =>
            {
                Assert.AreEqual("High", Shown("Pathlines"));
                Assert.AreEqual("False", Shown("TemperatureAutoScale"));
                Type("NumberOfTempContour", "2");
            });
            Assert.AreEqual(2, ((Welvoro.Comm.Atoms.IntegerComm)post["NumberOfTempContour"]).Value);
            Assert.AreEqual("High", post.Pathlines.Value);
            Assert.AreEqual(290, post.MinTemperature.Value, 1e-6);
            Assert.AreEqual(300, post.MaxTemperature.Value, 1e-6);
        }
    }
}

using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.DataComms;
using static Welvoro.CoolSim.Test.CoolSimStart;
using static Welvoro.CoolSim.Test.DialogsTest;

namespace Welvoro.CoolSim.Test
{
    /// <summary>
    /// The project's own settings, set in their editors from the Simulation menu and OK'd, and an
    /// object's value OK'd in its editor, mark the design changed and are written by File > Save.
    /// </summary>
    [TestClass]
    public class MarkedChangesTest
    {
        readonly SaveJobsTest m_save = new SaveJobsTest();

        static CoolSimPackage Package => (CoolSimPackage)App.Session.CurrentContext.CurrentPackage;

        /// <summary>The main window shown, then File > New (a design left open is not kept), as the user starts.</summary>
        [TestInitialize]
        public void ShowRoom()
        {
            m_save.ShowRoom();
            FileJobsTest.AnswerDialog(null, () => Menu("NewMenuItem"), "Don't Save");
            // The one design the program holds, as after its start (other tests leave theirs).
            foreach (var other in App.GetCommChildren<Welvoro.Comm.Containers.IPackageComm>(false).Where(p => p != Package).ToList())
                other.RemoveFromParent();
            // The tests' context on that design, as the session's is.
            ((Welvoro.Comm.Extensions.SessionComm)App.Session).UpdateContext(Context);
        }

        /// <summary>File > New again (a design left changed is not kept), and the main window hidden.</summary>
        [TestCleanup]
        public void HideMain()
        {
            FileJobsTest.AnswerDialog(null, () => Menu("NewMenuItem"), "Don't Save");
            m_save.HideMain();
        }

        /// <summary>
        /// The design's part, in the editor the menu item opens: the field (when given) set to the
        /// value, then the button pressed.
        /// </summary>
        static void Edit(string menuItem, string part, string button, string field = null, string value = null)
        {
            var edited = Package[part];
            var editors = (IViewSpec)((IViewSpec)((IGuiSpecSystem)App["Dialogs"])[0])["EditorDialogs"];
            Modal(() => Menu(menuItem), f =>
            {
                if (field != null)
                {
                    var editor = editors.GetCommChildren<EditorViewSpec>(true).Single(e => e.GetGuiAid().GetOriginalObject(Context) == edited);
                    IViewSpec box = editor.GetCommChildren<IViewSpec>(true).First(v => v.Name == field && v.ControlProxy is IValue);
                    ((IValue)box.ControlProxy).StringValue = value;
                    ((dynamic)box).FireValueChanged(true);
                }
                All(f).OfType<Button>().First(b => b.Text == button).PerformClick();
            });
        }

        /// <summary>
        /// The saved design's part, in the editor the menu item opens: the field set to the value,
        /// OK; the design shows as changed and File > Save writes it; the part is returned.
        /// </summary>
        static ContainerComm SetAndSave(string menuItem, string part, string field, string value)
        {
            EditAndSave(() => Edit(menuItem, part, "OK", field, value));
            return (ContainerComm)Package[part];
        }

        /// <summary>The design saved, then edited: it shows as changed and File > Save writes it.</summary>
        static void EditAndSave(System.Action edit)
        {
            string dir = Scratch("marked"), file = Path.Combine(dir, "changed.csp");
            Package.Save(Path.Combine(dir, "room.csp"));
            var before = System.DateTime.UtcNow;
            edit();
            SaveJobsTest.ShownAsChanged();
            FileJobsTest.AnswerDialog(file, () => Menu("SaveMenuItem"));
            Assert.IsTrue(File.GetLastWriteTimeUtc(Package.LastKnownFileLocation) > before, "not written");
            Assert.IsFalse(Package.IsModified || Package.IsPostModified, "not saved");
        }

        /// <summary>A PDU's Heat Load typed in the editor its double-click opens, OK: marked and saved.</summary>
        [TestMethod]
        public void ObjectEditorChangeIsMarkedAndKept()
        {
            var doc = (CoolSimDoc)App.Session.CurrentContext.CurrentRootDocument;
            var pdu = Add<PDU>(doc, Id("Welvoro.CoolSim.Comms.PDU", "BlockType", "InRoom"), 4, 4);
            EditAndSave(() =>
            {
                EditorViewSpec editor = EditorUnitsTest.Open(doc, pdu);
                ((IUnitsView)EditorUnitsTest.Field(editor, "Heat Load").ControlProxy).Units = "W";
                EditorUnitsTest.Type(editor, "Heat Load", "1500");
                editor.FireEditorOK(true);
            });
            Assert.AreEqual(1500, pdu.HeatLoad.GetValueInUnits("W"), 1e-6);
        }

        /// <summary>A duct's Length typed in the Duct Designer its double-click opens (Tab), Apply: marked and saved.</summary>
        [TestMethod]
        public void DuctDesignerChangeIsMarkedAndKept()
        {
            var doc = (CoolSimDoc)App.Session.CurrentContext.CurrentRootDocument;
            var duct = Add<NewDuct>(doc, Id("Welvoro.CoolSim.Comms.NewDuct"), 6, 6);
            EditAndSave(() =>
            {
                Form designer = Editor(doc, duct);
                TextBox box = Get<TextBox>(Get<ContainerControl>(designer, "lengthMDSlider"), "textBoxValue");
                designer.Activate();
                box.Focus();
                box.Text = "4";
                designer.SelectNextControl(box, true, true, true, true);
                Click(designer, "buttonApply");
            });
            Assert.AreEqual(4, duct.Size.X.Value, 1e-6);
        }

        /// <summary>A PDU moved in its editor, the design saved, then Ctrl+Z (the PDU back): marked and saved.</summary>
        [TestMethod]
        public void UndoOfAMoveIsMarkedAndKept()
        {
            var doc = (CoolSimDoc)App.Session.CurrentContext.CurrentRootDocument;
            var pdu = Add<PDU>(doc, Id("Welvoro.CoolSim.Comms.PDU", "BlockType", "InRoom"), 4, 4);
            EditorViewSpec editor = EditorUnitsTest.Open(doc, pdu);
            EditorUnitsTest.Type(editor, "Start Point X", "6");
            editor.FireEditorOK(true);
            EditAndSave(() => View3DTest.Key(Keys.Control | Keys.Z));
            Assert.AreEqual(4, pdu.Transform.Translation.X.Value, 1e-6);
        }

        /// <summary>
        /// A sensor's editor opened (not marked), its Start X typed: marked and saved; then its
        /// rename is marked.
        /// </summary>
        [TestMethod]
        public void SensorEditorChangeIsMarkedAndKept()
        {
            var doc = (CoolSimDoc)App.Session.CurrentContext.CurrentRootDocument;
            var sensor = Add<Sensor>(doc, "Welvoro.CoolSim.Comms.Sensor", 2, 2);
            Form editor = null;
            try
            {
                EditAndSave(() =>
                {
                    editor = Editor(doc, sensor);
                    Assert.IsFalse(Package.IsModified, "marked as the editor opened");
                    Get<TextBox>(editor, "StartXtextBox").Text = "3";
                });
                Assert.AreEqual(3 + sensor.Size.X.Value / 2, sensor.Transform.Translation.X.Value, 1e-6);
                Get<TextBox>(editor, "SensorNameTextBox").Text = "SensA";
                Click(editor, "RenameButton");
                SaveJobsTest.ShownAsChanged();
            }
            finally { editor?.Close(); }
        }

        /// <summary>The Room editor's return air through a ceiling plenum, OK: marked and saved.</summary>
        [TestMethod]
        public void RoomEditorChangeIsMarkedAndKept()
        {
            var doc = (CoolSimDoc)App.Session.CurrentContext.CurrentRootDocument;
            EditAndSave(() =>
            {
                Form editor = Editor(doc, doc.GetRoom());
                Get<RadioButton>(editor, "raisedFloorCeilingPlenum").Checked = true;
                Click(editor, "buttonClose");
            });
            Assert.IsTrue(doc.GetRoom().CeilingReturn);
        }

        /// <summary>Two CRACs grouped, the group's Start X set in the Group Editor, Apply: marked and saved.</summary>
        [TestMethod]
        public void GroupEditorChangeIsMarkedAndKept()
        {
            var doc = (CoolSimDoc)App.Session.CurrentContext.CurrentRootDocument;
            var a = Add<Crac>(doc, CracId, 3, 3);
            EditJobsTest.Select(a, Add<Crac>(doc, CracId, 6, 3));
            EditJobsTest.Choose("GroupMenuItem");
            EditJobsTest.Select(a);
            double x = a.Transform.Translation.X.Value;
            EditAndSave(() => Modal(() => new Commands.EditGroupCommand().Run(null, new CommandEventArgs("EditGroup", "", Context, new Dictionary<string, object>())), f =>
            {
                Get<NumericUpDown>(f, "startXNumericUpDown").Value += 1;
                Get<Button>(f, "applyButton").PerformClick();
            }));
            Assert.AreEqual(x + 1, a.Transform.Translation.X.Value, 1e-3);
        }

        /// <summary>
        /// The beta Canvas's chiller, in the editor its double-click opens: Entering Water
        /// Temperature 9, Apply: marked and saved; then renamed: marked and saved.
        /// </summary>
        [TestMethod]
        public void ChillerEditorChangeIsMarkedAndKept()
        {
            var doc = (CoolSimDoc)App.Session.CurrentContext.CurrentRootDocument;
            var chiller = Add<Chiller>(doc, Id("Welvoro.CoolSim.Comms.Chiller", "ExpectRaisedFloor", "False", "ExpectCeilingReturn", "False"), 3, 3);
            string unit = null;
            EditAndSave(() =>
            {
                Form editor = Editor(doc, chiller);
                unit = Get<ComboBox>(editor, "comboBoxWaterTemperatureUnit").Text;
                Get<TextBox>(editor, "textBoxEnteringWaterTemperature").Text = "9";
                Click(editor, "buttonApply");
            });
            Assert.AreEqual(9, chiller.WaterTemperature.GetValueInUnits(unit), 1e-6);
            RenameAndSave(doc, chiller, "textBoxChillerName", "ChillerA");
        }

        /// <summary>
        /// The beta Canvas's pump, in the editor its double-click opens: Electric Power Per Unit of
        /// Flow 70, Apply: marked and saved; then renamed: marked and saved.
        /// </summary>
        [TestMethod]
        public void PumpEditorChangeIsMarkedAndKept()
        {
            var doc = (CoolSimDoc)App.Session.CurrentContext.CurrentRootDocument;
            var pump = Add<Welvoro.CoolSim.Comms.Pump>(doc, Id("Welvoro.CoolSim.Comms.Pump", "ExpectRaisedFloor", "False", "ExpectCeilingReturn", "False"), 6, 6);
            EditAndSave(() =>
            {
                Form editor = Editor(doc, pump);
                Get<TextBox>(editor, "textBoxElectricPowerPerUnitFlow").Text = "70";
                Click(editor, "buttonApply");
            });
            Assert.AreEqual(70, pump.ElectricPower.Value, 1e-6);
            RenameAndSave(doc, pump, "textBoxPumpName", "PumpA");
        }

        /// <summary>The part, in the editor its double-click opens: the name typed in its box, Rename, then Cancel: marked and saved.</summary>
        static void RenameAndSave(CoolSimDoc doc, ICommBase part, string box, string name)
        {
            EditAndSave(() =>
            {
                Form editor = Editor(doc, part);
                Get<TextBox>(editor, box).Text = name;
                Click(editor, "buttonRename");
                Click(editor, "buttonCancel");
            });
            Assert.AreEqual(name, part.Name);
        }

        [TestMethod]
        public void CracParameterVariationIsMarkedAndKept()
        {
            Add<Crac>((CoolSimDoc)App.Session.CurrentContext.CurrentRootDocument, CracId, 3, 3);
            var variation = SetAndSave("CracFailureAnalysisMenuItem", "CRAC Parameter Variation", "Variations", "2");
            Assert.AreEqual(3, ((IntegerComm)variation["NumberOfTrials"]).Value);
        }

        [TestMethod]
        public void PlotSetupIsMarkedAndKept()
        {
            var post = (AdvPostProcessingComm)SetAndSave("AdvPostMenuItem", "Post Processing", "Pathlines", "High");
            Assert.AreEqual("High", post.Pathlines.Value);
        }

        /// <summary>
        /// A Plot Setup change alone makes File > Open, File > Exit and the main window's close box
        /// ask to save it (answered Cancel: the design stays).
        /// </summary>
        [TestMethod]
        public void PlotSetupChangeIsAskedForOnOpenExitAndClose()
        {
            string other = Path.Combine(Scratch("marked"), "other.csp");
            Package.Save(other);
            Package.Save(Path.Combine(Scratch("marked"), "room.csp"));
            var room = Package;
            Edit("AdvPostMenuItem", "Post Processing", "OK", "Pathlines", "Low");
            FileJobsTest.AnswerDialog(other, () => Menu("OpenProjectMenuItem"), "Open", "Cancel");
            Assert.AreSame(room, Package, "File > Open replaced the design");
            SaveJobsTest.AsksToSave(() => Menu("ExitMenuItem"));
            SaveJobsTest.AsksToSave(() => ((Form)((IViewSpec)App.AppSpec).ControlProxy.RawControl).Close());
        }

        /// <summary>Plot Setup's Pathlines set, then Close (its editor synchronized, as by default): kept, marked and saved.</summary>
        [TestMethod]
        public void PlotSetupClosedIsMarkedAndKept()
        {
            EditAndSave(() => Edit("AdvPostMenuItem", "Post Processing", "Close", "Pathlines", "Low"));
            Assert.AreEqual("Low", ((AdvPostProcessingComm)Package["Post Processing"]).Pathlines.Value);
        }

        /// <summary>Plot Setup opened again and closed with no change keeps the mark of the earlier OK.</summary>
        [TestMethod]
        public void PlotSetupCancelledKeepsTheEarlierMark()
        {
            Package.Save(Path.Combine(Scratch("marked"), "room.csp"));
            Edit("AdvPostMenuItem", "Post Processing", "OK", "Pathlines", "Low");
            Edit("AdvPostMenuItem", "Post Processing", "Close");
            SaveJobsTest.ShownAsChanged();
        }

        /// <summary>The design shows as unchanged: no "*" in the title.</summary>
        static void NotMarked(string after)
        {
            View3DTest.Pump();
            StringAssert.DoesNotMatch(((Form)((IViewSpec)App.AppSpec).ControlProxy.RawControl).Text, new System.Text.RegularExpressions.Regex(@"\* "), after);
        }

        /// <summary>
        /// A sensor off the display's rounding, saved; its editor opened and closed: not marked, not
        /// moved; again in US units (Edit > Options, Units), where its start Z in feet, back in
        /// metres, is off its start Z rounded in metres.
        /// </summary>
        [TestMethod]
        public void SensorEditorClosedWithNoChangeIsNotMarked()
        {
            var doc = (CoolSimDoc)App.Session.CurrentContext.CurrentRootDocument;
            var sensor = Add<Sensor>(doc, "Welvoro.CoolSim.Comms.Sensor", 2.6693231, 2.5453147);
            Package.Save(Path.Combine(Scratch("marked"), "room.csp"));
            string place = sensor.Transform.Translation.ShortString;
            Click(Editor(doc, sensor), "CloseButton");
            NotMarked("sensor editor closed");
            Assert.AreEqual(place, sensor.Transform.Translation.ShortString);
            UnitSystem("US");
            try { Click(Editor(doc, sensor), "CloseButton"); }
            finally { UnitSystem("SI"); }
            NotMarked("sensor editor closed in US units");
            Assert.AreEqual(place, sensor.Transform.Translation.ShortString);
        }

        /// <summary>Edit > Options, Units: the unit system picked, OK.</summary>
        static void UnitSystem(string system) => Options("Units", (prefs, dialog, tree) =>
        {
            var units = (ComboBox)prefs.GetCommChildren<ChoiceViewSpec>(true).First(v => v.Name == "Default Unit System").ControlProxy.RawControl;
            units.SelectedIndex = units.FindStringExact(system);
        });

        /// <summary>A tile row saved; in its editor the pointer put in Start (Z), then Close: not marked.</summary>
        [TestMethod]
        public void TileRowEditorClosedWithNoChangeIsNotMarked()
        {
            var doc = (CoolSimDoc)App.Session.CurrentContext.CurrentRootDocument;
            var row = Add<TileRow>(doc, TileRowId, 3, 3);
            Package.Save(Path.Combine(Scratch("marked"), "room.csp"));
            EditorViewSpec editor = EditorUnitsTest.Open(doc, row);
            Form form = ((Control)editor.ControlProxy.RawControl).FindForm();
            All((Control)EditorUnitsTest.Field(editor, "Start Point Z").ControlProxy.RawControl).OfType<TextBox>().First().Focus();
            Button close = All(form).OfType<Button>().First(b => b.Text == "Close");
            close.Focus();
            close.PerformClick();
            NotMarked("tile row editor closed");
        }

        /// <summary>A duct saved; in the Duct Designer the pointer put in Length, then Apply: not marked.</summary>
        [TestMethod]
        public void DuctDesignerAppliedWithNoChangeIsNotMarked()
        {
            var doc = (CoolSimDoc)App.Session.CurrentContext.CurrentRootDocument;
            var duct = Add<NewDuct>(doc, Id("Welvoro.CoolSim.Comms.NewDuct"), 6, 6);
            Package.Save(Path.Combine(Scratch("marked"), "room.csp"));
            Form designer = Editor(doc, duct);
            designer.Activate();
            Get<TextBox>(Get<ContainerControl>(designer, "lengthMDSlider"), "textBoxValue").Focus();
            Get<Button>(designer, "buttonApply").Focus();
            Click(designer, "buttonApply");
            NotMarked("Duct Designer applied");
        }

        /// <summary>A CRAC saved, its editor left open, File > New: the new design is unchanged.</summary>
        [TestMethod]
        public void NewWithAnEditorOpenIsNotMarked()
        {
            var doc = (CoolSimDoc)App.Session.CurrentContext.CurrentRootDocument;
            var crac = Add<Crac>(doc, CracId, 3, 3);
            Package.Save(Path.Combine(Scratch("marked"), "room.csp"));
            EditorUnitsTest.Open(doc, crac);
            Menu("NewMenuItem");
            NotMarked("File > New");
        }

        /// <summary>A Model Tree left open across File > Open; a PDU's editor opened from it and closed: not marked.</summary>
        [TestMethod]
        public void EditorFromAModelTreeKeptAcrossOpenIsNotMarked()
        {
            var doc = (CoolSimDoc)App.Session.CurrentContext.CurrentRootDocument;
            Add<PDU>(doc, Id("Welvoro.CoolSim.Comms.PDU", "BlockType", "InRoom"), 4, 4);
            string file = Path.Combine(Scratch("marked"), "room.csp");
            FileJobsTest.AnswerDialog(file, () => Menu("SaveAsMenuItem"));
            Form tree = Opened(() => Menu("ModelTreeMenuItem"));
            try
            {
                FileJobsTest.AnswerDialog(file, () => Menu("OpenProjectMenuItem"));
                // The tree's poll (every 300 ms) has seen the opened design when the user double-clicks.
                for (int i = 0; i < 10; i++) { Application.DoEvents(); System.Threading.Thread.Sleep(60); }
                var pdu = ((CoolSimDoc)App.Session.CurrentContext.CurrentRootDocument).GetActiveChildrenUnderRoot<PDU>(Context).Single();
                Opened(() => tree.GetType().GetMethod("fire", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic)
                    .Invoke(tree, new object[] { "OpenEditor", new Dictionary<string, object> { { "Id", pdu.GUID } } })).Close();
                NotMarked("PDU editor from the Model Tree");
            }
            finally { tree.Close(); }
        }
    }
}

/*
 * Tests that open CoolSim's dialogs through the same menu items, commands and editor calls the
 * program uses, type into their controls and check what is written back to the document. Modeless
 * forms are found by comparing Application.OpenForms before and after an action (Opened). Modal
 * dialogs are handled by Modal, which polls for the new modal form from a WinForms timer while the
 * opening call is still blocked. Controls and private handlers are reached by reflection on their
 * field and method names (Get, Call). Each test builds a 12 x 3 x 9 room with Room and adds
 * objects with Add, and forms it opens are closed in finally blocks so a failed assertion leaves
 * no editor open.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Extensions;
using static Welvoro.CoolSim.Test.CoolSimStart;

namespace Welvoro.CoolSim.Test
{
    /// <summary>
    /// CoolSim's dialogs (013 src/Forms), each opened from the menu item, toolbar button or
    /// command that opens it in the program.
    /// </summary>
    [TestClass]
    public class DialogsTest
    {
        /// <summary>Chooses the menu item of this name, as a click on it does.</summary>
        internal static void Menu(string name)
        {
            // First throws if no menu item in the application's view specs has this name.
            // PerformClick runs the item's Click handlers synchronously, so an item that shows a
            // modal dialog does not return until that dialog closes; such items are wrapped in
            // Modal.
            var item = App.GetCommChildren<MenuItemViewSpec>(true).First(m => m.Name == name);
            ((ToolStripMenuItem)item.ControlProxy.RawControl).PerformClick();
        }

        /// <summary>The form the action opens (modeless, as the editors open).</summary>
        internal static Form Opened(Action action)
        {
            // Snapshot of the forms already open, so the one the action adds can be told apart.
            var before = Application.OpenForms.Cast<Form>().ToList();
            action();
            // Lets queued window messages run, so a form the action shows is in OpenForms before
            // the comparison.
            Application.DoEvents();
            // Single throws unless the action opened exactly one new form. A modal form would
            // block action() and never reach this line, so this suits only modeless forms.
            return Application.OpenForms.Cast<Form>().Except(before).Single();
        }

        /// <summary>A control of the form, by its field name.</summary>
        internal static T Get<T>(object form, string name)
        {
            // Looks the field up on the form's runtime type with instance, public and non-public
            // flags, which is how designer-generated control fields are found. An unknown name
            // gives a null FieldInfo and a NullReferenceException; a field of another type fails
            // the cast.
            return (T)form.GetType().GetField(name, System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Public).GetValue(form);
        }

        internal static void Click(object form, string button)
        {
            Button b = Get<Button>(form, button);
            // The user first brings up the tab page that holds the button.
            for (Control c = b.Parent; c != null; c = c.Parent)
                if (c is TabPage page) ((TabControl)page.Parent).SelectedTab = page;
            // Button.PerformClick raises Click only if the button can be selected, and a button on
            // an unselected tab page is not visible, so without the loop above the click would
            // silently do nothing.
            b.PerformClick();
            // Lets the work the click queued run before the test checks its result.
            Application.DoEvents();
        }

        /// <summary>
        /// Single throws if the application has no graphics comm or more than one.
        /// </summary>
        static CoolSimGraphicsComm Graphics => App.GetCommChildren<CoolSimGraphicsComm>(true).Single();

        [TestMethod]
        public void RoomEditorRefusesAZeroSizeAndWritesTheNewSizeBack()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            Room room = doc.GetRoom();
            Form editor = Opened(() => Graphics.OpenEditor(doc, room, Context));
            try
            {
                TextBox x = Get<TextBox>(editor, "dimXtextBox");
                string unit = Get<ComboBox>(editor, "dimensionXUnitComboBox").Text;
                // The box is compared in the unit its combo box shows, so the check does not
                // depend on the display unit; 1e-3 allows for the rounding of the displayed text.
                Assert.AreEqual(room.Size.X.GetValueInUnits(unit), double.Parse(x.Text), 1e-3);
                x.Text = "0";
                Click(editor, "applyButton");
                StringAssert.Contains(Get<Label>(editor, "m_problem").Text, "needs a number above 0.");
                // Value, in the stored unit, still equals the 12 the room was built with, so the
                // refused 0 wrote nothing.
                Assert.AreEqual(12, room.Size.X.Value, 1e-6);
                x.Text = "20";
                Click(editor, "applyButton");
                // The accepted 20 is read back in the same displayed unit it was typed in.
                Assert.AreEqual(20, room.Size.X.GetValueInUnits(unit), 1e-3);
            }
            finally { editor.Close(); }
        }

        /// <summary>
        /// A room supplied directly (no raised floor), switched back to a raised floor and
        /// applied, gets the raised floor's supply plenum (a plenum of 0 is no raised floor).
        /// </summary>
        [TestMethod]
        public void RoomEditorSwitchedBackToARaisedFloorKeepsAPlenum()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            Room room = doc.GetRoom();
            Form editor = Opened(() => Graphics.OpenEditor(doc, room, Context));
            try
            {
                // PerformClick on a radio button checks it, as a user click does; applying this
                // first gives the room no raised floor before it is switched back.
                Get<RadioButton>(editor, "nonRaisedFloorRadioButton").PerformClick();
                Click(editor, "applyButton");
                Assert.IsFalse(room.RaisedFloor);
                Get<RadioButton>(editor, "raisedFloorRadioButton").PerformClick();
                Click(editor, "applyButton");
                string unit = Get<ComboBox>(editor, "supplyPlenumHeightUnitComboBox").Text;
                // The plenum is read in the unit its combo box shows, so the expected value is in
                // that unit.
                Assert.AreEqual(0.4572, room.SupplyPlenumHeight.GetValueInUnits(unit), 1e-6);
            }
            finally { editor.Close(); }
        }

        /// <summary>
        /// Edit > Options, General: the session-days setting has a field to type into; 9 typed,
        /// OK, is the preference.
        /// </summary>
        [TestMethod]
        public void OptionsTakeTheSessionDaysTyped()
        {
            // The dialog and tree are not needed here; only the days field is set.
            SessionDays((dialog, tree, days) => days.Value = 9);
        }

        /// <summary>Edit > Options, General: type gives the session-days field 9 (the dialog and its page tree at hand), then OK.</summary>
        internal static void SessionDays(Action<Form, TreeView, NumericUpDown> type)
        {
            Options("General", (prefs, dialog, tree) =>
            {
                // The field is found through its IntegerViewSpec named "Days To Recycle" and cast
                // to the NumericUpDown it is drawn as.
                var days = (NumericUpDown)prefs.GetCommChildren<IntegerViewSpec>(true).First(v => v.Name == "Days To Recycle").ControlProxy.RawControl;
                // A field that is hidden or narrower than 30 pixels counts as no field; the
                // message carries its bounds.
                Assert.IsTrue(days.Visible && days.Width >= 30, "no field to type into: " + days.Bounds);
                type(dialog, tree, days);
            });
            // After OK the value is read from the Preferences comm under "Advanced/Session",
            // although the page picked in the tree was "General".
            Assert.AreEqual(9, ((IPreferencesComm)App["Preferences"]).GetPreferenceAsInt("Advanced/Session", "Days To Recycle", Context));
        }

        /// <summary>Edit > Options, the page picked in its tree; act works in the dialog (its view spec, form and tree at hand), then OK.</summary>
        internal static void Options(string page, Action<PreferenceDialogViewSpec, Form, TreeView> act)
        {
            // Menu is called directly, not through Modal, so this relies on the preferences dialog
            // not being shown modally; otherwise this call would not return until the dialog
            // closed.
            Menu("OptionsMenuItem");
            var prefs = App.GetCommChildren<PreferenceDialogViewSpec>(true).Single();
            var dialog = (Form)prefs.ControlProxy.RawControl;
            // Single throws unless the dialog holds exactly one tree view.
            var tree = Controls(dialog).OfType<TreeView>().Single();
            // Only the root nodes are searched, so the page must be a top-level node of the tree.
            tree.SelectedNode = tree.Nodes.Cast<TreeNode>().First(n => n.Text == page);
            // Lets the dialog bring up the picked page before act looks for its controls.
            Application.DoEvents();
            act(prefs, dialog, tree);
            // The first button captioned OK is pressed after act, so the preference is stored
            // before the caller checks it.
            Controls(dialog).OfType<Button>().First(b => b.Text == "OK").PerformClick();
        }

        /// <summary>The text of the message box the action shows over the dialog, closed again.</summary>
        static string Message(Form dialog, Action action)
        {
            string text = null;
            // The text is the message box's caption followed by the text of every control in it,
            // one per line. under is the dialog itself, so the open modal dialog is not taken for
            // the message box.
            Modal(action, f => text = string.Join("\n", new[] { f.Text }.Concat(f.Controls.Cast<Control>().SelectMany(All).Select(c => c.Text))), dialog);
            return text;
        }

        /// <summary>
        /// Yields the control, then every descendant depth-first, each before its own children.
        /// </summary>
        internal static IEnumerable<Control> All(Control c) => new[] { c }.Concat(c.Controls.Cast<Control>().SelectMany(All));

        /// <summary>Runs the action that opens a modal dialog, hands the dialog to act, then closes it.</summary>
        internal static void Modal(Action open, Action<Form> act, Form under = null)
        {
            // failure and opened are set inside the timer's Tick and read after open() returns.
            Exception failure = null;
            bool opened = false;
            // A WinForms timer ticks on the UI thread from whatever message loop is running,
            // including the one a modal ShowDialog runs, so act can work on the dialog while
            // open() is still blocked inside it.
            var timer = new Timer { Interval = 200 };
            timer.Tick += (o, e) =>
            {
                // The form under is skipped, so a dialog opened over another modal dialog is the
                // one handed to act.
                Form f = Application.OpenForms.Cast<Form>().FirstOrDefault(x => x.Modal && x != under);
                if (f == null) return;
                // Stopped before act runs, so a tick during act, for example from DoEvents or a
                // nested Modal, cannot pick the same form again.
                timer.Stop();
                opened = true;
                // An exception thrown inside Tick would surface through the dialog's message loop,
                // so it is kept and rethrown after open() returns.
                try { act(f); } catch (Exception x) { failure = x; }
                // The dialog is closed whatever act did, which lets the blocked open() return.
                f.Close();
            };
            timer.Start();
            // The timer is stopped and disposed even if open() throws, so it never ticks into a
            // later test.
            try { open(); }
            finally { timer.Stop(); timer.Dispose(); }
            // Fails when open() returned without a modal form ever being seen, such as when no
            // dialog was shown.
            Assert.IsTrue(opened, "no dialog opened");
            // Rethrowing through ExceptionDispatchInfo keeps the stack trace of the failure inside
            // act.
            if (failure != null) System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw();
        }

        [TestMethod]
        public void PreSimulationReportListsTheRoomAndItsCracs()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            Add<Crac>(doc, CracId, 3, 3);
            var rows = new List<string>();
            Modal(() => Menu("PreSimulationReportMenuItem"), f =>
                rows.AddRange(Get<ListView>(f, "reportListView").Items.Cast<ListViewItem>().Select(i => i.Text + " = " + i.SubItems[1].Text)));
            // The dimensions row shows the 12, 3 and 9 the room was built with.
            CollectionAssert.Contains(rows, "Room dimensions = 12 m X 3 m X 9 m");
            CollectionAssert.Contains(rows, "Number of Downflow CRAC units = 1");
        }

        /// <summary>The editor the program opens on a double-click of the object.</summary>
        internal static Form Editor(CoolSimDoc doc, ICommBase obj)
        {
            // obj must be a geometry comm or the cast throws.
            return Opened(() => Graphics.OpenEditor(doc, (Welvoro.Comm.Graphics.Interfaces.IGeometryComm)obj, Context));
        }

        [TestMethod]
        public void TileLeakageRefusesMoreThan30PercentAndWritesTheLeakageBack()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            Room room = doc.GetRoom();
            Form editor = Editor(doc, room);
            try
            {
                // The tile leakage dialog is modal and opens from a button inside the room editor.
                Modal(() => Click(editor, "tileLeakageButton"), f =>
                {
                    var percent = Get<NumericUpDown>(f, "percentTotalFlowrateNumericUpDown");
                    Assert.AreEqual((decimal)room.PercentOfTotalFlowrate.Value, percent.Value);
                    // Setting 40 shows the refusal as a message box over the leakage dialog while
                    // the value is being set, so the message is caught from within Modal with f as
                    // the form to skip.
                    string refusal = Message(f, () => percent.Value = 40);
                    StringAssert.Contains(refusal, "Tile leakage can't be more than 30%.");
                    // The refused 40 is replaced by 0, not kept.
                    Assert.AreEqual(0, percent.Value);
                    // The percent-of-total-flow option is checked before 12 is set, so that mode
                    // is the one applied.
                    Get<RadioButton>(f, "percentOfTotalFlowrateRadioButton").Checked = true;
                    percent.Value = 12;
                    Get<Button>(f, "buttonApply").PerformClick();

                });
                // Checked after Modal returns, when the leakage dialog has been closed.
                Assert.AreEqual(12, room.PercentOfTotalFlowrate.Value, 1e-9);
            }
            finally { editor.Close(); }
        }

        [TestMethod]
        public void PumpEditorRefusesAnEmptyNameAndWritesItsPowerBack()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            Pump pump = Add<Pump>(doc, "Welvoro.CoolSim.Comms.Pump", 2, 2);
            Form editor = Editor(doc, pump);
            try
            {
                Assert.AreEqual(pump.Name, Get<TextBox>(editor, "textBoxPumpName").Text);
                Get<TextBox>(editor, "textBoxPumpName").Text = "";
                // The refusal comes as dialogs; CloseDialogs gives back their texts.
                List<string> refusal = CloseDialogs(() => Click(editor, "buttonRename"));
                StringAssert.Contains(string.Join("\n", refusal), "Some values aren't valid.");
                // The refused rename leaves the pump with the name it had.
                Assert.AreEqual("Pump_0", pump.Name);
                Get<TextBox>(editor, "textBoxElectricPowerPerUnitFlow").Text = "7.5";
                Click(editor, "buttonApply");
                Assert.AreEqual(7.5, pump.ElectricPower.Value, 1e-9);
            }
            finally { editor.Close(); }
        }

        [TestMethod]
        public void SensorEditorMovesTheSensorKeepsItInTheRoomAndRefusesAnEmptyName()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            Sensor sensor = Add<Sensor>(doc, "Welvoro.CoolSim.Comms.Sensor", 2, 2);
            Form editor = Editor(doc, sensor);
            try
            {
                TextBox x = Get<TextBox>(editor, "StartXtextBox");
                // The box and the translation may differ by a constant; offset keeps that
                // difference, so with a box of 2 and a translation of 2.1, typing 5 should move
                // the sensor to 5.1.
                double offset = sensor.Transform.Translation.X.Value - double.Parse(x.Text);
                x.Text = "5";
                // The move happens as the text changes, with no Apply click.
                Assert.AreEqual(5 + offset, sensor.Transform.Translation.X.Value, 1e-6);
                // A place past the room's far wall is refused: the box falls back to the wall.
                x.Text = "500";
                // 12 is the room's X size from Room(12, 3, 9).
                Assert.AreEqual("12", x.Text);
                Assert.AreEqual(12 + offset, sensor.Transform.Translation.X.Value, 1e-6);
                Get<TextBox>(editor, "SensorNameTextBox").Text = "";
                StringAssert.Contains(string.Join("\n", CloseDialogs(() => Click(editor, "RenameButton"))), "Some values aren't valid.");
                Assert.AreEqual("Sensor_0", sensor.Name);
            }
            finally { editor.Close(); }
        }

        [TestMethod]
        public void ModelDescriptionShowsAndKeepsTheDocumentsDescription()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            doc.ModelDescription.Value = "Hall A";
            Modal(() => Menu("ModelDescMenuItem"), f =>
            {
                TextBox box = Get<TextBox>(f, "descriptionBox");
                Assert.AreEqual("Hall A", box.Text);
                // The box accepts at most 2048 characters.
                Assert.AreEqual(2048, box.MaxLength);
                box.Text = "Hall B, raised floor";
                Get<Button>(f, "okButton").PerformClick();
            });
            Assert.AreEqual("Hall B, raised floor", doc.ModelDescription.Value);
        }

        [TestMethod]
        public void BaffleRotationTurnsTheBaffle()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            Baffle baffle = Add<Baffle>(doc, "Welvoro.CoolSim.Comms.Baffle", 6, 4);
            // DataPath targets the command at the baffle by its GUID.
            var rotate = new Welvoro.CoolSim.Commands.RotateBaffleCommand { DataPath = baffle.GUID };
            Modal(() => rotate.Run(Graphics, new CommandEventArgs("RotateBaffle", Graphics.GUID, Context, new Dictionary<string, object>(), "", CommandMode.Targeted)), f =>
            {
                var angle = Get<NumericUpDown>(f, "angleNumericUpDown");
                // A new baffle starts at an angle of 0.
                Assert.AreEqual(0, angle.Value);
                angle.Value = 30;
                Get<Button>(f, "okButton").PerformClick();
            });
            Assert.AreEqual(30, baffle.Transform.Angle.Value, 1e-9);
        }

        [TestMethod]
        public void BaffleStartPointReadsBackWhereItWasSet()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            Baffle baffle = Add<Baffle>(doc, "Welvoro.CoolSim.Comms.Baffle", 6, 4);
            // With the YZ plane, the Y end rotation edge and a size of 0 x 1 x 2, setting the
            // start point to (6, 2, 4) and reading it back must give the same point.
            baffle.Plane = BafflePlane.YZ;
            baffle.RotationEdge = BaffleEdge.Y_End_Edge;
            baffle.Size.X.Value = 0;
            baffle.Size.Y.Value = 1;
            baffle.Size.Z.Value = 2;
            baffle.SetBaffleStartPoint(new Welvoro.Comm.Atoms.DoubleComm(6), new Welvoro.Comm.Atoms.DoubleComm(2), new Welvoro.Comm.Atoms.DoubleComm(4), Context);
            Welvoro.Comm.AtomLists.TripletComm start = baffle.GetBaffleStartPoint();
            Assert.AreEqual(6, start.X.Value, 1e-9);
            Assert.AreEqual(2, start.Y.Value, 1e-9);
            Assert.AreEqual(4, start.Z.Value, 1e-9);
        }

        [TestMethod]
        public void AddToLibraryRefusesWithoutAUserLibrary()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            Crac crac = Add<Crac>(doc, CracId, 3, 3);
            var add = new Welvoro.CoolSim.Commands.AddToLibraryCommand { DataPath = crac.GUID };
            // The command is run on the crac with no user library, and the refusal arrives as a
            // dialog whose text CloseDialogs gathers.
            List<string> texts = CloseDialogs(() => add.Run(Graphics, new CommandEventArgs("AddToLibrary", Graphics.GUID, Context, new Dictionary<string, object>(), "", CommandMode.Targeted)));
            StringAssert.Contains(string.Join("\n", texts), "There's no library to add to.");
        }

        [TestMethod]
        public void ModelTreeListsTheCracAndHidesItByItsEye()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            Crac crac = Add<Crac>(doc, CracId, 3, 3);
            Form tree = Opened(() => Menu("ModelTreeMenuItem"));
            try
            {
                // m_entries is a dictionary of outline entries keyed by object GUID.
                var entry = (Welvoro.CoolSim.Forms.Views.OutlineEntry)Get<System.Collections.IDictionary>(tree, "m_entries")[crac.GUID];
                Assert.AreEqual(crac.Name, entry.Name);
                Assert.AreEqual(Welvoro.CoolSim.Forms.Views.OutlineVisibility.Visible, entry.Visibility);
                // The private setVisibility is called with the crac's GUID and Hidden, the same
                // call the eye toggle makes for a list of objects.
                tree.GetType().GetMethod("setVisibility", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic)
                    .Invoke(tree, new object[] { new List<string> { crac.GUID }, Welvoro.CoolSim.Forms.Views.OutlineVisibility.Hidden });
                // Read again from the dictionary instead of reusing the earlier reference, so the
                // check holds whether the entry is changed in place or replaced.
                entry = (Welvoro.CoolSim.Forms.Views.OutlineEntry)Get<System.Collections.IDictionary>(tree, "m_entries")[crac.GUID];
                Assert.AreEqual(Welvoro.CoolSim.Forms.Views.OutlineVisibility.Hidden, entry.Visibility);
            }
            finally { tree.Close(); }
        }
        [TestMethod]
        public void AhuEditorRefusesAnEmptyNameAndWritesTheFlowBackToTheCrac()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            Crac crac = Add<Crac>(doc, CracId, 3, 3);
            // DataPath and TargetPaths both name the crac, so the editor opens on it.
            var open = new Welvoro.CoolSim.Commands.OpenAHUEditorCommand { DataPath = crac.GUID, TargetPaths = crac.GUID };
            Form editor = Opened(() => open.Run(Graphics, new CommandEventArgs("OpenAHUEditor", Graphics.GUID, Context, new Dictionary<string, object>(), "", CommandMode.Targeted)));
            try
            {
                Assert.AreEqual(crac.Name, Get<TextBox>(editor, "textBoxCracName").Text);
                Get<TextBox>(editor, "textBoxCracName").Text = "";
                StringAssert.Contains(string.Join("\n", CloseDialogs(() => Click(editor, "buttonRename"))), "Some values aren't valid.");
                // The empty name was refused, so the crac keeps its name.
                Assert.AreEqual("CRAC_0", crac.Name);
                string unit = Get<ComboBox>(editor, "comboBoxAirFlowRateUnit").Text;
                Get<TextBox>(editor, "textBoxAirFlowRate").Text = "3";
                Click(editor, "buttonApply");
                // The flow typed as 3 is read back from the crac in the unit the combo box showed.
                Assert.AreEqual(3, crac.AHUFlowRate.GetValueInUnits(unit), 1e-6);
            }
            finally { editor.Close(); }
        }

        [TestMethod]
        public void ChillerEditorRefusesAnEmptyNameAndWritesItsCapacityBack()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            Chiller chiller = Add<Chiller>(doc, "Welvoro.CoolSim.Comms.Chiller", 2, 2);
            Form editor = Editor(doc, chiller);
            try
            {
                Assert.AreEqual(chiller.Name, Get<TextBox>(editor, "textBoxChillerName").Text);
                Get<TextBox>(editor, "textBoxChillerName").Text = "";
                StringAssert.Contains(string.Join("\n", CloseDialogs(() => Click(editor, "buttonRename"))), "Some values aren't valid.");
                Assert.AreEqual("Chiller_0", chiller.Name);
                string unit = Get<ComboBox>(editor, "comboBoxRatedCapacityUnit").Text;
                Get<TextBox>(editor, "textBoxRatedCapacity").Text = "120";
                Click(editor, "buttonApply");
                Assert.AreEqual(120, chiller.RatedCapacity.GetValueInUnits(unit), 1e-6);
            }
            finally { editor.Close(); }
        }

        [TestMethod]
        public void ChillerDefaultWaterDeltaTIsTwelveFOfDifference()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            Chiller chiller = Add<Chiller>(doc, "Welvoro.CoolSim.Comms.Chiller", 2, 2);
            // Stored in K like the editor's Apply stores it: 12 F of difference is 6.67 K.
            Assert.AreEqual(12 * 5.0 / 9.0, chiller.ChillerWaterDeltaT.Value, 1e-6);
        }
        [TestMethod]
        public void SensorConnectionsAttachASensorAndTurnOnTheCracsVfd()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            Crac crac = Add<Crac>(doc, CracId, 3, 3);
            Sensor sensor = Add<Sensor>(doc, "Welvoro.CoolSim.Comms.Sensor", 8, 6);
            Modal(() => Menu("AttachDetachSensorsMenuItem"), f =>
            {
                // The VFD button of the sensor connections dialog.
                Button vfd = Get<Button>(f, "vfdButton");
                // The VFD can't be turned on before a sensor is attached.
                Assert.IsFalse(vfd.Enabled);
                // The list is handled as a plain object; Row is found on its runtime type and row
                // 0 is the only sensor in the room.
                object list = Get<object>(f, "sensorList");
                object row = list.GetType().GetMethod("Row").Invoke(list, new object[] { 0 });
                // The private sensorList_Toggled handler is invoked with that row, as a toggle in
                // the list raises it.
                f.GetType().GetMethod("sensorList_Toggled", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(f, new[] { row });
                Assert.IsTrue(crac.AttachedSensorsGUID.Contains(sensor.GUID));
                Assert.IsTrue(vfd.Enabled);
                // The VFD dialog is modal over the connections dialog, so f is passed as the form
                // to skip.
                Modal(() => vfd.PerformClick(), v =>
                {
                    TextBox flow = Get<TextBox>(v, "flowBox");
                    flow.Text = "";
                    // OK stays disabled while the flow box is empty.
                    Assert.IsFalse(Get<Button>(v, "okButton").Enabled);
                    flow.Text = "2";
                    Get<Button>(v, "okButton").PerformClick();
                }, f);
                // Compared as int because AirFlowSpecificationMethod holds the enum's numeric
                // value.
                Assert.AreEqual((int)Welvoro.CoolSim.Forms.Models.AirFlowSpecification.VFDDataGenerator, crac.AirFlowSpecificationMethod.Value);
            });
        }
        [TestMethod]
        public void RackBuilderRefusesANegativeHeatLoadAndWritesTheRacksLoadBack()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            RackRow row = Add<RackRow>(doc, RackRowId, 4, 4);
            // The rack row editor is opened directly and found below through its view spec rather
            // than as a new form.
            Graphics.OpenEditor(doc, row, Context);
            IViewSpec editors = (IViewSpec)((IViewSpec)((IGuiSpecSystem)App["Dialogs"])[0])["EditorDialogs"];
            // The editor is picked by reference equality between its GUI aid's original object and
            // this row.
            EditorViewSpec editor = editors.GetCommChildren<EditorViewSpec>(true).Single(e => e.GetGuiAid().GetOriginalObject(Context) == row);
            try
            {
                ButtonViewSpec builder = editor.GetCommChildren<ButtonViewSpec>(true).Single(b => b.Name == "Rack Builder");
                // Pressed and then changed, as the button's view spec reports a user press; the
                // Rack Builder opens modally from it.
                Modal(() => { builder.FirePressed(true); builder.FireValueChanged(true); }, f =>
                {
                    // The builder works on the row editor's copy of the row.
                    var layout = Get<Welvoro.CoolSim.Forms.Models.RackLayout>(f, "m_layout");
                    Assert.AreEqual(row.Racks.Count, layout.Racks.Count);
                    // Source is the rack behind the layout's first column.
                    Rack rack = layout.Racks[0].Source;
                    // The rack is selected first, so the heat box shows its values.
                    Get<Welvoro.CoolSim.Forms.Views.RackElevation>(f, "elevation").SelectRack(layout.Racks[0]);
                    TextBox heat = Get<TextBox>(f, "heatTextBox");
                    // The box shows the heat load in its default string form for the current
                    // culture.
                    Assert.AreEqual(rack.HeatLoad.Value.ToString(), heat.Text);
                    heat.Text = "-1";
                    // Message puts the message box caption first, so the refusal starts with "Rack
                    // Builder".
                    StringAssert.StartsWith(Message(f, () => Click(f, "setButton")), "Rack Builder");
                    Assert.AreEqual("The heat load must be a number of 0 or more.", Get<Label>(f, "statusLabel").Text);
                    heat.Text = "2000";
                    Click(f, "setButton");
                    Click(f, "okButton");
                    // After the builder's OK the rack carries the 2000 set for it.
                    Assert.AreEqual(2000, rack.HeatLoad.Value, 1e-6);
                });
            }
            finally { editor.CloseOut(Context); }
        }
        /// <summary>A rack in the Rack Builder that holds a blanking panel and no server keeps its own values.</summary>
        [TestMethod]
        public void RackBuilderShowsTheOwnValuesOfARackWithOnlyABlankingPanel()
        {
            // Works on the layout model only, with no form: a 42-slot rack of 2000 heat load, 0.15
            // airflow and 20% liquid.
            var rack = new Welvoro.CoolSim.Forms.Models.RackColumn { Slots = 42, HeatLoad = 2000, Airflow = 0.15, LiquidPercent = 20 };
            rack.Devices.Add(new Welvoro.CoolSim.Forms.Models.RackDevice { Kind = Welvoro.CoolSim.Forms.Models.RackDeviceKind.Blank, Bottom = 1 });
            // With only a blank device in the rack, Heat, Airflow and LiquidPercent give back the
            // rack's own 2000, 0.15 and 20.
            Assert.AreEqual(2000, Welvoro.CoolSim.Forms.Models.RackLayout.Heat(rack));
            Assert.AreEqual(0.15, Welvoro.CoolSim.Forms.Models.RackLayout.Airflow(rack));
            Assert.AreEqual(20, Welvoro.CoolSim.Forms.Models.RackLayout.LiquidPercent(rack));
        }
        /// <summary>A click on the object in the 3D view, as the viewport reports it.</summary>
        static void Pick(Welvoro.Comm.Graphics.Interfaces.IGeometryComm geometry)
        {
            var bounds = geometry.GetBounds(Context);
            // The clicked position is set to the Second point of the object's bounds before the
            // clicked event is raised.
            geometry.CurrentClickedPosition = new CBTriplet<double, double, double>(bounds.Second.X, bounds.Second.Y, bounds.Second.Z);
            Graphics.RaiseGeometryClicked(geometry);
            // Lets the measure tool handle the click before the test reads its labels.
            Application.DoEvents();
        }

        [TestMethod]
        public void SmartMeasureRefusesTheSameObjectTwiceAndMeasuresTwoCracs()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            Crac first = Add<Crac>(doc, CracId, 2, 3);
            Crac second = Add<Crac>(doc, CracId, 8, 3);
            Form tool = Opened(() => Menu("SmartMeasureMenuItem"));
            try
            {
                Label distance = Get<Label>(tool, "distanceLabel");
                Assert.AreEqual("The distance shows here once both are picked.", distance.Text);
                Pick(first);
                // The same crac is picked twice on purpose, to bring up the refusal.
                Pick(first);
                // details is an array of labels; the one at index 1 carries the refusal.
                Assert.AreEqual("Already picked for From. Click another object.", Get<Label[]>(tool, "details")[1].Text);
                Pick(second);
                // Once two different objects are picked, the distance text begins with a digit.
                StringAssert.Matches(distance.Text, new System.Text.RegularExpressions.Regex(@"^\d"));
            }
            finally { tool.Close(); }
        }
        [TestMethod]
        public void BoxSelectionListsTheBoxedCracsAndGroupsThem()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            Crac first = Add<Crac>(doc, CracId, 2, 3);
            Crac second = Add<Crac>(doc, CracId, 8, 3);
            var viewport = App.GetCommChildren<Welvoro.CoolSim.Specs.CoolSimGraphicsViewportViewSpec>(true).First();
            // What the viewport does at the end of a box drawn around both.
            viewport.FireSelectMultipleGraphicsObject(new List<string> { first.GUID, second.GUID }, true);
            Modal(() => viewport.FireObjectSelectedByBoxSelection(Context), f =>
            {
                // m_childNodeNames holds the names of the objects the dialog lists.
                var names = Get<List<string>>(f, "m_childNodeNames");
                // CRAC_0 and CRAC_1 are the names of the two cracs in the order they were added.
                CollectionAssert.AreEquivalent(new[] { "CRAC_0", "CRAC_1" }, names);
                // Modal closes the dialog afterwards if grouping left it open.
                Click(f, "buttonGroupSelected");
            });
            var groups = doc.GetCommChildren<Welvoro.CoolSim.Comms.GeometryGroup>(true);
            var group = groups.Single(g => g.Name == "Group_0");
            // Each item in the group is compared by its Name against the cracs' GUIDs, so the
            // group's members carry the GUIDs of the cracs as their names.
            CollectionAssert.AreEquivalent(new[] { first.GUID, second.GUID }, group.GetAllItems().Select(m => ((ICommBase)m).Name).ToList());
        }
        static object Call(object o, string method, params object[] args)
        {
            // Only non-public instance methods match these flags; a public method or an unknown
            // name gives null and a NullReferenceException.
            return o.GetType().GetMethod(method, System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(o, args);
        }

        [TestMethod]
        public void CracDetailsFromThePreSimulationReportRefuseATakenNameAndRename()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            Crac first = Add<Crac>(doc, CracId, 2, 3);
            Add<Crac>(doc, CracId, 8, 3);
            Modal(() => Menu("PreSimulationReportMenuItem"), report =>
            {
                ListView list = Get<ListView>(report, "reportListView");
                // The "View or Edit CRAC" row is selected, then the report's private click handler
                // is invoked with a left click, which opens the details dialog modally over the
                // report.
                list.Items.Cast<ListViewItem>().First(i => i.Text.StartsWith("View or Edit CRAC")).Selected = true;
                Modal(() => Call(report, "reportListView_MouseClick", list, new MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)), details =>
                {
                    var sheet = Get<Welvoro.CoolSim.Forms.Models.DetailsSheet>(details, "m_sheet");
                    // Row of the first crac and column of its name in the details sheet.
                    int row = sheet.Rows.FindIndex(r => r.Guid == first.GUID);
                    int name = sheet.Columns.FindIndex(c => c.Key == "Name");
                    // CRAC_1 is the name of the second crac, so submitEdit returns false and
                    // reports the clash in the status label.
                    Assert.IsFalse((bool)Call(details, "submitEdit", row, name, "CRAC_1"));
                    StringAssert.Contains(Get<Label>(details, "status").Text, "is already the name of another object.");
                    Assert.IsTrue((bool)Call(details, "submitEdit", row, name, "CRAH_A"));
                    // Apply writes the accepted name CRAH_A back to the crac.
                    Click(details, "applyButton");
                }, report);
            });
            Assert.AreEqual("CRAH_A", first.Name);
        }
        [TestMethod]
        public void PowerViewRefusesAnEmptyModelThenTakesACustomRange()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            // With no racks in the room the power view refuses to open, with a message box.
            StringAssert.Contains(string.Join("\n", CloseDialogs(() => Menu("PowerViewMenuItem"))), "this model has no racks yet.");
            Add<RackRow>(doc, RackRowId, 4, 4);
            RackRowContainer racks = RackRowContainer.InDocument(doc);
            // The menu item turns the power view on here and off again in the finally block.
            Menu("PowerViewMenuItem");
            try
            {
                Assert.IsTrue(racks.HeatBasedViewRackColorON);
                var action = App.GetCommChildren<Welvoro.CoolSim.Actions.ActionRackColoring>(true).Single();
                // The color band is read from the private m_colorBand field of the rack coloring
                // action.
                var band = (Welvoro.CoolSim.Forms.ColorBand)action.GetType().GetField("m_colorBand", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).GetValue(action);
                Modal(() => band.View.Legend.PerformEditRange(), f =>
                {
                    Get<RadioButton>(f, "customRadio").Checked = true;
                    Get<TextBox>(f, "fromBox").Text = "5";
                    Get<TextBox>(f, "toBox").Text = "1";
                    // A From of 5 above a To of 1 leaves Apply disabled.
                    Assert.IsFalse(Get<Button>(f, "applyButton").Enabled);
                    Get<TextBox>(f, "toBox").Text = "10";
                    Click(f, "applyButton");
                });
                Assert.IsFalse(racks.IsColorModeAuto);
                // Compared as a ratio, 10 / 5 = 2, which holds in any unit that differs from the
                // typed one by a factor alone.
                Assert.AreEqual(2, racks.CustomMaxHeatLoad / racks.CustomMinHeatLoad, 1e-9);
            }
            finally { Menu("PowerViewMenuItem"); }
        }
        [TestMethod]
        public void VelocityInletRefusesAnEmptyNameAndANegativeFlowAndWritesItsFlowBack()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            VelocityIO io = Add<VelocityIO>(doc, "Welvoro.CoolSim.Comms.VelocityIO", 2, 2);
            Form editor = Editor(doc, io);
            try
            {
                Assert.AreEqual(io.Name, Get<TextBox>(editor, "VelocityIONametextbox").Text);
                // The rename button is clicked before the name is cleared; AcceptButton then
                // submits the empty name.
                Click(editor, "renameButton");
                Get<TextBox>(editor, "VelocityIONametextbox").Text = "";
                StringAssert.Contains(string.Join("\n", CloseDialogs(() => Click(editor, "AcceptButton"))), "Some values aren't valid.");
                Assert.AreEqual("VelocityIO_0", io.Name);
                string unit = Get<ComboBox>(editor, "airFlowRateUnitComboBox").Text;
                TextBox flow = Get<TextBox>(editor, "airFlowRatetextBox");
                flow.Text = "-0.5";
                // The minus sign is dropped, so -0.5 becomes 0.5 in the box and in the stored
                // flow.
                Assert.AreEqual("0.5", flow.Text);
                Assert.AreEqual(0.5, io.AirFlowRate.GetValueInUnits(unit), 1e-6);
            }
            finally { editor.Close(); }
        }
        [TestMethod]
        public void IntegrateReportRefusesWithoutAProjectOrAReportFile()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            // The command is found by its path under the application's common commands and run
            // with its own CommandKey.
            var cmd = (CommandBase)Welvoro.Comm.Atoms.PathComm.FindObject("$(CurrentApplication)/Commands/[0]/CommonCommands/IntegrateReportCommand", Context);
            Modal(() => cmd.Run(Graphics, new CommandEventArgs(cmd.CommandKey, Graphics.GUID, Context, new Dictionary<string, object>(), "", CommandMode.Targeted)), f =>
            {
                StringAssert.Contains(Message(f, () => Click(f, "btnIntegrateReport")), "Open the project first.");
                // With a project ID set, the refusal moves on to the missing report file.
                doc.ProjectID.Value = "P1";
                StringAssert.Contains(Message(f, () => Click(f, "btnIntegrateReport")), "Choose the report's .zip file first.");
            });
            // Neither refusal added a Report child to the current package.
            Assert.IsNull(((CoolSimPackage)Context.CurrentPackage).GetChildByName("Report"));
        }
    }
}

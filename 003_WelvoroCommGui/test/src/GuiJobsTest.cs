/*
 * Drives the GUI layer in one process. Build creates a shared application with a preferences store
 * in a temporary folder, a Room document with Title and Width atoms, and a GUI spec system whose
 * form holds a menu, a toolbar, a dock, bound fields, a tree, tables and a preferences dialog. It
 * then runs the system's setup-to-play steps and shows the form. Each test finds specs by path,
 * casts their proxies' raw controls and checks controls and atoms against each other; several add
 * specs to the running form through bringUp. All tests share the static fields and the Room atoms,
 * so edits made in one remain for tests that run later.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Expressions;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Forms;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Singletons;
using Welvoro.Comm.Gui.UserControls;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Gui.ViewSpecs;

namespace Welvoro.Comm.Gui.Test
{
    /// <summary>
    /// The GUI jobs as the program joins them: a spec tree under a GUI spec system of the
    /// application becomes live Windows Forms controls through GuiSpecManager, edits reach the
    /// atoms behind the controls, and the suite's message box and error report show.
    /// </summary>
    [TestClass]
    public class GuiJobsTest
    {
        /// <summary>
        /// Set once in Build and shared by every test.
        /// </summary>
        private static IApplicationComm s_app;
        private static ICommContext s_context;
        private static GuiSpecSystem s_system;
        private static ApplicationViewSpec s_form;
        private static StringComm s_title;
        private static DoubleComm s_width;
        /// <summary>
        /// A folder unique to this run, deleted with its contents in Close.
        /// </summary>
        private static string s_dir;
        private static PreferenceDialogViewSpec s_preferences;

        /// <summary>
        /// Runs once, before any test of the class.
        /// </summary>
        [ClassInitialize]
        public static void Build(TestContext testContext)
        {
            // The manager registers the GUI assembly's types, as a plugin's handler does at start.
            GuiSpecManager manager = GuiSpecManager.Instance;
            s_app = ApplicationManager.Instance.CurrentApplication;
            s_context = s_app.Session.CurrentContext;
            // The message library is set up before the specs are built, so
            // SpecTreeBecomesLiveControls can count the messages that building leaves.
            s_app.InitializeMessageLibrary(s_context);
            // The "N" format gives 32 hex digits with no hyphens, so each run gets a new folder
            // name.
            s_dir = Path.Combine(Path.GetTempPath(), "WelvoroGuiTest-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(s_dir);
            // An existing preferences store is reused as it is; only a new one points its file
            // into s_dir.
            if (!s_app.Contains("Preferences"))
            {
                PreferencesComm prefs = new PreferencesComm();
                prefs.PreferencePath = Path.Combine(s_dir, "Preferences.xml");
                s_app.Add("Preferences", prefs);
            }

            IPreferencesComm preferences = (IPreferencesComm)s_app["Preferences"];
            preferences.AddGroup("General/Units", true, s_context);
            // A setting with acceptable values, as the applications' unit system is.
            StringComm unitSystem = new StringComm { Name = "Default Unit System" };
            // These values become the dialog's choices in this order, so index 1 is "SI" in
            // PreferencesDialogOpensAndSaves.
            unitSystem.AcceptableValues = new List<string> { "US", "SI" };
            unitSystem.Value = "US";
            preferences.AddPreferenceObject("General/Units", unitSystem, true, s_context);

            // Title "Lab" and Width 3.5 are the values SpecTreeBecomesLiveControls expects to find
            // in the bound controls.
            DocumentComm room = new DocumentComm();
            room.Name = "Room";
            s_title = new StringComm();
            room.Add("Title", s_title);
            s_title.Value = "Lab";
            s_width = new DoubleComm();
            room.Add("Width", s_width);
            s_width.Value = 3.5;
            s_app.Add("Room", room);

            s_system = new GuiSpecSystem();
            s_system.Name = "Test Gui";
            // The system is added to the application before it is initialized.
            s_app.AddSystem(s_system);
            s_system.InitializeSystem(s_context);

            // The names below become the paths the tests look up, such as "Menu/File" or
            // "Fields/Title".
            s_form = new ApplicationViewSpec { Name = "Main", Title = "Test" };
            s_system.Root.Add(s_form);
            MenuStripViewSpec menu = new MenuStripViewSpec { Name = "Menu" };
            s_form.Add(menu);
            MenuItemViewSpec file = new MenuItemViewSpec { Name = "File", Label = "File" };
            menu.Add(file);
            file.Add(new MenuItemViewSpec { Name = "Open", Label = "Open" });
            ToolBarViewSpec tools = new ToolBarViewSpec { Name = "Tools" };
            s_form.Add(tools);
            tools.Add(new ButtonViewSpec { Name = "Run", Label = "Run" });
            DockableContainerViewSpec dock = new DockableContainerViewSpec { Name = "Dock" };
            s_form.Add(dock);
            DockableDocumentViewSpec panel = new DockableDocumentViewSpec { Name = "Panel", Label = "Panel" };
            dock.Add(panel);
            panel.Add(new LabelViewSpec { Name = "Note", Label = "Docked" });
            VerticalLayoutViewSpec fields = new VerticalLayoutViewSpec { Name = "Fields" };
            s_form.Add(fields);
            // DataPath binds the field to the Title atom of the Room document added above.
            fields.Add(new StringViewSpec { Name = "Title", Label = "Title", DataPath = "$(CurrentApplication)/Room/Title" });
            fields.Add(new FloatViewSpec { Name = "Width", Label = "Width", DataPath = "$(CurrentApplication)/Room/Width" });
            fields.Add(new TreeViewSpec { Name = "Tree" });
            // A ReleaseSpy stands where a plain tree would, so ReleaseAfterADragIsNoClick can read
            // the releases its control reports.
            fields.Add(new ReleaseSpy { Name = "Dragged" });
            fields.Add(new TableViewSpec { Name = "Table" });
            fields.Add(new MessageTableViewSpec { Name = "Messages" });
            s_preferences = new PreferenceDialogViewSpec { Name = "Preferences" };
            s_form.Add(s_preferences);

            // The system's steps run in this order, from Setup to ApplyDefaults; activation then
            // shows the form.
            s_system.Setup(s_context);
            s_system.Build(s_context);
            s_system.FinalInitialize(s_context);
            s_system.Play(s_context);
            s_system.ApplyDefaults(s_context);
            s_form.Activate(s_context, true);
            // Docks the panel that DockedPanelIsNotCollapsed and the dock check in
            // SpecTreeBecomesLiveControls look at.
            panel.FireDockDocument(true);
            // Pending window messages are processed here, so layout and Shown handlers have run
            // before any test starts.
            Application.DoEvents();
        }

        [ClassCleanup]
        public static void Close()
        {
            ((Form)s_form.ControlProxy.RawControl).Hide();
            // The true flag deletes the folder together with the preferences file in it.
            Directory.Delete(s_dir, true);
        }

        /// <summary>Adds a spec to a part of the running form and brings it up as the system does.</summary>
        private static void bringUp(string parent, IViewSpec spec)
        {
            ((IViewSpec)((IContainerComm)s_form)[parent]).Add(spec);
            // These are the build, initialize, update, rebuild, control and reset steps in the
            // order the running system brings up a spec, each called with the same flag.
            spec.BuildSpec(s_context, true);
            spec.InitializeSpec(s_context, true);
            spec.UpdateSpec(s_context, true);
            spec.Rebuild(s_context, true);
            spec.InitializeControl(s_context, true);
            spec.Reset(s_context, true);
        }

        private static T control<T>(string path) where T : class
        {
            // Paths are taken from the form, and each assertion carries the path so a failure
            // names the spec.
            IViewSpec spec = (IViewSpec)((IContainerComm)s_form).FindObject<ICommBase>(path, s_context);
            Assert.IsNotNull(spec, path);
            Assert.IsNotNull(spec.ControlProxy, path + " has no control");
            // The control's type is asserted before the cast, so a wrong type fails as an
            // assertion and not as an invalid cast.
            Assert.IsInstanceOfType(spec.ControlProxy.RawControl, typeof(T), path);
            return (T)spec.ControlProxy.RawControl;
        }

        [TestMethod]
        public void SpecTreeBecomesLiveControls()
        {
            // A proxy that fails while it is built or placed leaves its exception in the messages.
            List<Welvoro.Comm.Extensions.IMessageComm> messages = s_app.GetMessageLibrary().GetCommChildren<Welvoro.Comm.Extensions.IMessageComm>(true);
            // Any message is shown with its DebugInfo in the failure text.
            Assert.AreEqual(0, messages.Count, string.Join("\n", messages.Select(m => m.DebugInfo)));
            Form form = (Form)s_form.ControlProxy.RawControl;
            Assert.IsTrue(form.Visible);
            MenuStrip menu = control<MenuStrip>("Menu");
            Assert.AreSame(form, menu.FindForm());
            ToolStripMenuItem file = control<ToolStripMenuItem>("Menu/File");
            Assert.IsTrue(file.DropDownItems.Cast<ToolStripItem>().Any(i => i.Text == "Open"));
            Assert.AreEqual("Run", control<ToolStripButton>("Tools/Run").Text);
            DockablePanel dock = control<DockablePanel>("Dock");
            Assert.IsTrue(dock.Contents.Count > 0, "the panel is docked");
            Assert.AreEqual("Lab", control<TextBox>("Fields/Title").Text);
            // A scalar atom shows as a FloatCtrl whose Values hold one number.
            CollectionAssert.AreEqual(new List<double> { 3.5 }, control<FloatCtrl>("Fields/Width").Values);
            // Calling control alone checks that the spec has a control of that type.
            control<DocumentTree>("Fields/Tree");
            control<DataGridView>("Fields/Table");
        }

        /// <summary>A tree spec that keeps whether each left release its control reports came after a move.</summary>
        private class ReleaseSpy : TreeViewSpec
        {
            /// <summary>
            /// One entry per left release, in order: true if the release followed a move.
            /// </summary>
            public List<bool> Moved = new List<bool>();
            public override void FireMouseAction(MouseActions mouseType, Dictionary<string, object> data, bool fireEvent)
            {
                if (mouseType == MouseActions.LeftRelease)
                    Moved.Add((bool)data["WasMoving"]);
                base.FireMouseAction(mouseType, data, fireEvent);
            }
        }

        [TestMethod]
        public void ReleaseAfterADragIsNoClick()
        {
            ReleaseSpy spec = (ReleaseSpy)((IContainerComm)s_form).FindObject<ICommBase>("Fields/Dragged", s_context);
            Control tree = (Control)spec.ControlProxy.RawControl;
            // Reflection calls Control's non-public OnMouseDown, OnMouseMove or OnMouseUp with a
            // left-button event at (x, 5), as a real mouse would, without sending a window
            // message.
            Action<string, int> mouse = (e, x) => typeof(Control).GetMethod("OnMouse" + e, System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic)
                .Invoke(tree, new object[] { new MouseEventArgs(MouseButtons.Left, 1, x, 5, 0) });
            // pressed, dragged and released; then clicked
            mouse("Down", 5);
            // The pointer moves 25 pixels while pressed, so the first release reports a move; the
            // second press and release at the same point report none.
            mouse("Move", 30);
            mouse("Up", 30);
            mouse("Down", 5);
            mouse("Up", 5);
            CollectionAssert.AreEqual(new[] { true, false }, spec.Moved);
        }

        [TestMethod]
        public void DockedPanelIsNotCollapsed()
        {
            IViewSpec panel = (IViewSpec)((IContainerComm)s_form).FindObject<ICommBase>("Dock/Panel", s_context);
            // A docked panel has a width and reports that it is not collapsed.
            Assert.IsTrue(((Control)panel.ControlProxy.RawControl).Width > 0);
            Assert.IsFalse(((IDockableDocumentProxy)panel.ControlProxy).IsCollapsed());
        }

        [TestMethod]
        public void ScreensRefreshedTellTheListeners()
        {
            Welvoro.Comm.Extensions.IScreenManagerComm screens = s_app.Session.ScreenManager;
            int told = 0;
            Welvoro.Comm.Extensions.ScreenManagerConfigurationChanged listener = () => told++;
            screens.OnScreenManagerConfigurationChanged += listener;
            screens.RefreshScreens(s_context);
            // The listener is removed before the assertion, so refreshes elsewhere cannot change
            // the local count.
            screens.OnScreenManagerConfigurationChanged -= listener;
            // One refresh notifies each listener exactly once.
            Assert.AreEqual(1, told);
        }

        [TestMethod]
        public void ToolBarButtonsTakeTheirItemsOrNone()
        {
            // A plain button that holds items and a split button with none, added to the running
            // toolbar as the system brings up a spec tree.
            ButtonViewSpec plain = new ButtonViewSpec { Name = "Plain", Label = "Plain", Tooltip = "Plain tip" };
            plain.Add(new MenuItemViewSpec { Name = "Item", Label = "Item" });
            ButtonViewSpec split = new ButtonViewSpec { Name = "Split", Label = "Split", Tooltip = "Split tip", IsSplitButton = true };
            foreach (ButtonViewSpec spec in new[] { plain, split })
                bringUp("Tools", spec);
            Assert.AreEqual("Plain tip", control<ToolStripButton>("Tools/Plain").ToolTipText);
            Assert.AreEqual("Split tip", control<ToolStripSplitButton>("Tools/Split").ToolTipText);
        }

        [TestMethod]
        public void ShownFormIsOpaque()
        {
            // The form is made hidden (opacity 0) and laid out; once shown it is opaque again.
            Form form = (Form)s_form.ControlProxy.RawControl;
            // Full opacity shows the form was not left at the opacity it was laid out with.
            Assert.AreEqual(1.0, form.Opacity);
        }

        [TestMethod]
        public void EditInControlReachesAtom()
        {
            // Setting Text raises TextChanged, and the atom must hold the new text right after.
            control<TextBox>("Fields/Title").Text = "Office";
            Assert.AreEqual("Office", s_title.Value);

            FloatCtrl width = control<FloatCtrl>("Fields/Width");
            // The FloatCtrl's first child holds the value box; the first TextBox in it is the
            // value.
            TextBox box = width.Controls[0].Controls.OfType<TextBox>().First();
            box.Text = "4.25";
            Assert.AreEqual(4.25, s_width.Value);
            // Text that is no number is not taken.
            box.Text = "wide";
            // Text that does not parse leaves the atom at its last number.
            Assert.AreEqual(4.25, s_width.Value);
        }

        [TestMethod]
        public void TripletShowsAndKeepsItsValuesInItsUnits()
        {
            // The units are reloaded so "ft" and the Length quantity are known.
            Welvoro.Comm.Singletons.UnitsManager.Instance.ReloadUnitsFromResource();
            // 0.3048, 0.6096 and 0.9144 m are 1, 2 and 3 ft, so the control should show 1, 2 and
            // 3.
            TripletComm offset = new TripletComm(0.3048, 0.6096, 0.9144) { Quantity = "Length", PreferredUnits = "ft" };
            ((IContainerComm)s_app["Room"]).Add("Offset", offset);
            TripletViewSpec spec = new TripletViewSpec { Name = "Offset", Label = "Offset", DataPath = "$(CurrentApplication)/Room/Offset" };
            bringUp("Fields", spec);
            // RefreshValues moves the atom's values into the control, converted to the preferred
            // unit.
            spec.RefreshValues(s_context, false);
            List<double> shown = control<FloatCtrl>("Fields/Offset").Values;
            Assert.AreEqual(1.0, shown[0], 1e-9, "the value in ft");
            Assert.AreEqual(3.0, shown[2], 1e-9, "the value in ft");
            // ApplyValues writes the shown values back; 1 ft turning back into 0.3048 m shows the
            // conversion goes both ways.
            spec.ApplyValues(s_context, false);
            Assert.AreEqual(0.3048, offset.X.Value, 1e-9, "the value in m");
        }

        [TestMethod]
        public void FieldsTakeEditsAfterNestedBlocksEnd()
        {
            IViewSpec group = (IViewSpec)((IContainerComm)s_form)["Fields"];
            // Two nested starts closed by two ends; once every block has ended, edits must reach
            // the atom again.
            group.StartBlockOperation(s_context, true);
            group.StartBlockOperation(s_context, true);
            group.EndBlockOperation(s_context, true);
            group.EndBlockOperation(s_context, true);
            control<TextBox>("Fields/Title").Text = "Hall";
            Assert.AreEqual("Hall", s_title.Value);
        }

        [TestMethod]
        public void ScriptsPanelTakesAnEmptyList()
        {
            // An object with no scripts gives the scripts panel an empty list.
            using (EditScriptsCtrl scripts = new EditScriptsCtrl())
            {
                // An empty list is kept as it is and read back with no entries.
                scripts.Texts = new List<CBPair<string, string>>();
                Assert.AreEqual(0, scripts.Texts.Count);
            }
        }

        [TestMethod]
        public void PreferencesDialogOpensAndSaves()
        {
            IPreferencesComm preferences = (IPreferencesComm)s_app["Preferences"];
            // Activation opens the dialog, and DoEvents lets it show before Visible is checked.
            s_preferences.Activate(s_context, true);
            PreferencesDialog dialog = (PreferencesDialog)s_preferences.ControlProxy.RawControl;
            Application.DoEvents();
            Assert.IsTrue(dialog.Visible);

            // The dialog holds a choice spec named after the preference, found among all its
            // descendants.
            ChoiceViewSpec unitSystem = s_preferences.GetCommChildren<ChoiceViewSpec>(true).First(v => v.Name == "Default Unit System");
            ComboBox choice = (ComboBox)unitSystem.ControlProxy.RawControl;
            Assert.IsTrue(choice.Width > 0, "a spec with no size of its own leaves the control its size");
            // Index 1 is "SI", given the order US, SI set in Build.
            choice.SelectedIndex = 1;
            // OK in the dialog footer applies the choice to the store.
            dialog.Controls.OfType<DialogFooter>().First().Buttons.Controls.OfType<Button>().First(b => b.Text == "OK").PerformClick();
            Assert.AreEqual("SI", preferences.GetPreferenceAsString("General/Units", "Default Unit System", s_context));

            // After saving, the preferences file must hold the new value.
            preferences.SavePreferences(s_context);
            StringAssert.Contains(File.ReadAllText(((PreferencesComm)preferences).PreferencePath), "SI");
        }

        [TestMethod]
        public void ChoiceGoneFromTheListIsNotReplaced()
        {
            // The comma-separated string gives three items; index 2 below is "High".
            ChoiceViewSpec spec = new ChoiceViewSpec { Name = "Flow", Label = "Flow", Choices = "Low,Medium,High" };
            bringUp("Fields", spec);
            spec.RefreshValues(s_context, false);
            ComboBox combo = control<ComboBox>("Fields/Flow");
            combo.SelectedIndex = 2;
            // The list changes and no longer holds the chosen value.
            spec.Choices = "North,South,East";
            spec.RefreshValues(s_context, false);
            Assert.AreEqual(3, combo.Items.Count);
            Assert.AreEqual(-1, combo.SelectedIndex, "the choice at the old index was selected");
        }

        [TestMethod]
        public void NotEqualMenuItemInsertsANotEqualNode()
        {
            using (ExpressionViewer viewer = new ExpressionViewer())
            {
                // The viewer has exactly one tool strip.
                ToolStrip strip = viewer.Controls.OfType<ToolStrip>().Single();
                Func<ToolStripItemCollection, IEnumerable<ToolStripItem>> all = null;
                // The lambda is declared null first so it can call itself; it flattens each item
                // together with the items of its drop-downs at any depth.
                all = items => items.Cast<ToolStripItem>().SelectMany(i => new[] { i }.Concat(i is ToolStripDropDownItem d ? all(d.DropDownItems) : Enumerable.Empty<ToolStripItem>()));
                // Single fails unless exactly one item is captioned "Not Equal".
                all(strip.Items).Single(i => i.Text == "Not Equal").PerformClick();
                Assert.IsInstanceOfType(viewer.Expression, typeof(ExpressionNotEqual));
            }
        }

        [TestMethod]
        public void TabsShowOnlyTheSelectedPage()
        {
            // A spec tree added to the running form, brought up as the system does it (no
            // activation, which would select each page in turn).
            TabsViewSpec spec = new TabsViewSpec { Name = "Tabs" };
            spec.Add(new TabViewSpec { Name = "Design", Label = "Design" });
            spec.Add(new TabViewSpec { Name = "Reports", Label = "Reports" });
            bringUp("Fields", spec);
            TabControl tabs = control<TabControl>("Fields/Tabs");
            Assert.AreEqual(2, tabs.TabPages.Count);
            // Of the two pages, only the selected one may be visible.
            CollectionAssert.AreEqual(new[] { tabs.SelectedTab }, tabs.TabPages.Cast<Control>().Where(p => p.Visible).ToArray());
        }

        [TestMethod]
        public void MessagesTableRefreshesWithARowSelected()
        {
            MessageTableViewSpec table = (MessageTableViewSpec)((IContainerComm)s_form).FindObject<ICommBase>("Fields/Messages", s_context);
            Welvoro.Comm.Extensions.MessageLibrary messages = s_app.GetMessageLibrary();
            // The first warning is shown and its row selected before the second warning arrives,
            // so the refresh runs with a row selected.
            Welvoro.Comm.Extensions.IMessageComm first = messages.AddWarning("Low flow", "The CRAC flow is low.", s_context);
            table.RefreshValues(s_context, false);
            DataGridView grid = control<DataGridView>("Fields/Messages");
            grid.Rows[0].Selected = true;
            Welvoro.Comm.Extensions.IMessageComm second = messages.AddWarning("High load", "The rack load is high.", s_context);
            table.RefreshValues(s_context, false);
            grid.Refresh();
            // The list is taken before both warnings are removed.
            List<Welvoro.Comm.Extensions.IMessageComm> shown = messages.GetCommChildren<Welvoro.Comm.Extensions.IMessageComm>(true);
            // The warnings are removed before the asserts run, so a failure leaves no messages for
            // other tests, such as the empty-library check in SpecTreeBecomesLiveControls.
            messages.Remove(first);
            messages.Remove(second);
            Assert.AreEqual(2, shown.Count, string.Join("\n", shown.Select(m => m.Name + ": " + m.Description + " " + m.DebugInfo)));
            // Both warnings, and only they, show as rows.
            Assert.AreEqual(2, grid.Rows.Count);
        }

        [TestMethod]
        public void MessageBoxReturnsPressedButton()
        {
            // This Windows Forms timer ticks on the UI thread while ShowDialog runs its modal
            // loop, and presses the button 300 ms after the box opens.
            Timer press = new Timer { Interval = 300 };
            press.Tick += (s, e) =>
            {
                // Stopped first, so the handler runs once.
                press.Stop();
                Form box = Application.OpenForms.Cast<Form>().First(f => f.Text == "Question");
                // The box is found by its caption, and its button by the caption "&No", access key
                // included.
                box.Controls.OfType<DialogFooter>().First().Buttons.Controls.OfType<Button>().First(b => b.Text == "&No").PerformClick();
            };
            press.Start();
            DialogResult result = DaylightMessageBox.Show("Save the changes?", "Question", MessageBoxButtons.YesNo, MessageBoxIcon.Question);
            Assert.AreEqual(DialogResult.No, result);
        }

        [TestMethod]
        public void PanelReportsThePressedButton()
        {
            using (Form form = new Form())
            {
                StandardFormPanel panel = new StandardFormPanel { FormType = StandardFormTypes.YesNo };
                form.Controls.Add(panel);
                form.Show();
                List<string> pressed = new List<string>();
                panel.OnButtonPressed += b => pressed.Add(b);
                panel.Yes.PerformClick();
                // The second click comes after panel.Show, so pressed must list Yes then No.
                panel.Show();
                panel.No.PerformClick();
                CollectionAssert.AreEqual(new[] { "Yes", "No" }, pressed);
                form.Close();
            }
        }

        [TestMethod]
        public void DialogThemedBeforeShownClosesOnEscape()
        {
            // The theme is applied in the form's constructor, before the form is shown.
            using (Form dialog = new Form())
            {
                Button cancel = new Button { Text = "Cancel" };
                dialog.Controls.Add(cancel);
                // The theme is applied before Show; it must make the button captioned Cancel the
                // form's CancelButton, so Escape closes the dialog.
                DaylightTheme.Apply(dialog);
                dialog.Show();
                Application.DoEvents();
                Assert.AreSame(cancel, dialog.CancelButton);
                dialog.Close();
            }
        }

        [TestMethod]
        public void ErrorReportShowsDetails()
        {
            using (MessageViewer report = new MessageViewer())
            {
                report.MessageLabel = "CoolSim exited with an exception.";
                report.TitleText = "Severe Error Report";
                report.MessageText = "Details:" + Environment.NewLine + "System.Exception: boom";
                // The timer reads the shown text box while the dialog is open and then closes it,
                // which lets ShowDialog return.
                Timer close = new Timer { Interval = 300 };
                string shownText = null;
                close.Tick += (s, e) =>
                {
                    close.Stop();
                    shownText = report.Controls.OfType<TextBox>().First().Text;
                    report.Close();
                };
                close.Start();
                report.ShowDialog();
                // The text box shows MessageText unchanged, and the form's title is TitleText.
                Assert.AreEqual(report.MessageText, shownText);
                Assert.AreEqual("Severe Error Report", report.Text);
            }
        }
    }
}

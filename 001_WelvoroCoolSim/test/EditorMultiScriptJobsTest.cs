using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.DataComms;
using Welvoro.CoolSim.Extensions;
using static Welvoro.CoolSim.Test.CoolSimStart;
using static Welvoro.CoolSim.Test.DialogsTest;

namespace Welvoro.CoolSim.Test
{
    /// <summary>Jobs of the object editors that run through more than one of their scripts.</summary>
    [TestClass]
    public class EditorMultiScriptJobsTest
    {
        /// <summary>The editor of a new rack row, as the program opens it on the row.</summary>
        static EditorViewSpec RowEditor(out RackRow row)
        {
            CoolSimDoc doc = Room(12, 3, 9);
            RackRow added = row = Add<RackRow>(doc, RackRowId, 4, 4);
            App.GetCommChildren<CoolSimGraphicsComm>(true).Single().OpenEditor(doc, added, Context);
            IViewSpec editors = (IViewSpec)((IViewSpec)((IGuiSpecSystem)App["Dialogs"])[0])["EditorDialogs"];
            return editors.GetCommChildren<EditorViewSpec>(true).Single(e => e.GetGuiAid().GetOriginalObject(Context) == added);
        }

        /// <summary>Individual Rack Specification ticked in the row editor.</summary>
        static void IndividualRackSpecification(EditorViewSpec editor)
        {
            ((CheckBox)editor.GetCommChildren<IViewSpec>(true).Last(v => v.Name == "Individual Rack Specification").ControlProxy.RawControl).Checked = true;
        }

        /// <summary>A click on the row editor's Rack Builder button (its tab page need not be up front); act works in the builder.</summary>
        static void RackBuilder(EditorViewSpec editor, Action<Form> act)
        {
            ButtonViewSpec builder = editor.GetCommChildren<ButtonViewSpec>(true).Single(b => b.Name == "Rack Builder");
            Modal(() => { builder.FirePressed(true); builder.FireValueChanged(true); }, act);
        }

        [TestMethod]
        public void RackBuilderLoadsSurviveTheRowEditorsOk()
        {
            RackRow row;
            EditorViewSpec editor = RowEditor(out row);
            try
            {
                RackBuilder(editor, f =>
                {
                    var layout = Get<Welvoro.CoolSim.Forms.Models.RackLayout>(f, "m_layout");
                    Get<Welvoro.CoolSim.Forms.Views.RackElevation>(f, "elevation").SelectRack(layout.Racks[0]);
                    Get<TextBox>(f, "heatTextBox").Text = "2000";
                    Get<Button>(f, "setButton").PerformClick();
                    Get<Button>(f, "okButton").PerformClick();
                });
                editor.FireEditorOK(true);
                Application.DoEvents();
                Assert.AreEqual(2000, ((Rack)row.Racks[0]).HeatLoad.Value, 1e-6);
                Assert.AreNotEqual(2000, ((Rack)row.Racks[1]).HeatLoad.Value, 1e-6);
            }
            finally { editor.CloseOut(Context); }
        }

        /// <summary>
        /// Individual Rack Specification ticked, rack 2 picked under Rack Number (All and each rack
        /// offered), 3000 W typed: rack 1 picked shows its own load, rack 2 again its 3000 W, and OK
        /// sets rack 2 alone.
        /// </summary>
        [TestMethod]
        public void RackNumberPicksTheRackWhoseHeatLoadIsShownAndSet()
        {
            RackRow row;
            EditorViewSpec editor = RowEditor(out row);
            double load = ((Rack)row.Racks[0]).HeatLoad.Value;
            // The tick box shown below the Rack Builder button (its hidden twin is above).
            IndividualRackSpecification(editor);
            Assert.AreEqual("All,1,2,3,4,5", ((ChoiceViewSpec)EditorUnitsTest.Field(editor, "Rack Number")).Choices);
            EditorUnitsTest.Type(editor, "Rack Number", "2");
            ((IUnitsView)EditorUnitsTest.Field(editor, "Local Heat Load").ControlProxy).Units = "W";
            EditorUnitsTest.Type(editor, "Local Heat Load", "3000");
            var seen = new List<string>();
            foreach (string rack in new[] { "1", "2" })
            {
                EditorUnitsTest.Type(editor, "Rack Number", rack);
                seen.Add(EditorUnitsTest.Seen(editor, "Local Heat Load"));
            }
            editor.FireEditorOK(true);
            Application.DoEvents();
            CollectionAssert.AreEqual(new[] { load + "", "3000" }, seen, string.Join(", ", seen));
            CollectionAssert.AreEqual(new[] { load, 3000, load }, row.Racks.Cast<Rack>().Take(3).Select(r => r.HeatLoad.Value).ToArray());
        }

        /// <summary>The entries the Rack Number drop-down shows.</summary>
        static string Listed(EditorViewSpec editor)
        {
            return string.Join(",", ((ComboBox)EditorUnitsTest.Field(editor, "Rack Number").ControlProxy.RawControl).Items.Cast<object>());
        }

        /// <summary>
        /// Individual Rack Specification ticked, OK, rack 2 at 3000 W, the design unmarked: the row's
        /// editor opened again lists All and each rack at once, and rack 2 picked in the list shows
        /// 3000 W, marks nothing and sets rack 2 alone.
        /// </summary>
        [TestMethod]
        public void RowEditorOpenedAgainListsEachRackAndPicksRack2()
        {
            RackRow row;
            EditorViewSpec editor = RowEditor(out row);
            IndividualRackSpecification(editor);
            editor.FireEditorOK(true);
            Application.DoEvents();
            double load = ((Rack)row.Racks[0]).HeatLoad.Value;
            ((Rack)row.Racks[1]).HeatLoad.Value = 3000;
            row.HeatLoad.PreferredUnits = "W";
            Context.CurrentPackage.IsModified = false;
            editor = EditorUnitsTest.Open((CoolSimDoc)Context.CurrentRootDocument, row);
            Assert.AreEqual("All,1,2,3,4,5", Listed(editor));
            ((ComboBox)EditorUnitsTest.Field(editor, "Rack Number").ControlProxy.RawControl).SelectedIndex = 2;
            Assert.AreEqual("3000", EditorUnitsTest.Seen(editor, "Local Heat Load") + (Context.CurrentPackage.IsModified ? " marked" : ""));
            EditorUnitsTest.Type(editor, "Local Heat Load", "4000");
            editor.FireEditorOK(true);
            Application.DoEvents();
            CollectionAssert.AreEqual(new[] { load, 4000, load }, row.Racks.Cast<Rack>().Take(3).Select(r => r.HeatLoad.Value).ToArray());
        }

        /// <summary>Number of Racks 5 -> 7 in a row editor with Individual Rack Specification: Rack Number lists All, 1..7.</summary>
        [TestMethod]
        public void RackNumberListFollowsNumberOfRacks()
        {
            RackRow row;
            EditorViewSpec editor = RowEditor(out row);
            try
            {
                IndividualRackSpecification(editor);
                EditorUnitsTest.Type(editor, "NumberOfRacks", "7");
                Assert.AreEqual("All,1,2,3,4,5,6,7", Listed(editor));
            }
            finally { editor.CloseOut(Context); }
        }

        /// <summary>Slots picked in the Rack Builder, then Add Server: a server stands in them.</summary>
        [TestMethod]
        public void RackBuilderAddsAServerToPickedSlots()
        {
            RackRow row;
            EditorViewSpec editor = RowEditor(out row);
            try
            {
                RackBuilder(editor, f =>
                {
                    var layout = Get<Welvoro.CoolSim.Forms.Models.RackLayout>(f, "m_layout");
                    // A drag over the first rack's two lowest slots.
                    Get<Welvoro.CoolSim.Forms.Views.RackElevation>(f, "elevation").SelectRange(new Welvoro.CoolSim.Forms.Views.RackRange { FirstRack = 0, LastRack = 0, Bottom = 1, Top = 2 });
                    List<string> refusals = CloseDialogs(() => Get<Button>(f, "addServerButton").PerformClick());
                    Assert.AreEqual(0, refusals.Count, string.Join("\n", refusals));
                    var server = layout.Racks[0].Servers.Single();
                    Assert.AreEqual(1, server.Bottom);
                    Assert.AreEqual(2, server.Height);
                });
            }
            finally { editor.CloseOut(Context); }
        }

        /// <summary>
        /// A row of 7 racks (Number of Racks 5 -> 7, OK), saved; opened again, Rack Builder...,
        /// Cancel, the editor closed: the design is not marked and the row has not moved.
        /// </summary>
        [TestMethod]
        public void RackBuilderCancelledChangesNothing()
        {
            RackRow row;
            EditorViewSpec editor = RowEditor(out row);
            EditorUnitsTest.Type(editor, "NumberOfRacks", "7");
            editor.FireEditorOK(true);
            Application.DoEvents();
            var package = (CoolSimPackage)Context.CurrentPackage;
            package.Save(System.IO.Path.Combine(Scratch("rackbuilder"), "row.csp"));
            double[] saved = { row.Size.Y.Value, row.Transform.Translation.Y.Value, ((Rack)row.Racks[0]).Transform.Translation.Y.Value };
            editor = EditorUnitsTest.Open((CoolSimDoc)Context.CurrentRootDocument, row);
            RackBuilder(editor, f => Get<Button>(f, "cancelButton").PerformClick());
            editor.FireEditorCancel(true);
            Application.DoEvents();
            Assert.IsFalse(package.IsModified, "marked");
            CollectionAssert.AreEqual(saved, new[] { row.Size.Y.Value, row.Transform.Translation.Y.Value, ((Rack)row.Racks[0]).Transform.Translation.Y.Value });
        }

        /// <summary>The project's post-processing editor, opened (modal) from its Commands-pane action; act works in it, then it is closed.</summary>
        static void PostProcessingEditor(Action<EditorViewSpec> act)
        {
            var comm = (AdvPostProcessingComm)((ContainerComm)Context.CurrentPackage)["Post Processing"];
            var pane = (ContainerComm)((ContainerComm)((IGuiSpecSystem)App["Commands"]).Root)["CommonCommands"];
            var action = (Welvoro.Comm.Commands.CommandBase)(object)pane.GetCommChildren<ICommBase>(true).OfType<Welvoro.CoolSim.Actions.ActionOpenAdvPostProcessingEditor>().Single();
            IViewSpec editors = (IViewSpec)((IViewSpec)((IGuiSpecSystem)App["Dialogs"])[0])["EditorDialogs"];
            Modal(() => action.Run(null, new Welvoro.Comm.Commands.CommandEventArgs("Pressed", action.GUID, Context, new System.Collections.Generic.Dictionary<string, object>())),
                f => act(editors.GetCommChildren<EditorViewSpec>(true).Single(e => e.GetGuiAid().GetOriginalObject(Context) == comm)));
        }

        /// <summary>An edit of the post-processing editor updates its slices in place, with no warning.</summary>
        [TestMethod]
        public void PostProcessingEditAddsNoMessages()
        {
            Room(12, 3, 9);
            var post = (AdvPostProcessingComm)((ContainerComm)Context.CurrentPackage)["Post Processing"];
            PostProcessingEditor(editor =>
            {
                IViewSpec field = editor.GetCommChildren<IViewSpec>(true).First(v => v.Name == "Pathlines" && v.ControlProxy is IValue);
                foreach (string value in new[] { "High", "Low" })
                {
                    ((IValue)field.ControlProxy).StringValue = value;
                    ((dynamic)field).FireValueChanged(true);
                }
                Assert.AreEqual("Low", post.Pathlines.Value);
                Assert.IsFalse(App.GetMessageLibrary().GetCommChildren<ICommBase>(true).Any(m => m.Description.Contains("already exists")));
            });
        }

        /// <summary>Plot Setup's slice table shows one row for each slice the count asks for.</summary>
        [TestMethod]
        public void PlotSetupShowsARowForEachSlice()
        {
            Room(12, 3, 9);
            PostProcessingEditor(editor =>
            {
                IViewSpec count = editor.GetCommChildren<IViewSpec>(true).First(v => v.Name == "NumberOfTempContour" && v.ControlProxy is IValue);
                ((IValue)count.ControlProxy).StringValue = "2";
                ((dynamic)count).FireValueChanged(true);
                IViewSpec table = editor.GetCommChildren<IViewSpec>(true).Single(v => v.Name == "AxisTableTemp");
                Assert.IsNotNull(table.ControlProxy);
                Assert.AreEqual(10, table.GetCommChildren<IViewSpec>(true).Count(v => v.Name.StartsWith("Row_")));
                // The header and two slice rows.
                Assert.AreEqual(3, table.GetCommChildren<GridLayoutViewSpec>(true).Single().NumVisibleRows);
            });
        }
        /// <summary>
        /// Plot Setup: temperature clouds can be ticked only once "Customize result plots" is; so
        /// ticked, OK, they are on in the para.py a run uploads.
        /// </summary>
        [TestMethod]
        public void PlotSetupTemperatureCloudsReachPara()
        {
            Room(12, 3, 9);
            PostProcessingEditor(editor =>
            {
                IViewSpec Field(string name) => editor.GetCommChildren<IViewSpec>(true).First(v => v.Name == name && v.ControlProxy is IValue);
                void Tick(string name)
                {
                    ((IValue)Field(name).ControlProxy).StringValue = "True";
                    ((dynamic)Field(name)).FireValueChanged(true);
                }
                Assert.IsFalse(((Control)Field("CloudON").ControlProxy.RawControl).Enabled);
                Tick("UseAdvancePostProcessing");
                Assert.IsTrue(((Control)Field("CloudON").ControlProxy.RawControl).Enabled);
                Tick("CloudON");
                editor.FireEditorOK(true);
                Application.DoEvents();
            });
            string para;
            Assert.IsTrue(((CoolSimPackage)Context.CurrentPackage).GeneratePara(out para, Context));
            StringAssert.Contains(para, "CS_temp_clouds_onoff = 'on'");
        }
    }
}

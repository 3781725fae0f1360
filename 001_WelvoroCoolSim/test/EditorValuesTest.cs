using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Singletons;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Extensions;
using static Welvoro.CoolSim.Test.CoolSimStart;
using static Welvoro.CoolSim.Test.DialogsTest;

namespace Welvoro.CoolSim.Test
{
    /// <summary>Values typed into the editors and dialogs are shown whole and kept.</summary>
    [TestClass]
    public class EditorValuesTest
    {
        static CoolSimGraphicsComm Graphics => App.GetCommChildren<CoolSimGraphicsComm>(true).Single();

        /// <summary>Edit > Group on two CRACs, then the group opened: its start reads whole, and the fields and buttons lie on the dialog.</summary>
        [TestMethod]
        public void GroupEditorShowsItsStartAndItsButtons()
        {
            CoolSimDoc doc = Room(12, 3, 10);
            var a = Add<Crac>(doc, CracId, 3, 3);
            var b = Add<Crac>(doc, CracId, 6, 3);
            EditJobsTest.Select(a, b);
            EditJobsTest.Choose("GroupMenuItem");
            // Group leaves nothing selected; a member picked again names the group to edit
            EditJobsTest.Select(a);
            Modal(() => new Commands.EditGroupCommand().Run(null, new CommandEventArgs("EditGroup", "", Context, new Dictionary<string, object>())), f =>
            {
                var x = Get<NumericUpDown>(f, "startXNumericUpDown");
                Assert.AreEqual((double)x.Value, double.Parse(x.Text, CultureInfo.CurrentCulture), 1e-3);
                // Mono draws no text in a right-aligned NumericUpDown.
                Assert.AreEqual(HorizontalAlignment.Left, x.TextAlign);
                foreach (Control c in new Control[] { x, Get<Button>(f, "applyButton"), Get<Button>(f, "closeButton") })
                    Assert.IsTrue(f.ClientRectangle.Contains(f.RectangleToClient(c.RectangleToScreen(c.ClientRectangle))), c.Name + " off the dialog");
            });
        }

        /// <summary>Room > Air & Leakage > Tile Leakage: 1.75 per area applied is shown whole beside its radio button when opened again.</summary>
        [TestMethod]
        public void TileLeakageShowsAndKeepsAVolumetricFlowrate()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            Form editor = Opened(() => Graphics.OpenEditor(doc, doc.GetRoom(), Context));
            try
            {
                Modal(() => Click(editor, "tileLeakageButton"), f =>
                {
                    Get<RadioButton>(f, "volumetricFlowratePerAreaRadioButton").Checked = true;
                    Get<NumericUpDown>(f, "volumetricFlowrateAreaNumericUpDown").Value = 1.75m;
                    Get<Button>(f, "buttonApply").PerformClick();
                });
                Modal(() => Click(editor, "tileLeakageButton"), f =>
                {
                    var box = Get<NumericUpDown>(f, "volumetricFlowrateAreaNumericUpDown");
                    Assert.AreEqual((1.75).ToString("0.00", CultureInfo.CurrentCulture), box.Text);
                    Assert.IsTrue(Get<RadioButton>(f, "volumetricFlowratePerAreaRadioButton").Right <= box.Left, "the radio button lies over the box");
                });
            }
            finally { editor.Close(); }
        }

        /// <summary>External Flow Settings: a flow direction of 22.5 typed, OK, reads 22.5 when opened again.</summary>
        [TestMethod]
        public void ExternalFlowSettingsKeepTheDirectionTyped()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            doc.GetRoom().SetAirFlowDirection.Value = true;
            Form editor = Opened(() => Graphics.OpenEditor(doc, doc.GetRoom(), Context));
            try
            {
                Modal(() => Click(editor, "externalFlowButton"), f =>
                {
                    Get<TextBox>(f, "directionTextBox").Text = "22.5";
                    f.ValidateChildren();
                });
                string shown = null;
                Modal(() => Click(editor, "externalFlowButton"), f => shown = Get<TextBox>(f, "directionTextBox").Text);
                Assert.AreEqual(22.5, double.Parse(shown), 1e-9);
            }
            finally { editor.Close(); }
        }

        /// <summary>
        /// Options, General: 9 typed into "Delete session folders after (days)" (Mono's box raises
        /// KeyDown and KeyPress for it, no KeyUp), then the Units page, then OK: 9 is the preference.
        /// </summary>
        [TestMethod]
        public void OptionsKeepTheSessionDaysTypedOverAPageChange()
        {
            SessionDays((dialog, tree, days) =>
            {
                TextBox typed = days.Controls.OfType<TextBox>().Single();
                dialog.Activate();
                days.Focus();
                typed.SelectAll();
                var key = typeof(Control).GetMethod("WndProc", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic);
                foreach (int msg in new[] { 0x100, 0x102, 0x101 })  // WM_KEYDOWN, WM_CHAR, WM_KEYUP
                    key.Invoke(typed, new object[] { Message.Create(typed.Handle, msg, (IntPtr)(msg == 0x102 ? '9' : (int)Keys.D9), IntPtr.Zero) });
                Assert.AreEqual("9", typed.Text);
                tree.Focus();
                tree.SelectedNode = tree.Nodes.Cast<TreeNode>().First(n => n.Text == "Units");
                Application.DoEvents();
            });
        }

        /// <summary>
        /// The CRAC editor: the width typed, then at once the depth, key by key as the keyboard
        /// sends them (each key refreshes the editor): the depth box shows what was typed, and OK
        /// keeps both.
        /// </summary>
        [TestMethod]
        public void CracEditorKeepsTwoFieldsTypedOneAfterAnother()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            var crac = Add<Crac>(doc, CracId, 3, 3);
            ((Form)((IViewSpec)App.AppSpec).ControlProxy.RawControl).Show();
            Graphics.OpenEditor(doc, crac, Context);
            IViewSpec editors = (IViewSpec)((IViewSpec)((IGuiSpecSystem)App["Dialogs"])[0])["EditorDialogs"];
            var editor = editors.GetCommChildren<EditorViewSpec>(true).Single(e => e.GetGuiAid().GetOriginalObject(Context) == crac);
            TextBox Box(string name) => All((Control)editor.GetCommChildren<IViewSpec>(true).First(v => v.Name == name && v.ControlProxy is IValue).ControlProxy.RawControl).OfType<TextBox>().First();
            TextBox width = Box("End Point X"), depth = Box("End Point Z");
            for (Control c = width.Parent; c != null; c = c.Parent)
                if (c is TabPage page) ((TabControl)page.Parent).SelectedTab = page;
            width.FindForm().Activate();
            foreach (var (box, text) in new[] { (width, "1.2"), (depth, ".95") })
            {
                box.Focus();
                box.SelectAll();
                foreach (char k in text)
                {
                    box.SelectedText = k.ToString();
                    Application.DoEvents();
                }
            }
            Assert.AreEqual(".95", depth.Text);
            editor.FireEditorOK(true);
            Application.DoEvents();
            Assert.AreEqual(1.2, crac.Size.X.Value, 1e-6);
            Assert.AreEqual(0.95, crac.Size.Z.Value, 1e-6);
        }

        /// <summary>
        /// A cylinder's, a regular and an irregular polygon's Dimension (Z), as the Design tool bar
        /// places them, typed, OK: opened again, each shows the new size at the same start.
        /// </summary>
        [TestMethod]
        public void BlocksKeepTheSizeTypedAtTheirStart()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            foreach (ButtonViewSpec button in DesignToolbarTest.DragButtons.Where(b => b.Name.EndsWith("Block") && b.Name != "RectangularBlock"))
            {
                var block = Add<Welvoro.Comm.Graphics.Interfaces.IGeometryComm>(doc, button.ReferenceTypeId, 4, 4);
                EditorViewSpec editor = EditorUnitsTest.Open(doc, block);
                string start = EditorUnitsTest.Seen(editor, "Start Point Z");
                EditorUnitsTest.Type(editor, "End Point Z", "0.7");
                editor.FireEditorOK(true);
                Application.DoEvents();
                editor = EditorUnitsTest.Open(doc, block);
                try { Assert.AreEqual(start + ", 0.7 m", EditorUnitsTest.Seen(editor, "Start Point Z") + ", " + EditorUnitsTest.Seen(editor, "End Point Z"), button.Name); }
                finally { editor.CloseOut(Context); }
            }
        }

        /// <summary>
        /// A regular polygon as the Design tool bar places it: Number of Sides 6 typed, then its
        /// Dimension (Z) 0.7: the box shows 6, and OK builds six sides at the dimensions shown.
        /// </summary>
        [TestMethod]
        public void RegularPolygonKeepsTheSidesTypedAtTheDimensionsShown()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            var block = Add<RegularPolygonBlock>(doc, DesignToolbarTest.DragButtons.Single(b => b.Name.StartsWith("Regular")).ReferenceTypeId, 4, 4);
            EditorViewSpec editor = EditorUnitsTest.Open(doc, block);
            EditorUnitsTest.Type(editor, "NumberOfVerts", "6");
            string sides = ((Control)EditorUnitsTest.Field(editor, "NumberOfVerts").ControlProxy.RawControl).Text;
            EditorUnitsTest.Type(editor, "End Point Z", "0.7");
            string shown = EditorUnitsTest.Seen(editor, "End Point X") + " x " + EditorUnitsTest.Seen(editor, "End Point Z");
            editor.FireEditorOK(true);
            Application.DoEvents();
            Assert.AreEqual("6, 6: " + shown, sides + ", " + block.Vertices.Count + ": " + block.Size.X.Value.ToString("0.####") + " m x " + block.Size.Z.Value.ToString("0.####") + " m");
        }

        /// <summary>An In Room cylinder as the Design tool bar places it, only its Dimension (X) typed, OK: opened again, it is as high as the room, and its height is its size.</summary>
        [TestMethod]
        public void InRoomCylinderSpansTheRoomHeight()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            var cylinder = Add<CylindricalBlock>(doc, DesignToolbarTest.DragButtons.Single(b => b.Name.StartsWith("Cylind")).ReferenceTypeId, 4, 4);
            EditorViewSpec editor = EditorUnitsTest.Open(doc, cylinder);
            EditorUnitsTest.Type(editor, "End Point X", "0.4");
            editor.FireEditorOK(true);
            Application.DoEvents();
            editor = EditorUnitsTest.Open(doc, cylinder);
            try { Assert.AreEqual("InRoom 3 m, 3", cylinder.BlockType + " " + EditorUnitsTest.Seen(editor, "End Point Y") + ", " + cylinder.CylinderHeight.Value); }
            finally { editor.CloseOut(Context); }
        }

        /// <summary>A tile row with Individual Tile Specification, tile 3 at 40 % open area, unmarked; its editor opened.</summary>
        static EditorViewSpec TileRowEditor(out TileRow row)
        {
            CoolSimDoc doc = Room(12, 3, 9);
            row = Add<TileRow>(doc, TileRowId, 4, 4);
            row.IndividualTileSpecification.Value = true;
            ((Tile)row.Tiles[2]).PercentOpenArea.Value = 40;
            Context.CurrentPackage.IsModified = false;
            return EditorUnitsTest.Open(doc, row);
        }

        /// <summary>
        /// A tile row with Individual Tile Specification, tile 3 at 40 % open area, unmarked: in its
        /// editor tile 3 picked under Tile Number shows 40 and marks nothing; 50 typed, OK, sets tile 3 alone.
        /// </summary>
        [TestMethod]
        public void TileNumberShowsThePickedTileAndTheValueTypedSetsItAlone()
        {
            TileRow row;
            EditorViewSpec editor = TileRowEditor(out row);
            ((ComboBox)EditorUnitsTest.Field(editor, "Tile Number").ControlProxy.RawControl).SelectedIndex = 3;
            string shown = EditorUnitsTest.Seen(editor, "Local Percent Open Area") + (Context.CurrentPackage.IsModified ? " marked" : "");
            EditorUnitsTest.Type(editor, "Local Percent Open Area", "50");
            editor.FireEditorOK(true);
            Application.DoEvents();
            Assert.AreEqual("40: 25,25,50,25,25", shown + ": " + string.Join(",", row.Tiles.Cast<Tile>().Select(t => t.PercentOpenArea.Value)));
        }

        /// <summary>
        /// A tile row with Individual Tile Specification, tile 3 at 40 % open area: in its editor
        /// (Tile Number All) Start (X) moved and a make typed, OK: every tile takes the make, tile 3 keeps 40.
        /// </summary>
        [TestMethod]
        public void TileRowApplyWithAllKeepsEachTilesValuesButTheOneTyped()
        {
            TileRow row;
            EditorViewSpec editor = TileRowEditor(out row);
            EditorUnitsTest.Type(editor, "Start Point X", "3.7");
            EditorUnitsTest.Type(editor, "Local Make", "M");
            editor.FireEditorOK(true);
            Application.DoEvents();
            Assert.AreEqual("M25,M25,M40,M25,M25", string.Join(",", row.Tiles.Cast<Tile>().Select(t => t.Make.Value + t.PercentOpenArea.Value)));
        }

        /// <summary>
        /// A rack row with Individual Rack Specification, rack 1 at 2500 W and rack 2 at 3000 W: in its
        /// editor All picked under Rack Number, Start (X) moved and 10 % heat rejected by liquid typed,
        /// OK: every rack takes the 10 %, each keeps its heat load.
        /// </summary>
        [TestMethod]
        public void RackRowApplyWithAllKeepsEachRacksHeatLoadButTheValueTyped()
        {
            CoolSimDoc doc = Room(12, 3, 9);
            var row = Add<RackRow>(doc, RackRowId, 4, 4);
            row.IndividualRackSpecification.Value = true;
            ((Rack)row.Racks[0]).HeatLoad.Value = 2500;
            ((Rack)row.Racks[1]).HeatLoad.Value = 3000;
            EditorViewSpec editor = EditorUnitsTest.Open(doc, row);
            EditorUnitsTest.Type(editor, "Rack Number", "All");
            EditorUnitsTest.Type(editor, "Start Point X", "2.55");
            EditorUnitsTest.Type(editor, "heat rejected by liquid", "10");
            editor.FireEditorOK(true);
            Application.DoEvents();
            Assert.AreEqual("2500/10,3000/10,4000/10,4000/10,4000/10", string.Join(",", row.Racks.Cast<Rack>().Select(r => r.HeatLoad.Value + "/" + r.HeatRejectedByLiquid.Value)));
        }
    }
}

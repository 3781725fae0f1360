using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Graphics.ViewSpecs;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Atoms;
using Welvoro.Graphics.Interfaces;

namespace Welvoro.CoolSim.Specs
{
    /// <summary>
    /// Window manager of the Design tab: CoolSim viewports, and the main toolbar buttons the
    /// menus press by name (ActionPressToolbarButton). A press runs the common command of the
    /// button, or opens the library browser. The drag buttons that follow place each kind of
    /// in-room object where they are dropped in a view (GraphicsViewportViewSpec's drop makes it
    /// from the button's ReferenceTypeId, the defaults of CreateStateAppliersSystem).
    /// </summary>
    public class CoolSimGraphicsWinManViewSpec : GraphicsWinManViewSpec
    {
        const string c_commands = "$(CurrentApplication)/Commands/[0]/CommonCommands/";

        // Kept so that updateFromRoomChange can follow the room.
        ButtonViewSpec m_cracBtn = null;
        ButtonViewSpec m_grilleBtn = null;

        protected override GraphicsMainViewSpec getViewport(StandardView orientation, string name)
        {
            return new CoolSimGraphicsMainViewSpec() { InitialView = orientation, Name = name };
        }

        protected override void addCustomBuild(ICommContext context)
        {
            // The non-primary copy in the second window shows the views only.
            if (!IsPrimaryLayout)
                return;
            // As on the canvas's tool bar: the drag buttons, a separator, then the commands.
            // The CRAC's reference type is the room's raised floor and ceiling return
            // (updateFromRoomChange); the room editor enables the grille only with a ceiling return.
            m_cracBtn = addDragButton("Crac", "CRAC", "Add CRAC", "CRAC_Button_48x48.png", "Crac", "ExpectRaisedFloor", "False", "ExpectCeilingReturn", "False");
            addDragButton("RackRow", "Rack\nRow", "Add Rack Row", "RackRow_Button_48x48.png", "RackRow", "FlowType", "FrontRear");
            addDragButton("TileRow", "Tile\nRow", "Add Tile Row", "Tile_Button_48x48.png", "TileRow");
            addDragButton("PDU", "PDU", "Add PDU", "PDU_Button_48x48.png", "PDU", "BlockType", "InRoom");
            addDragButton("SupplementalCooler", "Sup.\nCooler", "Add Supplemental Cooler", "SupCool_Button_48x48.png", "SupplementalCooler");
            m_grilleBtn = addDragButton("Grille", "Grille", "Add Ceiling Grille", "Ceiling_Grille_Button_48x48.png", "Grill", "GrillLocation", "Ceiling");
            m_grilleBtn.Enabled = false;
            addDragButton("Cutout", "Cutout", "Add Cable Cutout", "Cable_Cutout_Button_48x48.png", "Cutout");
            addDragButton("Baffle", "Baffle", "Add Baffle", "Baffle_Button_48x48.png", "Baffle", "Location", "InRoom");
            addDragButton("Duct", "Duct", "Add Duct", "Ducts_Diffusers_Button_48x48.png", "NewDuct");
            addDragButton("Sensor", "Sensor", "Add Sensor", "VFD_sensor_icon.png", "Sensor");
            addDragButton("InletsOutlets", "Inlet/\nOutlet", "Add Inlet/Outlet", "", "InletsOutlets", "Location", "InRoom");
            addDragButton("VelocityIO", "Velocity\nInlet", "Add Velocity Inlet", "velocity_in_01_42_70.png", "VelocityIO");
            addDragButton("RectangularBlock", "Block", "Add Rectangular Block", "Rectangular_Block_Button_48x48.png", "RectangularBlock", "BlockType", "InRoom");
            addDragButton("CylindricalBlock", "Cylinder", "Add Cylindrical Block", "Cylindrical_Block_Button_48x48.png", "CylindricalBlock", "BlockType", "InRoom", "CylinderAxis", "Y");
            addDragButton("RegularPolygonBlock", "Regular\nPolygon", "Add Regular Polygon Block", "Polygon_Button_48x48.png", "RegularPolygonBlock", "BlockType", "InRoom");
            addDragButton("IrregularPolygonBlock", "Irregular\nPolygon", "Add Irregular Polygon Block", "Polygon_Button_48x48.png", "IrregularPolygonBlock", "BlockType", "InRoom");

            SeparatorViewSpec sep = new SeparatorViewSpec();
            sep.Name = "DesignSeperator1";
            m_toolbar.Add(sep);

            addButton("Libraries", "Library", "Open the library browser", "tb_Library_48x48.png", false);
            addButton("PowerView", "Power\nView", "Colour the racks by their power", "tb_PowerView_48x48.png", true);
            addButton("Smart Measure", "Smart\nMeasure", "Measure distances in the room", "tb_SmartMeasure_48x48.png", false);
            addButton("PreSimulationReport", "Pre-Sim\nReport", "Show the pre-simulation report", "tb_PreSimulationReport_48x48.png", false);
            addButton("Run Job", "Run\nSimulation", "Run the simulation", "tb_RunJob_48x48.png", false);
            addButton("View Report", "Status\nReport", "Show the status of the simulation", "tb_ViewReport_48x48.png", false);
            addButton("OpenCopyPastePanel", "Copy\nPaste", "Copy the selected objects and paste them", "", false);
        }

        /// <summary>
        /// A button dragged into a view: its reference type is the id of the type's defaults for
        /// the given property pairs, as CreateStateAppliersSystem keys them.
        /// </summary>
        ButtonViewSpec addDragButton(string name, string label, string tooltip, string resourceId, string type, params string[] typeProps)
        {
            Dictionary<string, string> newDefaultsDict = new Dictionary<string, string>();
            for (int i = 0; i < typeProps.Length; i += 2)
                newDefaultsDict.Add(typeProps[i], typeProps[i + 1]);
            ButtonViewSpec button = addButton(name, label, tooltip, resourceId, false);
            button.DragEnabled = true;
            button.ReferenceTypeId = DefaultsStateApplier.GetIdForTypeProps("Welvoro.CoolSim.Comms." + type, newDefaultsDict);
            return button;
        }

        ButtonViewSpec addButton(string name, string label, string tooltip, string resourceId, bool canToggle)
        {
            ButtonViewSpec button = new ButtonViewSpec();
            button.Name = name;
            button.Label = label;
            button.Tooltip = tooltip;
            button.ResourceId = resourceId;
            button.BuddyId = this.GUID;
            button.CanToggle = canToggle;
            button.HasImage = true;
            button.Alignment = AlignmentTypes.CenterMiddle;
            m_toolbar.Add(button);
            return button;
        }

        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            base.HandleCommandEvent(sender, args);
            followRoom(args.Context);
            ButtonViewSpec button = sender as ButtonViewSpec;
            if (args.CommandName != "Pressed" || button == null || button.BuddyId != this.GUID)
                return;
            switch (button.Name)
            {
                case "Libraries":
                    ((CoolSimApplication)args.Context.CurrentApplication).LibraryBrowser.Open(args.Context);
                    break;
                case "PowerView":
                case "Smart Measure":
                case "PreSimulationReport":
                case "OpenCopyPastePanel":
                    runCommand(button.Name, args);
                    break;
                case "Run Job":
                    runCommand("RunJob", args);
                    break;
                case "View Report":
                    runCommand("ViewReport", args);
                    break;
            }
        }

        // A new or opened design refreshes every view.
        protected override void refreshValues(ICommContext context)
        {
            base.refreshValues(context);
            followRoom(context);
        }

        void followRoom(ICommContext context)
        {
            IRootDocumentComm activeDoc = context.CurrentRootDocument;
            if (activeDoc is IGeometryDocument && ((IGeometryDocument)activeDoc).GetGeometricRoot(context) is Comms.Room)
                updateFromRoomChange((Comms.Room)((IGeometryDocument)activeDoc).GetGeometricRoot(context), context);
        }

        /// <summary>
        /// The CRAC button takes the defaults of the room's raised floor and ceiling return, and
        /// the grille button is enabled only with a ceiling return, as the room editor sets it.
        /// </summary>
        protected virtual void updateFromRoomChange(Comms.Room room, ICommContext context)
        {
            if (m_cracBtn == null)
                return;
            Dictionary<string, string> newDefaultsDict = new Dictionary<string, string>();
            newDefaultsDict.Add("ExpectRaisedFloor", room.RaisedFloor ? "True" : "False");
            newDefaultsDict.Add("ExpectCeilingReturn", room.CeilingReturn ? "True" : "False");
            m_cracBtn.ReferenceTypeId = DefaultsStateApplier.GetIdForTypeProps("Welvoro.CoolSim.Comms.Crac", newDefaultsDict);
            if (m_grilleBtn.Enabled != room.CeilingReturn)
            {
                m_grilleBtn.Enabled = room.CeilingReturn;
                m_grilleBtn.Reset(context, true);
                m_grilleBtn.RefreshValues(context, true);
            }
        }

        void runCommand(string name, CommandEventArgs args)
        {
            ICommandBase command = PathComm.FindObject(c_commands + name, args.Context) as ICommandBase;
            if (command != null)
                command.Run(this, args);
        }
    }
}

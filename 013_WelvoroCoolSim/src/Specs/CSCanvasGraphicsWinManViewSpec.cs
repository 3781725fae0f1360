/*
 * Builds the cooling simulation canvas window's toolbar and routes presses from its buttons.
 * addCustomBuild adds three draggable equipment buttons (chiller, cooling tower, pump), each
 * carrying a reference type id looked up from a type name plus default overrides, then a separator
 * and two more buttons. Every button gets this spec's GUID as BuddyId, and HandleCommandEvent acts
 * only on presses whose sender has that id, dispatching the LineConnection and LocationInformation
 * buttons by name to commands found under the current application. On a primary layout,
 * initializeSpec also registers this spec to receive two data items.
 */
using System.Collections.Generic;
using Welvoro.Comm.Graphics.Interfaces;
using System.Drawing;
using System.Windows.Forms;
using System.Xml.Serialization;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Graphics.ViewSpec;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Specs;
using Welvoro.CoolSim;
using Welvoro.CoolSim.Actions;
using Welvoro.CoolSim.Comms;
using Welvoro.Graphics.Interfaces;


namespace Welvoro.CoolSim.Specs
{
    public class CSCanvasGraphicsWinManViewSpec : EngCanvasWinManViewSpec
    {
        // Standard constructor for CSCanvasGraphicsWinManViewSpec
        public CSCanvasGraphicsWinManViewSpec()
        {
        }
    
        /// <summary>
        /// Hold the equipment buttons built by addCustomBuild; they stay null until that method has
        /// run.
        /// </summary>
        Comm.Gui.ViewSpecs.ButtonViewSpec m_chillerBtn = null;
        Comm.Gui.ViewSpecs.ButtonViewSpec m_coolingTowerBtn = null;
        Comm.Gui.ViewSpecs.ButtonViewSpec m_pumpBtn = null;

        //===========
        // Methods: CSCanvasGraphicsWinManViewSpec (instance)
        //===========
        
        // Add toolbar buttons to this model as needed
        protected override void addCustomBuild(ICommContext context)
        {
            IPreferencesComm pref = (IPreferencesComm)((CoolSimApplication)context.CurrentApplication)["Preferences"];
            // A single dictionary is reused for all three equipment buttons. It is cleared before
            // each use so that one button's overrides never carry over into the next lookup.
            Dictionary<string, string> newDefaultsDict = new Dictionary<string, string>(); // For overriding defaults when the object is created    
            string referenceTypeId = string.Empty;
            
            //  Add chiller button
            newDefaultsDict.Clear();
            newDefaultsDict.Add("ExpectRaisedFloor", "False");
            newDefaultsDict.Add("ExpectCeilingReturn", "False");
            // The id comes from the comm type name together with the overrides, so all three
            // equipment buttons are looked up with raised floor and ceiling return set to "False".
            referenceTypeId = DefaultsStateApplier.GetIdForTypeProps("Welvoro.CoolSim.Comms.Chiller", newDefaultsDict);
            ButtonViewSpec buttonViewSpec = new Comm.Gui.ViewSpecs.ButtonViewSpec();
            buttonViewSpec.Name = "Chiller";
            buttonViewSpec.Tooltip = "Add Chiller";
            buttonViewSpec.ResourceId = "tb_chiller_42_67_01.png";
            buttonViewSpec.Label = "Chiller";
            // HandleCommandEvent compares a pressed button's BuddyId with this GUID, which filters
            // out presses from other windows' toolbars.
            buttonViewSpec.BuddyId = this.GUID;
            buttonViewSpec.CanToggle = false;
            buttonViewSpec.HasImage = true;
            // Only the equipment buttons are drag-enabled; the LineConnection and
            // LocationInformation buttons below leave DragEnabled unset.
            buttonViewSpec.DragEnabled = true;
            buttonViewSpec.ReferenceTypeId = referenceTypeId;
            m_toolbar.Add(buttonViewSpec);
            m_chillerBtn = buttonViewSpec;

            //  Add cooling tower button
            newDefaultsDict.Clear();
            newDefaultsDict.Add("ExpectRaisedFloor", "False");
            newDefaultsDict.Add("ExpectCeilingReturn", "False");
            referenceTypeId = DefaultsStateApplier.GetIdForTypeProps("Welvoro.CoolSim.Comms.CoolingTower", newDefaultsDict);
            buttonViewSpec = new Comm.Gui.ViewSpecs.ButtonViewSpec();
            buttonViewSpec.Name = "CoolingTower";
            buttonViewSpec.Tooltip = "Add Cooling Tower";
            buttonViewSpec.ResourceId = "tb_cooling_tower_42_67_01.png";
            // The "\n" makes the label wrap onto two lines under the image.
            buttonViewSpec.Label = "Cooling\nTower";
            buttonViewSpec.BuddyId = this.GUID;
            buttonViewSpec.CanToggle = false;
            buttonViewSpec.HasImage = true;
            buttonViewSpec.DragEnabled = true;
            buttonViewSpec.ReferenceTypeId = referenceTypeId;
            m_toolbar.Add(buttonViewSpec);
            m_coolingTowerBtn = buttonViewSpec;


            //  Add pump button
            newDefaultsDict.Clear();
            newDefaultsDict.Add("ExpectRaisedFloor", "False");
            newDefaultsDict.Add("ExpectCeilingReturn", "False");
            referenceTypeId = DefaultsStateApplier.GetIdForTypeProps("Welvoro.CoolSim.Comms.Pump", newDefaultsDict);
            buttonViewSpec = new Comm.Gui.ViewSpecs.ButtonViewSpec();
            buttonViewSpec.Name = "Pump";
            buttonViewSpec.Tooltip = "Add Pump";
            buttonViewSpec.ResourceId = "tb_pump_42_67_01.png";
            buttonViewSpec.Label = "Pump";
            buttonViewSpec.BuddyId = this.GUID;
            buttonViewSpec.CanToggle = false;
            buttonViewSpec.HasImage = true;
            buttonViewSpec.DragEnabled = true;
            buttonViewSpec.ReferenceTypeId = referenceTypeId;
            m_toolbar.Add(buttonViewSpec);
            m_pumpBtn = buttonViewSpec;

            // Seperator
            SeparatorViewSpec sep = new SeparatorViewSpec();
            // Its 40-wide black bar separates the equipment buttons from the tool buttons.
            sep.Name = "CanvaSeperator1";
            sep.Width = 40;
            sep.BackColor = Color.Black;
            m_toolbar.Add(sep);

            // Add Line Connection Button
            buttonViewSpec = new Comm.Gui.ViewSpecs.ButtonViewSpec();
            // HandleCommandEvent matches this exact name, so renaming the button stops its press
            // from running the line command.
            buttonViewSpec.Name = "LineConnection";
            buttonViewSpec.Tooltip = "Line Connection";
            buttonViewSpec.ResourceId = "tb_pipe_conn_42_67_01.png";
            buttonViewSpec.Label = "Pipe\nConnect";
            buttonViewSpec.BuddyId = this.GUID;
            // This is the only toolbar button that can toggle; the others act on a single press.
            buttonViewSpec.CanToggle = true;
            buttonViewSpec.HasImage = true;
            m_toolbar.Add(buttonViewSpec);

            // Add location Button
            buttonViewSpec = new Comm.Gui.ViewSpecs.ButtonViewSpec();
            // HandleCommandEvent matches this exact name to open the location editor.
            buttonViewSpec.Name = "LocationInformation";
            buttonViewSpec.Tooltip = "Location Information";
            buttonViewSpec.ResourceId = "tb_location_42_67_01.png";
            buttonViewSpec.Label = "Location";
            buttonViewSpec.BuddyId = this.GUID;
            buttonViewSpec.CanToggle = false;
            buttonViewSpec.HasImage = true;
            m_toolbar.Add(buttonViewSpec);
        }

        protected override CSCanvasGraphicsMainViewSpec getViewport(StandardView orientation, string name)
        {
            return new CanvasMainViewSpec();
        }

        // Handle command events
        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            // When the root document is a geometry document, every command event runs the room
            // update below and the base handler is skipped; any other kind of document goes to the
            // base handler instead.
            IRootDocumentComm activeDoc = args.Context.CurrentRootDocument;
            if (activeDoc is IGeometryDocument)
            {
                IGeometryComm geoRoot = ((IGeometryDocument)activeDoc).GetGeometricRoot(args.Context);
                // Only a root of type Room triggers the update; for any other geometric root,
                // nothing happens in this branch.
                if (geoRoot is Comms.Room)
                {
                    Comms.Room room = (Comms.Room)geoRoot;
                    updateFromRoomChange(room, args.Context);
                }
            }
            else
            {
                base.HandleCommandEvent(sender, args);
            }

            // The press check runs after either branch, so a toolbar press is handled whatever
            // kind of root document is open.
            if (args.CommandName == "Pressed" && sender is ButtonViewSpec)
            {
                ButtonViewSpec buttonToolbarButton = (ButtonViewSpec)sender;
                if (buttonToolbarButton.BuddyId == this.GUID)
                {
                    if (buttonToolbarButton.Name == "LineConnection")
                    {
                        // The command is resolved by path under the current application's first
                        // Commands entry. If the command is missing or has another type, the type
                        // check fails and the press does nothing.
                        ICommBase buttonCmd = PathComm.FindObject(@"$(CurrentApplication)/Commands/[0]/CommonCommands/LineConnection", args.Context);
                        if (buttonCmd is ActionDrawCanvasLine)
                        {
                            ActionDrawCanvasLine actionDrawCanvasLine = (ActionDrawCanvasLine)buttonCmd;
                            // The command is run with this spec as the sender, alongside the
                            // original event arguments.
                            actionDrawCanvasLine.Run(this, args);
                        }
                    }
                    else if (buttonToolbarButton.Name == "LocationInformation")
                    {
                        // As with LineConnection, a missing command or one of another type makes
                        // this press a no-op.
                        ICommBase buttonCmd = PathComm.FindObject(@"$(CurrentApplication)/Commands/[0]/CommonCommands/LocationInformation", args.Context);
                        if (buttonCmd is ActionOpenLocationInformationEditor)
                        {
                            ActionOpenLocationInformationEditor actionOpenLocationInformationEditor = (ActionOpenLocationInformationEditor)buttonCmd;
                            actionOpenLocationInformationEditor.Run(this, args);
                        }
                    }
                }
            }           
        }

        // Update reference block defaults if the room parameters change
        protected virtual void updateFromRoomChange(Comms.Room room, ICommContext context)
        {
            Dictionary<string, string> newDefaultsDict = new Dictionary<string, string>();
            string referenceTypeId = string.Empty;
            // The room's flags become the same string keys used for the toolbar lookups. For
            // example, RaisedFloor true and CeilingReturn false give "True" and "False".
            newDefaultsDict.Add("ExpectRaisedFloor", room.RaisedFloor ? "True" : "False");
            newDefaultsDict.Add("ExpectCeilingReturn", room.CeilingReturn ? "True" : "False");
        }

        public void DoLayout()
        {
        }

        // Refresh values within the spec, including all specs anchored to this one.
        protected override void refreshValues(ICommContext context)
        {
            base.refreshValues(context);
        }

        // Initialize the spec

        protected override void initializeSpec(ICommContext context)
        {
            base.initializeSpec(context); // Always do first

            // Only the primary layout registers for these data items; other layouts of this spec
            // receive neither of them.
            if (this.IsPrimaryLayout)
            {
                // Add receiving data items if any.
                IDataSystem dataSystem = context.CurrentApplication.GetDataSystem(context);
                // The registration is made under this spec's GUID, so the data item is sent to
                // this spec instance.
                dataSystem.AddDataItem("AppForm.TitleChange", "PrimaryGraphics", this.GUID, context);
                dataSystem.AddDataItem("AppIsUp", "Primaryraphics", this.GUID, context);
            }
        }
    }
}

/*
 * Converts an exported collection of AutoCool components into geometry objects in the current
 * CoolSim document. Upload first finds the collection's "Room" entry and copies its size and
 * plenum heights onto the document's room. It then walks every entry and dispatches on its Type
 * string. For each entry it builds a document object through CommFactory, applies a defaults set
 * chosen from the type and a few type-specific properties, converts the entry's bounds to a
 * position measured from the room's minimum corner with Z mirrored, sets type-specific values and
 * adds the object to the document. Rack rows and tile rows are placed through their child racks
 * and tiles, not from their own bounds. The class keeps no fields, so all state passes through the
 * context's current document.
 */
using System;
using System.Collections.Generic;
using Welvoro.CoolSim.Comms;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Utility
{
  /// <summary>
  /// Holds no state between calls, so a single instance can run Upload any number of times. Each
  /// run adds new objects to whatever document is current in the context at that moment.
  /// </summary>
  public class AutoCoolImporter
  {
    /// <summary>
    /// Public entry point, which delegates the whole import to upload.
    /// </summary>
    public void Upload(ExportCollection exportCollection, ICommContext context)
    {
      upload(exportCollection, context);
    }

    private void upload(ExportCollection comps, ICommContext context)
    {
      //Setup Room
      AutoCoolRoom autoCoolRoom = AutoCoolRoom.Instance();
      // The room used for every later offset is the first collection entry whose Type is "Room".
      // It replaces the value from Instance() above, and becomes null if that entry is not an
      // AutoCoolRoom.
      autoCoolRoom = comps.BaseCommCollection.Find(x => x.Type == "Room") as AutoCoolRoom;
      // The room is sized before any component is created. RefreshRackValue later reads the
      // document room, so it sees the imported dimensions.
      setRoom(autoCoolRoom, context);

      // The Room entry itself, and any type without a case, fall through the switch and are
      // skipped.
      foreach (var component in comps.BaseCommCollection)
      {
        // The type string selects both the switch case and the document type name,
        // "Welvoro.CoolSim.Comms." plus the type.
        string type = component.Type;

        switch (type)
        {
          case "Crac":
            AutoCoolCRAC autoCRAC = component as AutoCoolCRAC;
            createCracAndUpdateValues(autoCRAC, autoCoolRoom, context);
            break;
          case "PDU":
            AutoCoolPDU autoPDU = component as AutoCoolPDU;
            createPDUAndUpdateValues(autoPDU, autoCoolRoom, context);
            break;
          case "RectangularBlock":
            AutoCoolRectangularBlock autoBlock = component as AutoCoolRectangularBlock;
           createRectangularBlockAndUpdateValues(autoBlock, autoCoolRoom, context);
            break;
          case "RackRow":
            AutoCoolRackRow autoRackRow = component as AutoCoolRackRow;
            createRackRowAndUpdateValues(autoRackRow, autoCoolRoom, context);
            break;
          case "TileRow":
            AutoCoolTileRow autoTileRow = component as AutoCoolTileRow;
            createTileRowAndUpdateValues(autoTileRow, autoCoolRoom, context);
            break;
        };
      }        
    }

    /// <summary>
    /// Size is the bounds span on each axis. For example, X bounds from 2 to 5 give a width of 3.
    /// </summary>
    private void getSize(AutoCoolComponent compoent, out CBTriplet<double, double, double> size)
    {
      size.First = compoent.BoundsMax.X - compoent.BoundsMin.X;
      size.Second = compoent.BoundsMax.Y - compoent.BoundsMin.Y;
      size.Third = compoent.BoundsMax.Z - compoent.BoundsMin.Z;      
    }

    /// <summary>
    /// Writes the imported width, height, depth and both plenum heights onto the document's room.
    /// RefreshObject is called only after all five values are set.
    /// </summary>
    private void setRoom(AutoCoolRoom autoCoolRoom, ICommContext context)
    {
      CBTriplet<double, double, double> size;
      getSize(autoCoolRoom, out size);
      ((((CoolSimDoc)context.CurrentDocument).GetRoom()).Size.X).Value = size.First;
      ((((CoolSimDoc)context.CurrentDocument).GetRoom()).Size.Y).Value = size.Second;
      ((((CoolSimDoc)context.CurrentDocument).GetRoom()).Size.Z).Value = size.Third;
      ((((CoolSimDoc)context.CurrentDocument).GetRoom()).SupplyPlenumHeight).Value = autoCoolRoom.SupplyHeight;
      ((((CoolSimDoc)context.CurrentDocument).GetRoom()).ReturnPlenumHeight).Value = autoCoolRoom.ReturnHeight;
      ((((CoolSimDoc)context.CurrentDocument).GetRoom())).RefreshObject(context);
    }

    private void createTileRowAndUpdateValues(AutoCoolTileRow autoTileRow, AutoCoolRoom autoCoolRoom, ICommContext context)
    {
      IGeometryComm tileRowComm = createComponentAndSetCommonProperty(autoTileRow, autoCoolRoom, context);
      TileRow tileRow = tileRowComm as TileRow;
      if (tileRow != null)
      {
        // The property path addresses the first tile only. It replaces the open-area value of 25
        // that GetTestProperties put in the defaults lookup.
        tileRow.SetFieldValue("Tiles.0.Percent Open Area", autoTileRow.PercentOpenArea.ToString());
       }
      ((CoolSimDoc)context.CurrentDocument).AddGeometryObject(tileRowComm, true, true, false, context);    
    }

    /// <summary>
    /// Rack rows are marked archival and added with a different second flag from the other types.
    /// RefreshRackValue and Repair run only after the row is in the document.
    /// </summary>
    private void createRackRowAndUpdateValues(AutoCoolRackRow autoRackRow, AutoCoolRoom autoCoolRoom, ICommContext context)
    {
      IGeometryComm rackRowComm = createComponentAndSetCommonProperty(autoRackRow, autoCoolRoom, context);
      rackRowComm.IsArchivalItem = true;
      RackRow rackRow = rackRowComm as RackRow;
      ((CoolSimDoc)context.CurrentDocument).AddGeometryObject(rackRowComm, true, false, false, context);
      rackRow.RefreshRackValue(((CoolSimDoc)context.CurrentDocument).GetRoom());
      rackRow.Repair(context);
    }

    /// <summary>
    /// Copies the row heat load, each rack's heat load and name, and the direction vectors. Racks
    /// are paired by index, and IndividualRackSpecification is switched on so per-rack heat loads
    /// are kept.
    /// </summary>
    private void setFlowDirection(AutoCoolRackRow autoCoolRackRow, RackRow rackRow)
    {
      rackRow.HeatLoad.Value = autoCoolRackRow.HeatLoad;
      int rackIndex = 0;
      rackRow.IndividualRackSpecification.Value = true;
      foreach (Rack rack in rackRow.Racks)
      {
        rack.HeatLoad.Value = autoCoolRackRow.Racks[rackIndex].HeatLoad;
        rack.Name = autoCoolRackRow.Racks[rackIndex].Name;
        rackIndex++;

        // The row vectors are rewritten with the same values on every pass. A row with no racks
        // keeps its default direction vectors. In each case the row direction is horizontal and
        // perpendicular to the flow.
        switch (autoCoolRackRow.FlowDirection)
        {
          case FlowDirectionType.Positive_X:
            //set rack
            rack.FlowDirection.X.Value = 1;
            rack.FlowDirection.Y.Value = 0;
            rack.FlowDirection.Z.Value = 0;

            //set rowRow
            rackRow.RowDirection.X.Value = 0;
            rackRow.RowDirection.Y.Value = 0;
            rackRow.RowDirection.Z.Value = 1;

            rackRow.FlowDirection.X.Value = 1;
            rackRow.FlowDirection.Y.Value = 0;
            rackRow.FlowDirection.Z.Value = 0;
            break;
          case FlowDirectionType.Negative_X:
            //set rack
            rack.FlowDirection.X.Value = -1;
            rack.FlowDirection.Y.Value = 0;
            rack.FlowDirection.Z.Value = 0;

            //set rowRow
            rackRow.RowDirection.X.Value = 0;
            rackRow.RowDirection.Y.Value = 0;
            rackRow.RowDirection.Z.Value = -1;

            rackRow.FlowDirection.X.Value = -1;
            rackRow.FlowDirection.Y.Value = 0;
            rackRow.FlowDirection.Z.Value = 0;
            break;
          // The Y directions are written on the document's Z axis with their sign reversed, and
          // the row then runs along X.
          case FlowDirectionType.Positive_Y:
            //set rack
            rack.FlowDirection.X.Value = 0;
            rack.FlowDirection.Y.Value = 0;
            rack.FlowDirection.Z.Value = -1;

            //set rowRow
            rackRow.RowDirection.X.Value = -1;
            rackRow.RowDirection.Y.Value = 0;
            rackRow.RowDirection.Z.Value = 0;

            rackRow.FlowDirection.X.Value = 0;
            rackRow.FlowDirection.Y.Value = 0;
            rackRow.FlowDirection.Z.Value = -1;
            break;
          case FlowDirectionType.Negative_Y:
            //set rack
            rack.FlowDirection.X.Value = 0;
            rack.FlowDirection.Y.Value = 0;
            rack.FlowDirection.Z.Value = 1;

            //set rowRow
            rackRow.RowDirection.X.Value = 1;
            rackRow.RowDirection.Y.Value = 0;
            rackRow.RowDirection.Z.Value = 0;

            rackRow.FlowDirection.X.Value = 0;
            rackRow.FlowDirection.Y.Value = 0;
            rackRow.FlowDirection.Z.Value = 1;
            break;
        };
      }
    }

    private void createRectangularBlockAndUpdateValues(AutoCoolRectangularBlock autoBlock, AutoCoolRoom autoCoolRoom, ICommContext context)
    {
      IGeometryComm rectBlockComm = createComponentAndSetCommonProperty(autoBlock, autoCoolRoom, context);
      var yTran = rectBlockComm.Transform.Translation.Y;
      // computePositionandSize centres the block at half its height, so the block is lifted by the
      // supply plenum height. For example, with a height of 2 and a supply height of 0.6, the
      // centre moves from 1 to 1.6.
      yTran.Value += autoCoolRoom.SupplyHeight;
      ((CoolSimDoc)context.CurrentDocument).AddGeometryObject(rectBlockComm, true, true, false, context);
    }

    private void createPDUAndUpdateValues(AutoCoolPDU autoPDU, AutoCoolRoom autoCoolRoom, ICommContext context)
    {
      IGeometryComm pduComm = createComponentAndSetCommonProperty(autoPDU, autoCoolRoom, context);
      PDU pdu = pduComm as PDU;
      // The block type is set before the object is added, and the heat load is written afterwards
      // on the same object.
      pdu.BlockType = BlockTypes.General;
      ((CoolSimDoc)context.CurrentDocument).AddGeometryObject(pduComm, true, true, false, context);
      if(pdu != null)
      {
        pdu.HeatLoad.Value = autoPDU.HeatLoad;
      }
    }

    private void createCracAndUpdateValues(AutoCoolCRAC autoCrac, AutoCoolRoom autoCoolRoom, ICommContext context)
    {
      IGeometryComm cracCommGeom = createComponentAndSetCommonProperty(autoCrac, autoCoolRoom, context);
      Crac crac = cracCommGeom as Crac;
      // The CRAC is added to the document only when the created object is a Crac; otherwise
      // nothing is added for this entry.
      if (crac != null)
      {
        crac.CoolingMethod.Value = 0;
        crac.CoolingCapacity.Value = autoCrac.CracCoolingCapacity;
        ((CoolSimDoc)context.CurrentDocument).AddGeometryObject(cracCommGeom, true, true, false, context);
      }
    }

    /// <summary>
    /// Creates the object with defaults, copies the name, and then places it. Rows are placed from
    /// their children, and every other type is placed from its own bounds.
    /// </summary>
    private IGeometryComm createComponentAndSetCommonProperty(AutoCoolComponent autoComp, AutoCoolRoom autoroom,
                                                              ICommContext context)
    {
      IGeometryComm comm = createAndSetDefaultValueCoolSimComponent(autoComp, context);
      CBTriplet<double, double, double> sizes = new CBTriplet<double, double, double>();
      CBTriplet<double, double, double> posi = new CBTriplet<double, double, double>();

      comm.Name = autoComp.Name;
      if (comm as RackRow != null)
      {
        setRowTypesComponent(comm, autoComp, context, autoroom);
      }
      else if (comm as TileRow != null)
      {
        setRowTypesComponent(comm, autoComp, context, autoroom);
      }
      else
      {
        // Out arguments bind by position, so posi receives the size and sizes receives the centre.
        // setGeometryProperties takes position before size, so the two swaps cancel and the object
        // gets the right values.
        computePositionandSize(autoComp, autoroom, out posi, out sizes);

        setGeometryProperties(comm, autoComp, sizes, posi, true, context);
      }
      return comm;
    }

    /// <summary>
    /// Builds the property set that selects which stored defaults apply to a type. Types without a
    /// case, such as PDU, get an empty dictionary.
    /// </summary>
    private Dictionary<string, string> GetTestProperties(AutoCoolComponent component)
    {
      Dictionary<string, string> Props = new Dictionary<string, string>();    
      switch("Welvoro.CoolSim.Comms." + component.Type)
      {
        case "Welvoro.CoolSim.Comms.Crac":
          Props.Add("Ceiling Extension", "False");
          // DownFlow expects a raised floor, UpFlow expects a ceiling return, and any other flow
          // is treated as front flow with neither.
          if ((component as AutoCoolCRAC).CracFlow == FlowType.DownFlow)
          {
            Props.Add("ExpectCeilingReturn", "False");
            Props.Add("ExpectRaisedFloor", "True");
            Props.Add("Flow", "Downflow");
          }
          else if ((component as AutoCoolCRAC).CracFlow == FlowType.UpFlow)
          {
            Props.Add("ExpectCeilingReturn", "True");
            Props.Add("ExpectRaisedFloor", "False");
            Props.Add("Flow", "Upflow");
          }
          else
          {
            Props.Add("ExpectRaisedFloor", "False");
            Props.Add("ExpectCeilingReturn", "False");
            Props.Add("Flow", "Frontflow");
          }
          break;
        case "Welvoro.CoolSim.Comms.RackRow":
          Props.Add("FlowType", "FrontRear");
          break;
        case "Welvoro.CoolSim.Comms.RectangularBlock":
          Props.Add("BlockType", "General");
          break;
        case "Welvoro.CoolSim.Comms.TileRow":
          Props.Add("Row Direction.X", "1.0");
          Props.Add("Row Direction.Y", "0.0");
          Props.Add("Row Direction.Z", "0.0");
          Props.Add("Tile Count", "1");
          Props.Add("Individual Tile Specification", "False");
          Props.Add("Enable Auto Alignment", "True");
          Props.Add("Transform.Translation.Y", "0");
          Props.Add("Tiles.DefaultTileCount", "1");
          Props.Add("Tiles.0.Make", "Generic");
          Props.Add("Tiles.0.Percent Open Area", "25");
          break;    
      } 
      return Props;
    }

    private IGeometryComm createAndSetDefaultValueCoolSimComponent(AutoCoolComponent component, ICommContext context)
    {
      string type = "Welvoro.CoolSim.Comms." + component.Type;
      IGeometryComm geom = (IGeometryComm)CommFactory.GetComm(type);
      // The defaults applier is looked up in the application's "StateAppliers" container under
      // "Defaults".
      DefaultsStateApplier defApp = (DefaultsStateApplier)((IStateApplierSpecSystem)((IContainerComm)context.CurrentApplication)["StateAppliers"])["Defaults"];

      if (geom == null)
        return null;

      Dictionary<string, string> Properties = GetTestProperties(component);
      // The type name and property set are combined into the id of the defaults set to apply.
      // Changing a property in GetTestProperties changes which defaults are chosen.
      string hashStr = DefaultsStateApplier.GetIdForTypeProps(type, Properties);
      defApp.ApplyDefaults(geom, hashStr);

      if (component as AutoCoolRackRow != null)
      {
        RackRow rackRow = geom as RackRow;
        AutoCoolRackRow autoRackRow = component as AutoCoolRackRow;
        // Racks are only added, up to RackCount. A row whose defaults already hold more racks
        // keeps them all.
        if(rackRow.Racks.Count !=  autoRackRow.RackCount)
        {
          if(rackRow.Racks.Count < autoRackRow.RackCount)
          {
            int diff = autoRackRow.RackCount - rackRow.Racks.Count;
            for(int i = 0; i < diff; i++)
            {
              rackRow.AddRack(context);
            }
          }
        }
      }

      // Child containers are initialized after any racks are added, so the new racks are included.
      foreach (IGeometryContainer container in geom.GetCommChildren<IGeometryContainer>())
        container.InitializeContainer(context);
     
      return geom;
    }

    private void setComponentGeometry(AutoCoolComponent component, AutoCoolRoom autoroom, ICommContext context)
    {
      CBTriplet<double, double, double> posi = new CBTriplet<double, double, double>();
      CBTriplet<double, double, double> size = new CBTriplet<double, double, double>();
      computePositionandSize(component, autoroom, out size, out posi);
    }

    /// <summary>
    /// Size is written before DoPlacementReadjustment, which places the object at the given
    /// position using the user's "Object Insert Position" preference.
    /// </summary>
    private void setGeometryProperties(IGeometryComm geom, AutoCoolComponent component,
    CBTriplet<double, double, double> position, CBTriplet<double, double, double> size, 
    bool autoFix, ICommContext context)
    {
      ObjectInsertPlacementAdjustment objectInsertPosition =
        Enum<ObjectInsertPlacementAdjustment>.Parse(((IPreferencesComm)((IContainerComm)context.CurrentMainApplication)["Preferences"]).GetPreferenceAsString("General", "Object Insert Position", context), false, true);

      geom.Size.X.Value = size.First;
      geom.Size.Y.Value = size.Second;
      geom.Size.Z.Value = size.Third;
      CBTriple<double> relative = new CBTriple<double>(position.First, geom.Size.Y.Value * 0.5, position.Third);
      geom.DoPlacementReadjustment(objectInsertPosition, position, true, context);
    }

    private void computePositionandSize(AutoCoolComponent compoent, AutoCoolRoom autoRoom,
      out CBTriplet<double, double, double> size, out CBTriplet<double, double, double> posi)
    {
      // Despite the parameter order, the first out argument receives the size and the second
      // receives the centre.
      size.First = compoent.BoundsMax.X - compoent.BoundsMin.X;
      size.Second = compoent.BoundsMax.Y - compoent.BoundsMin.Y;
      size.Third = compoent.BoundsMax.Z - compoent.BoundsMin.Z;

      // X is the component's centre measured from the room's minimum X.
      posi.First = compoent.BoundsMin.X - autoRoom.BoundsMin.X + (size.First * 0.5);
      // Y is half the height, so the bottom sits at zero whatever BoundsMin.Y holds.
      posi.Second = (size.Second) * 0.5;

      double roomSizeZ = autoRoom.BoundsMax.Z - autoRoom.BoundsMin.Z;
      double centerZ = compoent.BoundsMin.Z - autoRoom.BoundsMin.Z + (size.Third * 0.5);
      // Both branches work out to roomSizeZ minus centerZ, which mirrors Z about the room's
      // middle. For example, a room spanning 0 to 10 with a component spanning 1 to 3 gives a
      // centre of 2, mirrored to 8.
      if (centerZ > (roomSizeZ) * 0.5)
        centerZ = roomSizeZ * 0.5 - (centerZ - (roomSizeZ * 0.5));
      else
        centerZ = (roomSizeZ * 0.5 + (roomSizeZ * 0.5 - centerZ));
      posi.Third = centerZ;
    }

    /// <summary>
    /// Places a rack row from its racks or a tile row from its own bounds. It returns early when
    /// the AutoCool entry is not the matching row type.
    /// </summary>
    private void setRowTypesComponent(IGeometryComm comm, AutoCoolComponent comp, ICommContext context, AutoCoolRoom autoroom)
    {
      ObjectInsertPlacementAdjustment objectInsertPosition =
        Enum<ObjectInsertPlacementAdjustment>.Parse(((IPreferencesComm)((IContainerComm)context.CurrentMainApplication)["Preferences"]).GetPreferenceAsString("General", "Object Insert Position", context), false, true);
      
      if (comm as RackRow != null)
      {
        RackRow tempRackRow = comm as RackRow;
        AutoCoolRackRow autoTempRackRow = comp as AutoCoolRackRow;
        if (autoTempRackRow == null)
          return;
        int rackIndex = 0;
        var minRackPos = new TripletComm();
        var maxRackPos = new TripletComm();

        // The entry's Racks list is indexed once for every rack in the document row, so it needs
        // at least that many entries.
        foreach (Rack rack in tempRackRow.Racks)
        {
          CBTriplet<double, double, double> rackPos;
          CBTriplet<double, double, double> rackSize;
          // Here rackPos receives the size and rackSize the centre. The bounding box therefore
          // collects rack centres, and setGeometryProperties gets the centre as position.
          computePositionandSize(autoTempRackRow.Racks[rackIndex], autoroom, out rackPos, out rackSize);
          getRackrowBioudingBox(minRackPos, maxRackPos, rackSize);
          setGeometryProperties(rack, autoTempRackRow.Racks[rackIndex], rackSize, rackPos, true, context);
          rackIndex++;
        }

        // The row's size is the span of the rack centres, not of the rack extents. For example,
        // centres at X 1, 3 and 5 give a width of 4 and a row centre of 3.
        tempRackRow.Size.X.Value = (maxRackPos.X.Value) - (minRackPos.X.Value);
        tempRackRow.Size.Y.Value = (maxRackPos.Y.Value) - (minRackPos.Y.Value);
        tempRackRow.Size.Z.Value = (maxRackPos.Z.Value) - (minRackPos.Z.Value);

        tempRackRow.Transform.Translation.X.Value = minRackPos.X.Value + tempRackRow.Size.X.Value * 0.5;
        tempRackRow.Transform.Translation.Y.Value = minRackPos.Y.Value + tempRackRow.Size.Y.Value * 0.5;
        tempRackRow.Transform.Translation.Z.Value = minRackPos.Z.Value + tempRackRow.Size.Z.Value * 0.5;
        tempRackRow.DefaultRackCount.Value = autoTempRackRow.RackCount;
        // Flow and row directions are set after the row is sized, and RefreshChildLocations runs
        // last.
        setFlowDirection(autoTempRackRow, tempRackRow);
        tempRackRow.RefreshChildLocations(context);
      }
      else if (comm as TileRow != null)
      {
        CBTriplet<double, double, double> tileRowPos;
        CBTriplet<double, double, double> tileRowSize;
        // The out arguments are given in declared order here, so tileRowSize really holds the
        // size.
        computePositionandSize(comp, autoroom, out tileRowSize, out tileRowPos);
        TileRow tempTileRow = comm as TileRow;
        AutoCoolTileRow autoTempTileRow = comp as AutoCoolTileRow;
        if (autoTempTileRow == null)
          return;

        // When the count differs, the tile container is replaced and exactly TileCount tiles are
        // added to the new one.
        if (tempTileRow.Tiles.Count != autoTempTileRow.TileCount)
        {
          tempTileRow.Tiles = new TileContainer();

          for (int tileIndex = 0; tileIndex < autoTempTileRow.TileCount; tileIndex++)
          {
            tempTileRow.AddTile(context);
          }
        }

        // Every tile gets the size of the whole row's bounds.
        foreach (Tile tile in tempTileRow.Tiles)
        {
          tile.Size.X.Value = tileRowSize.First;
          tile.Size.Y.Value = tileRowSize.Second;
          tile.Size.Z.Value = tileRowSize.Third;
        }
        CBTriple<double> relative = new CBTriple<double>(tileRowPos.First, tempTileRow.Size.Y.Value * 0.5, tileRowPos.Third);
        tempTileRow.DoPlacementReadjustment(objectInsertPosition, tileRowPos, true, context);
      }
    }

    /// <summary>
    /// Widens the min and max corners to include one point. A corner component that is still 0
    /// counts as unset and takes the point's value, so a real coordinate of 0 is replaced by the
    /// next point's value.
    /// </summary>
    private void getRackrowBioudingBox(TripletComm minPos, TripletComm maxPos, 
      CBTriplet<double, double, double> posR)
    {
      if ((minPos.X.Value == 0) || (minPos.X.Value > posR.First))
        minPos.X.Value = posR.First;
      if ((minPos.Y.Value == 0) || (minPos.Y.Value > posR.Second))
        minPos.Y.Value = posR.Second;
      if ((minPos.Z.Value == 0) || (minPos.Z.Value > posR.Third))
        minPos.Z.Value = posR.Third;
      if ((maxPos.X.Value == 0) || (maxPos.X.Value < posR.First))
        maxPos.X.Value = posR.First;
      if ((maxPos.Y.Value == 0) || (maxPos.Y.Value < posR.Second))
        maxPos.Y.Value = posR.Second;
      if ((maxPos.Z.Value == 0) || (maxPos.Z.Value < posR.Third))
        maxPos.Z.Value = posR.Third;
    }
  }
}

/*
 * Turns the current graphics selection into copy units and sends a dialog their bounding boxes,
 * the other standing objects, the room extent and the length unit. On the "MakeCopies" command it
 * duplicates those units a given number of times, shifting each pass by a multiple of a step
 * vector. Load must run first: it fills m_ids, and both selectedObjects and pasteObjects resolve
 * objects from that list, so copies follow the selection seen at load time. unitOf lifts parts
 * that cannot be selected alone to their root duct or parent. pasteObjects duplicates and adds
 * objects, places them through the placement adjustment and rebuilds any geometry groups around
 * the copies.
 */
using System.Windows.Forms;

using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim.Comms;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.Graphics.Interfaces;
using System;
using System.Linq;

using System.Collections.Generic;

namespace Welvoro.CoolSim.Forms.Models
{
  /// <summary>
  /// Model behind the clone dialog; it talks to the view only through FireModelPropertyChanged
  /// events carrying content dictionaries.
  /// </summary>
  public class CloneObjectsModel : ModelBase
  {
    /// <summary>
    /// Static flag set to true once any copied object outside a group is repaired in pasteObjects;
    /// this class never resets it.
    /// </summary>
    public static bool isCopied = false;
    /// <summary>
    /// Comma-separated type names; standingObjects joins this with FloorObjects and splits on ','
    /// to look up each type.
    /// </summary>
    private const String RoomObjects = "Crac,InlineCrac,RackRow,PDU,Baffle,RectangularBlock,CylindricalBlock,RegularPolygonBlock,IrregularPolygonBlock,SupplementalCooler";
    private const String FloorObjects = "TileRow,Cutout";
    /// <summary>
    /// Filled by Load: a group GUID when a selected item belongs to a geometry group, otherwise the
    /// item's own GUID, with no duplicates.
    /// </summary>
    private readonly List<String> m_ids = new List<string>();

    public CloneObjectsModel(ICommContext context) : base(context)
    {
    }

    /// <summary>
    /// Handles only "MakeCopies"; any other command, or a missing or mistyped Count or Step,
    /// returns without doing anything.
    /// </summary>
    public override void HandleCommandEvent(IView sender, Welvoro.Comm.Commands.CommandEventArgs args)
    {
      if (args.CommandName == "MakeCopies")
      {
        object obj;

        // Count must arrive boxed as an Int32; a long or a string value fails the type test and
        // the command is ignored.
        if (args.Data.TryGetValue("Count", out obj) && (obj is Int32))
        {
          Int32 num = (Int32)obj;
          Object val;

          if (args.Data.TryGetValue("Step", out val))
          {
            // Step is read as a Double[] whose first three entries are the X, Y and Z shift per
            // copy.
            Double[] values = val as Double[];
            if (values != null)
            {
              // The finally block makes sure the end event fires even if pasteObjects throws, but
              // then "CopiesMade" is not raised.
              FireStartLongOperationEvent(args.Context);
              try
              {
                pasteObjects(num, values[0], values[1], values[2]);
              }
              finally
              {
                FireEndLongOperationEvent(args.Context);
              }
              Dictionary<String, Object> content = new Dictionary<string, object>();
              content.Add("Result", true);
              FireModelPropertyChanged(this, CreateCommandEventArgs("CopiesMade", content));
            }
          }
        }
      }
    }

    /// <summary>
    /// Must run before "MakeCopies", because it captures the ids that pasteObjects later copies.
    /// </summary>
    public override void Load()
    {
      // Clearing first keeps ids from an earlier Load out of the new list.
      m_ids.Clear();
      m_ids.AddRange(selectedIds());

      Boolean whole;
      List<IGeometryComm> units = copyUnits(out whole);
      // With no units the user is warned and no dialog update is sent.
      if (units.Count == 0)
      {
        DaylightMessageBox.Show("Nothing is selected.\nSelect at least one object to clone.", "Clone Objects", MessageBoxButtons.OK, MessageBoxIcon.Warning);
        return;
      }
      HashSet<IGeometryComm> selectedUnits = new HashSet<IGeometryComm>(units);
      HashSet<IGeometryComm> parents = new HashSet<IGeometryComm>();
      List<ClonePlan.Box> selection = new List<ClonePlan.Box>();
      foreach (IGeometryComm u in units)
      {
        // Every ancestor of a selected unit is recorded, so a container that holds the selection
        // is not listed among the others.
        for (IGeometryComm p = u.GetGeometryParent(Context); p != null; p = p.GetGeometryParent(Context))
          parents.Add(p);

        Double[] min, max;
        // A unit whose box cannot be computed is left out of Selection but is still counted in the
        // Title.
        if (unitBox(u, out min, out max))
          selection.Add(new ClonePlan.Box(u.Name, min, max, layer(u)));
      }

      List<ClonePlan.Box> others = new List<ClonePlan.Box>();
      foreach (IGeometryComm g in standingObjects())
      {
        // Skips ancestors of the selection, the selected units themselves and anything inside
        // them, because within also tests the item itself.
        if (parents.Contains(g) || within(g, selectedUnits))
          continue;

        Double[] min, max;
        if (box(g, out min, out max))
          others.Add(new ClonePlan.Box(g.Name, min, max, layer(g)));
      }

      Dictionary<String, Object> content = new Dictionary<string, object>();
      // One unit is titled by its name; three units give "3 objects".
      content["Title"] = units.Count == 1 ? units[0].Name : units.Count.ToString() + " objects";
      // True when a selected part was lifted to a larger unit that also has children that were not
      // selected.
      content["Whole"] = whole;
      content["Selection"] = selection;
      content["Others"] = others;

      Room Room = CoolSimDocument.GetRoom();
      if (Room != null)
      {
        // The corners are not assumed to be ordered, so min and max are taken per axis.
        CBTuple<DoubleTriple> bounds = Room.GetAllBounds(Context);
        content["RoomMin"] = new Double[] { Math.Min(bounds.First.X, bounds.Second.X), Math.Min(bounds.First.Y, bounds.Second.Y), Math.Min(bounds.First.Z, bounds.Second.Z) };
        content["RoomMax"] = new Double[] { Math.Max(bounds.First.X, bounds.Second.X), Math.Max(bounds.First.Y, bounds.Second.Y), Math.Max(bounds.First.Z, bounds.Second.Z) };
      }

      String unit = CoolSimApplication.GetPreferredUnitsForQuantity("Length", Context);
      String baseUnit = UnitsManager.Instance.GetQuantityBaseUnits("Length");
      content["Unit"] = unit;
      // 1.0 when the preferred unit is the base unit, so no conversion call is made; otherwise the
      // result of converting 1.0 between the two units.
      content["Factor"] = unit == baseUnit ? 1.0 : UnitsManager.Instance.ConvertDouble(1.0, "Length", unit, baseUnit);

      FireModelPropertyChanged(this, CreateCommandEventArgs("UpdateAndShowDialog", content));
    }

    /// <summary>
    /// Collects active geometry of the listed types, searched recursively, and keeps only the
    /// outermost objects. If an object's parent chain reaches another collected object, only the
    /// outer one is returned.
    /// </summary>
    List<IGeometryComm> standingObjects()
    {
      HashSet<IGeometryComm> standing = new HashSet<IGeometryComm>();

      foreach (String typeName in (RoomObjects + "," + FloorObjects).Split(','))
        foreach (ICommBase cb in CoolSimDocument.GetCommChildrenByType(typeName, true))
        {
          IGeometryComm geom = cb as IGeometryComm;
          if ((geom != null) && geom.IsGeometryActive)
            standing.Add(geom);
        }

      List<IGeometryComm> units = new List<IGeometryComm>();

      foreach (IGeometryComm o in standing)
      {
        Boolean within = false;

        // The loop stops at the first ancestor found in the set.
        for (IGeometryComm p = o.GetGeometryParent(Context); (p != null) && !within; p = p.GetGeometryParent(Context))
          within = standing.Contains(p);

        if (!within)
          units.Add(o);
      }

      return units;
    }

    /// <summary>
    /// Reads the "Graphics" selection and reports each selected item by the GUID of its containing
    /// group if it has one, otherwise by its own GUID.
    /// </summary>
    private List<String> selectedIds()
    {
      IRootDocumentComm doc = Context.CurrentRootDocument;
      List<String> selections = new List<string>();
      Dictionary<String, List<IDocumentComm>> sels = doc.GetSelections("Graphics", Context);

      // Expects the root document to have at least one GeometryGroupContainer child and uses the
      // first.
      GeometryGroupContainer gcont = (GeometryGroupContainer)doc.GetCommChildrenByType("GeometryGroupContainer", false)[0];

      foreach (String ctx in sels.Keys)
      {
        foreach (IDocumentComm idc in sels[ctx])
        {
          GeometryGroup containingGroup = null;
          // The first group that contains the item wins.
          foreach (GeometryGroup g in gcont)
            if (g.ContainsItem(idc.GUID))
            {
              containingGroup = g;
              break;
            }

          if (containingGroup != null)
          {
            String id = containingGroup.GUID;
            // A list is used to keep selection order; the Contains check stops several members of
            // one group from adding the group id more than once.
            if (!selections.Contains(id))
              selections.Add(id);
          }
          else
          {
            String id = idc.GUID;
            if (!selections.Contains(id))
              selections.Add(id);
          }
        }
      }

      return selections;
    }

    /// <summary>
    /// Maps each selected object to its unit, keeping first-seen order without duplicates. whole
    /// reports whether any lifted unit has a child outside the selection.
    /// </summary>
    List<IGeometryComm> copyUnits(out Boolean whole)
    {
      List<IGeometryComm> selected = selectedObjects();
      HashSet<IGeometryComm> hash = new HashSet<IGeometryComm>(selected);

      HashSet<IGeometryComm> subunits = new HashSet<IGeometryComm>();
      List<IGeometryComm> units = new List<IGeometryComm>();
      foreach (IGeometryComm o in selected)
      {
        // unitOf can return null for an object that has no parent and cannot be selected alone;
        // such objects are dropped.
        IGeometryComm unit = unitOf(o);
        if (unit != null)
        {
          // A unit that differs from the selected object was reached by lifting, so its children
          // are checked for whole below.
          if (unit != o)
            subunits.Add(unit);
          if (!units.Contains(unit))
            units.Add(unit);
        }   
      }

      whole = false;
      // Example: a unit with children A and B where only A was selected sets whole to true.
      foreach (IGeometryComm o in subunits)
        foreach (IGeometryComm c in o.GetAllGeometryChildren(Context))
          whole |= !hash.Contains(c);

      return units;
    }

    /// <summary>
    /// Expands m_ids into geometry objects. An empty group resolves through its own DataPath, and a
    /// non-empty group resolves each item's DataPath; unresolved paths are skipped.
    /// </summary>
    List<IGeometryComm> selectedObjects()
    {
      List<IGeometryComm> objects = new List<IGeometryComm>();
      foreach (String id in m_ids)
      {
        foreach (ICommBase comm in PathComm.FindObjects(id, Context))
          if (comm is GeometryGroup)
          {
            GeometryGroup group = (GeometryGroup)comm;
            List<IGeometryGroup> groupItems = group.GetAllItems();
            if (groupItems.Count == 0)
            {
              IGeometryComm obj = CoolSimDocument.FindObject<ICommBase>(group.DataPath.Value,Context) as IGeometryComm;
              if (obj != null)
                objects.Add(obj);
            }
            else
            {
              foreach (GeometryGroup item in groupItems)
              {
                IGeometryComm obj = CoolSimDocument.FindObject<ICommBase>(item.DataPath.Value,Context) as IGeometryComm;
                if (obj != null)
                  objects.Add(obj);
              }
            }
          }
          else if (comm is IGeometryComm)
            objects.Add((IGeometryComm)comm);
      }

      return objects;
    }

    /// <summary>
    /// Tried in order: an individually selectable item is its own unit; a duct maps to its root
    /// duct; a diffuser under a duct maps to that duct's root; anything else maps to its geometry
    /// parent, which may be null.
    /// </summary>
    IGeometryComm unitOf(IGeometryComm item)
    {
      if (item.CanBeSelectedIndividually)
        return item;

      NewDuct duct = item as NewDuct;
      if (duct != null)
        return duct.GetRootDuct(duct, Context);

      Diffuser diffuser = item as Diffuser;
      if (diffuser != null)
      {
        NewDuct parentduct = diffuser.GetGeometryParent(Context) as NewDuct;
        if (parentduct != null)
          return parentduct.GetRootDuct(parentduct, Context);
      }

      return item.GetGeometryParent(Context);
    }

    /// <summary>
    /// The walk begins at the item itself, so an item that is itself in units returns true.
    /// </summary>
    Boolean within(IGeometryComm item, HashSet<IGeometryComm> units)
    {
      for (IGeometryComm p = item; p != null; p = p.GetGeometryParent(Context))
        if (units.Contains(p))
          return true;

      return false;
    }

    /// <summary>
    /// Returns 1 for TileRow, Tile and Cutout and 0 for everything else; the value is passed into
    /// ClonePlan.Box.
    /// </summary>
    static int layer(IGeometryComm geometry)
    {
      return (geometry is TileRow) || (geometry is Tile) || (geometry is Cutout) ? 1 : 0;
    }

    /// <summary>
    /// For a duct, box covers only the duct itself, so the box is grown over every duct and
    /// diffuser descendant. Example: root x from 0 to 1 and a diffuser from 0.8 to 1.5 give x from
    /// 0 to 1.5.
    /// </summary>
    Boolean unitBox(IGeometryComm unit, out Double[] min, out Double[] max)
    {
      if (!box(unit, out min, out max))
        return false;

      if (unit is NewDuct)
      {
        foreach (IGeometryComm item in unit.GetAllGeometryChildren(Context))
          if ((item is NewDuct) || (item is Diffuser))
          {
            Double[] imin, imax;
            // Descendants whose box fails are skipped rather than failing the whole unit.
            if (box(item, out imin, out imax))
              for (Int32 i = 0; i < 3; i++)
              {
                min[i] = Math.Min(min[i], imin[i]);
                max[i] = Math.Max(max[i], imax[i]);
              }
          }
      }

      return true;
    }

    /// <summary>
    /// Returns an axis-ordered box. It returns false when reading the bounds throws or any corner
    /// value is NaN or infinite.
    /// </summary>
    Boolean box(IGeometryComm geometry, out Double[] min, out Double[] max)
    {
      // The out parameters are assigned before the try so the early false return compiles; on that
      // path both are null.
      min = max = null;

      CBTuple<DoubleTriple> bounds;
      try
      {
        bounds = geometry is NewDuct ? ductBounds(geometry) : geometry.GetBounds(Context);
      }
      catch(Exception)
      {
        return false;
      }

      // When a non-finite value is found, min and max are already set but the method still returns
      // false.
      min = new Double[] { Math.Min(bounds.First.X, bounds.Second.X), Math.Min(bounds.First.Y, bounds.Second.Y), Math.Min(bounds.First.Z, bounds.Second.Z) };
      max = new Double[] { Math.Max(bounds.First.X, bounds.Second.X), Math.Max(bounds.First.Y, bounds.Second.Y), Math.Max(bounds.First.Z, bounds.Second.Z) };
      for (Int32 i = 0; i < 3; i++)
        if (Double.IsNaN(min[i]) || Double.IsInfinity(min[i]) || Double.IsNaN(max[i]) || Double.IsInfinity(max[i]))
          return false;

      return true;
    }

    /// <summary>
    /// Builds a box centred on the translation with half the size on each side. Example: size X 2
    /// and translation X 5 give X from 4 to 6.
    /// </summary>
    static CBTuple<DoubleTriple> ductBounds(IGeometryComm geom)
    {
      Double sizeX = geom.Size.X.Value * 0.5;
      Double sizeY = geom.Size.Y.Value * 0.5;
      Double sizeZ = geom.Size.Z.Value * 0.5;
      Double x = geom.Transform.Translation.X.Value;
      Double y = geom.Transform.Translation.Y.Value;
      Double z = geom.Transform.Translation.Z.Value;
      return new CBTuple<DoubleTriple>()
      {
        First = new DoubleTriple() { First = x - sizeX, Second = y - sizeY, Third = z - sizeZ },
        Second = new DoubleTriple() { First = x + sizeX, Second = y + sizeY, Third = z + sizeZ }
      };
    }

    /// <summary>
    /// The three doubles are the X, Y and Z shift for each copy; copy i is placed i steps from the
    /// reference point.
    /// </summary>
    private void pasteObjects(Int32 num, Double dataValueInMeter, Double dataValueInMeter2, Double dataValueInMeter3)
    {
      IRootDocumentComm curDocument = Context.CurrentRootDocument;
      curDocument.GetSelections("Graphics", Context);
      // The current selection is cleared so that only group copies selected later end up selected.
      curDocument.RemoveSelections("Graphics", Context);
      IGeometryDocument geometryDocument = (IGeometryDocument)curDocument;

      List<IGeometryComm> objs = new List<IGeometryComm>();
      List<GeometryGroup> groups = new List<GeometryGroup>();
      Dictionary<IGeometryComm, IGeometryComm> replacements = new Dictionary<IGeometryComm, IGeometryComm>();

      // Rebuilds the object list from m_ids. Group members are also registered as keys in
      // replacements, waiting for the copy made in each pass.
      foreach (String id in m_ids)
      {
        foreach (ICommBase comm in PathComm.FindObjects(id, Context))
          if (comm is GeometryGroup)
          {
            GeometryGroup group = (GeometryGroup)comm;
            groups.Add(group);
            if (group.GetAllItems().Count == 0)
            {
              ICommBase target = geometryDocument.FindObject<ICommBase>(group.DataPath.Value,Context);
              if (target is IGeometryComm)
                objs.Add((IGeometryComm)target);
            }

            foreach (GeometryGroup subobject in group.GetAllItems())
            {
              ICommBase data = geometryDocument.FindObject<ICommBase>(subobject.DataPath.Value,Context);

              if (data is IGeometryComm)
              {
                objs.Add((IGeometryComm)data);
                // The null value is a placeholder that gets this pass's copy once it is made.
                replacements.Add((IGeometryComm)data, null);
              }
            }
          }
          else if (comm is IGeometryComm)
            objs.Add((IGeometryComm)comm);
      }

      // get bounds
      CBTuple<DoubleTriple> bounds = NumericUtilities.GetCenterAndSizeFromBoundingBox(GeometryComm.GetBoundingBox(objs));

      // Removing the document selection again and deselecting in the graphics engine clears both
      // views of the selection.
      curDocument.RemoveSelections("Graphics", Context);
      geometryDocument.GraphicsEngine.DeselectAll();

      // parentChild maps an original parent to its selected children in this pass; comms maps an
      // original to its duplicate.
      Dictionary<IGeometryComm, List<IGeometryComm>> parentChild = new Dictionary<IGeometryComm, List<IGeometryComm>>();
      Dictionary<IGeometryComm, List<IGeometryComm>> childParentChild = new Dictionary<IGeometryComm, List<IGeometryComm>>();
      Dictionary<IGeometryComm, IGeometryComm> comms = new Dictionary<IGeometryComm, IGeometryComm>();
      List<IGeometryComm> addedObjs = new List<IGeometryComm>();
      // Records copies already added to the document so the comms loop below does not add them
      // twice; it is kept across passes.
      HashSet<IGeometryComm> justAdded = new HashSet<IGeometryComm>();

      // Passes start at 1 so the first copy is shifted one step. Example: Count 3 and step X 2
      // give shifts of 2, 4 and 6.
      for (Int32 i = 1; i <= num; i++)
      {
        addedObjs.Clear();
        parentChild.Clear();
        comms.Clear();
        childParentChild.Clear();

        // Scoped to one pass, so each root duct is duplicated at most once per pass.
        Dictionary<IGeometryComm, IGeometryComm> rootCopies = new Dictionary<IGeometryComm, IGeometryComm>();
        foreach (IGeometryComm geometryObj in objs)
        {
          // Three cases: individually selectable objects are duplicated directly, duct and
          // diffuser parts go through their root duct, and other parts are copied through their
          // parent.
          if (geometryObj.CanBeSelectedIndividually)
          {
            var offset = geometryObj.LocalOffset;

            // A non-duct object is duplicated under its own name and added to the document at
            // once.
            if (!(geometryObj is NewDuct))
            {
              IGeometryComm comm = (IGeometryComm)geometryObj.Duplicate(geometryObj.Name);
              addedObjs.Add(comm);
              geometryDocument.AddGeometryObject(comm, true, false, true, Context);

              justAdded.Add(comm);
              comms[geometryObj] = comm;

              if (replacements.ContainsKey(geometryObj))
                replacements[geometryObj] = comm;
            }
            else if (!rootCopies.ContainsKey(geometryObj))
            {
              IGeometryComm comm = (IGeometryComm)geometryObj.Duplicate(geometryObj.Name);
              addedObjs.Add(comm);
              geometryDocument.AddGeometryObject(comm, true, false, true, Context);

              rootCopies[geometryObj] = comm;

              if (replacements.ContainsKey(geometryObj))
                replacements[geometryObj] = comm;
            }
            else // child duct case
            {
              // The duct was already copied in this pass. The child of geometryObj whose name
              // without the root-duct prefix matches is recorded as its replacement; plain names
              // are compared when either name is missing.
              foreach (IGeometryComm child in geometryObj.GetAllGeometryChildren(Context))
              {
                String nameNoRootOfChild = null;
                String nameNoRootOfParent = null;
                if (child is NewDuct)
                  nameNoRootOfChild = (child as NewDuct).GetNameWithoutRootDuct(Context);
                else if (child is Diffuser)
                  nameNoRootOfChild = (child as Diffuser).GetNameWithoutRootDuct(Context);

                if (geometryObj is NewDuct)
                  nameNoRootOfParent = (geometryObj as NewDuct).GetNameWithoutRootDuct(Context);
                else if (geometryObj is Diffuser)
                  nameNoRootOfParent = (geometryObj as Diffuser).GetNameWithoutRootDuct(Context);

                if (nameNoRootOfParent != null && nameNoRootOfChild != null)
                {
                  if (nameNoRootOfParent == nameNoRootOfChild)
                    replacements[geometryObj] = child;
                }
                else
                {
                  if (child.Name == geometryObj.Name)
                    replacements[geometryObj] = child;
                }
              }
            }
          }
          else if (geometryObj is NewDuct || geometryObj is Diffuser)
          {
            // The part is lifted to its root duct, so the whole duct tree is duplicated once.
            IGeometryComm root = unitOf(geometryObj);

            if (!rootCopies.ContainsKey(root))
            {
              IGeometryComm comm = (IGeometryComm)root.Duplicate(root.Name);
              addedObjs.Add(comm);
              geometryDocument.AddGeometryObject(comm, true, false, true, Context);

              rootCopies[root] = comm;
              if (replacements.ContainsKey(root))
                replacements[root] = comm;
            }
            else // child duct case
            {
              // When the root duct has already been copied in this pass, the copy of this part is
              // found inside the copied root by matching its name without the root prefix. Plain
              // names are compared when either side has no such name. The lookup uses the copy of
              // the root made earlier in this pass.
              if (replacements.Count > 0)
              {
                foreach (IGeometryComm child in rootCopies[root].GetAllGeometryChildren(Context))
                {
                  String nameNoRootOfChild = null;
                  String nameNoRootOfParent = null;
                  if (child is NewDuct)
                    nameNoRootOfChild = (child as NewDuct).GetNameWithoutRootDuct(Context);
                  else if (child is Diffuser)
                    nameNoRootOfChild = (child as Diffuser).GetNameWithoutRootDuct(Context);

                  if (geometryObj is NewDuct)
                    nameNoRootOfParent = (geometryObj as NewDuct).GetNameWithoutRootDuct(Context);
                  else if (geometryObj is Diffuser)
                    nameNoRootOfParent = (geometryObj as Diffuser).GetNameWithoutRootDuct(Context);

                  if (nameNoRootOfParent != null && nameNoRootOfChild != null)
                  {
                    if (nameNoRootOfParent == nameNoRootOfChild)
                      replacements[geometryObj] = child;
                  }
                  else
                  {
                    if (child.Name == geometryObj.Name)
                      replacements[geometryObj] = child;
                  }
                }
              }
            }
          }
          else
          {
            // A part that cannot be selected alone is copied by duplicating its parent once per
            // pass. The same-named rack or tile in that copy then becomes its replacement.
            IGeometryComm par = geometryObj.GetGeometryParent(Context);
            if (par != null)
            {
              IGeometryComm comm = null;

              if (!parentChild.ContainsKey(par))
              {
                parentChild[par] = new List<IGeometryComm>();
                // The parent copy is not added to the document yet; the comms loop after the
                // object loop adds it.
                comm = (IGeometryComm)par.Duplicate(par.Name);
                addedObjs.Add(comm);

                comms[par] = comm;
              }

              parentChild[par].Add(geometryObj);

              if (comms[par] is RackRow)
              {
                RackRow sr = (RackRow)comms[par];

                foreach (Rack r in sr.Racks)
                {
                  if (r.Name == geometryObj.Name)
                  {
                    if (replacements.ContainsKey(geometryObj))
                    {
                      replacements[geometryObj] = r;
                      // The row copy is swapped out of addedObjs for the matching rack, so
                      // placement moves the rack.
                      addedObjs.Remove(sr);
                      addedObjs.Add(r);
                    }
                  }
                }
              }
              else if (comms[par] is TileRow)
              {
                TileRow sr = (TileRow)comms[par];

                foreach (Tile r in sr.Tiles)
                {
                  if (r.Name == geometryObj.Name)
                  {
                    if (replacements.ContainsKey(geometryObj))
                    {
                      replacements[geometryObj] = r;
                      addedObjs.Remove(sr);
                      addedObjs.Add(r);
                    }
                  }
                }
              }
            }
          }
        }

        // Adds copies that were not added when they were made, which here are the duplicated
        // parents.
        foreach (IGeometryComm item in comms.Values)
          if (!justAdded.Contains(item))
            geometryDocument.AddGeometryObject(item, true, false, true, Context);

        // Copied coolers get inlet and outlet names built from their own name. One make value
        // names a single inlet and outlet; every other make names two of each, at indexes 0 and 1.
        foreach (IGeometryComm item in comms.Values)
          if (item is SupplementalCooler)
          {
            SupplementalCooler cooler = (SupplementalCooler)item;
            if (cooler.Make.Value == "Liebert-XDV")
            {
              cooler.Inlets.Children[0].Name = "inlet_" + cooler.Name;
              cooler.Outlets.Children[0].Name = "outlet_" + cooler.Name;
            }
            else
            {
              cooler.Inlets.Children[0].Name = "inlet_1_" + cooler.Name;
              cooler.Outlets.Children[0].Name = "outlet_" + cooler.Name;
              cooler.Inlets.Children[1].Name = "inlet_2_" + cooler.Name;
              cooler.Outlets.Children[1].Name = "outlet_1_" + cooler.Name;
            }
          }
        // Replacement copies are also placed, unless they are already in addedObjs.
        if (replacements.Count > 0)
          foreach (IGeometryComm item in replacements.Values)
            if (!addedObjs.Contains(item))
              addedObjs.Add(item);

        IPreferencesComm pref = (IPreferencesComm)Context.CurrentMainApplication["Preferences"];

        // The placement preference string is parsed into the enum on each pass; Enum.Parse throws
        // when the string is not a member name.
        ObjectInsertPlacementAdjustment resultspace = (ObjectInsertPlacementAdjustment)Enum.Parse(typeof(ObjectInsertPlacementAdjustment), pref.GetPreferenceAsString("General", "Object Insert Position", Context));
        // The target is the first element of the bounds tuple shifted by i steps. Example: First.X
        // 10, step 2 and i 3 give x 16.
        double x = bounds.First.X + dataValueInMeter * i;

        double y = bounds.First.Y + dataValueInMeter2 * i;

        double z = bounds.First.Z + dataValueInMeter3 * i;

        GeometryComm.DoPlacementAdjustmentManual(resultspace,
              new CBTriplet<double, double, double>(x, y, z),
              new CBTriplet<double, double, double>(bounds.First.First, bounds.First.Second, bounds.First.Third),
              new CBTriplet<double, double, double>(bounds.Second.First, bounds.Second.Second, bounds.Second.Third),
              addedObjs, false, Context);

        // When groups are copied, each group is cloned, pointed at this pass's copies, selected
        // and added. Every added object outside the groups is repaired and refreshed in place.
        List<IGeometryComm> grouped = new List<IGeometryComm>();
        // Each group is cloned. Items that still point at an original are rewritten to that pass's
        // copy, selected, and the clone is repaired and added.
        if (groups.Count > 0)
        {
          List<GeometryGroup> newGroups = new List<GeometryGroup>();

          foreach (GeometryGroup gr in groups)
          {
            // The clone's items still hold the originals' GUIDs, which is why they are looked up
            // by id.GUID.
            GeometryGroup cloneGr = gr.Duplicate();
            newGroups.Add(cloneGr);
            List<IGeometryComm> removeIds = new List<IGeometryComm>();
            foreach (IGeometryComm id in replacements.Keys)
            {
              GeometryGroup item = cloneGr.GetItem(id.GUID);
              if (item != null)
              {
                item.Name = replacements[id].GUID;
                item.DataPath.Value = replacements[id].GUID;
                grouped.Add(replacements[id]);
                removeIds.Add(id);
                curDocument.AddSelection(replacements[id], "Graphics", false, Context);
              }
            }
            // Entries claimed by a group are reset to null, so the next pass fills them with new
            // copies.
            foreach (IGeometryComm id in removeIds)
              replacements[id] = null;
            removeIds.Clear();

            cloneGr.UpdateGeometryProperties(Context);

            // The clone is marked as cloned before Repair runs on it.
            cloneGr.isCloned = true;

            cloneGr.Repair(Context);

            geometryDocument.AddGeometryObject(cloneGr, true, false, Context);
          }
        }
        // Copies taken into a group are skipped here; every other added object is repaired and
        // refreshed.
        foreach (IGeometryComm o in addedObjs)
        {
          if (grouped.Contains(o))
            continue;
          isCopied = true;
          o.Repair(Context);
          o.RefreshObject(Context);
        }
      }
    }
  }
}

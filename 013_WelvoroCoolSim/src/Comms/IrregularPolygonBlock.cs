/*
 * Imports a legacy irregular polygon block into an extruded polygon geometry block and keeps its
 * derived data in step. RefreshFromLegacy reads existence, visibility, name, color, height and
 * vertex containers from Legacy, builds Vertices from the X and Z coordinates, then runs
 * updateNormalizedVertices, updateAbsoluteVertices and updateSize before the base refresh.
 * updateSize turns the vertex bounding box and ExtrusionLength into Size divided by
 * Transform.Scale. SetTranslation, repair and UpdateVertices run the vertex or size updates again
 * after edits. Non-archival blocks that are inactive or unnamed are detached, and the refresh
 * returns early.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;

namespace Welvoro.CoolSim.Comms  //-------------START NAMESPACE -------------
{

  public class IrregularPolygonBlock : CoolSimPolygonBlock
  {
    #region Constructor
    /// <summary>
    /// Sets the icon and starts the block as a column; RefreshFromLegacy later replaces BlockType
    /// with one derived from the legacy Block Location.
    /// </summary>
    public IrregularPolygonBlock()
    {
      SmallIconResource = "Polygon_Button_48x48.png";
      //set block type to column
      BlockType = BlockTypes.Column;
    }
    #endregion

    #region Methods
    [Welvoro.Comm.Base.LaunchableMethod("Geometry")]
    public override void RefreshFromLegacy(Welvoro.Comm.Context.ICommContext context)
    {
      // Archival items skip the existence, visibility and name checks and go straight to reading
      // geometry.
      if (!IsArchivalItem)
      {
        // for non archival application make sure the block is still active before refer from legacy
        IsGeometryActive = ((BoolComm)((IContainerComm)Legacy)["Block Existence Flag"]).Value;
        IsGeometryVisible = ((BoolComm)((IContainerComm)Legacy)["Block Visibility Flag"]).Value;
        string value = ((StringComm)((IContainerComm)Legacy)["Block Name"]).Value;
        // An empty legacy name is handled like a missing block, so the block is detached rather
        // than renamed.
        if (!IsGeometryActive || String.IsNullOrEmpty(value))
        {
          // Detaches from the container first, then from the geometry parent if there is one, and
          // clears GeometryParent so no stale link remains.
          RemoveFromParent();
          if (!String.IsNullOrEmpty(GeometryParent))
          {
            GetGeometryParent(context).RemoveChildGeometry(GUID);
            GeometryParent = "";
          }
          // The detached block is handed to the recycle library only when the application runs in
          // debug mode.
          if (context.CurrentMainApplication.IsRunningInDebugMode(context))
          {
            context.CurrentMainApplication.GetRecycleLibrary().RecycleObject(this, context);
          }
          return;
        }
        else
        {
          if (String.IsNullOrEmpty(value))
          {
            Name = Parent.GetNextAvailableName(getCommonName());
          }
          else if (Parent.Contains(value))
          {
            // A name already used in the parent gets a unique variant from GetNextAvailableName,
            // so duplicate legacy names don't collide.
            Name = Parent.GetNextAvailableName(value);
          }
          else
          {
            Name = value;
          }
        }
      }

      // Must be set before the vertex and size updates below, because they branch on
      // ExtrusionAxis.
      ExtrusionAxis = AxisDirection.Y;



      // Each channel is copied value by value from the legacy Block Color into the block's
      // existing Color.
      Color.R.Value = ((ColorComm)((IContainerComm)Legacy)["Block Color"]).R.Value;
      Color.G.Value = ((ColorComm)((IContainerComm)Legacy)["Block Color"]).G.Value;
      Color.B.Value = ((ColorComm)((IContainerComm)Legacy)["Block Color"]).B.Value;
      Color.A.Value = ((ColorComm)((IContainerComm)Legacy)["Block Color"]).A.Value;

      IContainerComm legacyPolyContainer = (IContainerComm)((IContainerComm)Legacy)["Polygon Block Module"];


      // cooling block model defines the extrusion axis as "Y"
      IContainerComm legacyPolyHeader = legacyPolyContainer["irreg"] as IContainerComm;
      // The legacy height becomes the extrusion length, and the vertex count decides how many
      // vertex containers the loop reads.
      ExtrusionLength.Value = ((DoubleComm)legacyPolyHeader["Irreg Polygon Height"]).Value;
      NumberOfVertices.Value = ((IntegerComm)legacyPolyHeader["Irreg Polygon Number of Vertices"]).Value;

      double baseHeight = 0.0;
      for (int i = 0; i < NumberOfVertices.Value; i++)
      {
        // The first container has no suffix and later ones add a space and index, e.g. i = 2 reads
        // "Irreg Polygon Vertices 2" and stores it as "Vertex 3".
        string childName = "Irreg Polygon Vertices";
        if (i != 0)
        {
          childName = childName + " ";
          childName = childName + i.ToString();
        }
        IContainerComm childContainer = (IContainerComm)legacyPolyContainer[childName];

        //swap x and z
        Vertices.Add("Vertex " + (i + 1).ToString(), new PairComm(((DoubleComm)childContainer["Irreg Polygon Vertex X Value"]).Value, //
                                                                  ((DoubleComm)childContainer["Irreg Polygon Vertex Z Value"]).Value));

        // Only the first vertex's Y is taken as the base height; the Y values of the other
        // vertices are not read.
        if (i == 0)
        {
          baseHeight = ((DoubleComm)childContainer["Irreg Polygon Vertex Y Value"]).Value;
        }
      }

      // Translation Y is placed at mid-height, e.g. base 1.0 and height 2.0 give 1.0 + 0.5 × 2.0 =
      // 2.0.
      Transform.Translation.Y.Value = baseHeight + 0.5 * ExtrusionLength.Value;
      
      BlockLocation.Value = ((IntegerComm)((IContainerComm)Legacy)["Block Location"]).Value;
      // BlockType is derived from the legacy location, replacing the Column type set in the
      // constructor.
      BlockType = BlockUtilities.ConvertBlockType(this, BlockLocation.Value);

      // Order matters: normalized vertices come from Vertices, then absolute vertices, then Size,
      // and all of this runs before the base refresh.
      updateNormalizedVertices(context);
      updateAbsoluteVertices(context);
      updateSize(context);


      base.RefreshFromLegacy(context);
    }

    /// <summary>
    /// Rebuilds Vertices from NormalizedVertices by mapping (x, y) to (y, -x) and renaming them
    /// from "Vertex 1", e.g. (2, 3) becomes (3, -2); preferred units follow the swapped components.
    /// </summary>
    protected override void updateVerticesFromNormalized(ICommContext context)
    {
      Vertices.ClearAll();
      for (int i = 0; i < NormalizedVertices.Count; i++)
      {
        PairComm newVertex = new PairComm();
        PairComm oldVertex = (PairComm)NormalizedVertices[i];
        newVertex.Name = "Vertex " + (i + 1).ToString();
        newVertex.X.Value = oldVertex.Y.Value;
        newVertex.Y.Value = -oldVertex.X.Value;
        newVertex.X.PreferredUnits = oldVertex.Y.PreferredUnits;
        newVertex.Y.PreferredUnits = oldVertex.X.PreferredUnits;
        Vertices.Add(newVertex);
      }
    }
    /// <summary>
    /// Rebuilds NormalizedVertices from Vertices; for the X and Y axes (x, y) becomes (-y, x), for
    /// Z it becomes (-x, y), e.g. (3, -2) on axis Y gives (2, 3), undoing
    /// updateVerticesFromNormalized. Only X, Y and Z add vertices.
    /// </summary>
    protected override void updateNormalizedVertices(ICommContext context)
    {
      NormalizedVertices.ClearAll();
      int count = 1;
      foreach (PairComm temp in Vertices)
      {
        if (ExtrusionAxis == AxisDirection.X)
        {
          PairComm newNormalizedVertex = new PairComm(-temp.Y.Value, temp.X.Value);
          newNormalizedVertex.Name = "Vertex " + count++.ToString();
          newNormalizedVertex.X.PreferredUnits = temp.X.PreferredUnits;
          newNormalizedVertex.Y.PreferredUnits = temp.Y.PreferredUnits;
          NormalizedVertices.Add(newNormalizedVertex);
        }
        if (ExtrusionAxis == AxisDirection.Z)
        {
          PairComm newNormalizedVertex = new PairComm(-temp.X.Value, temp.Y.Value);
          newNormalizedVertex.Name = "Vertex " + count++.ToString();
          newNormalizedVertex.X.PreferredUnits = temp.X.PreferredUnits;
          newNormalizedVertex.Y.PreferredUnits = temp.Y.PreferredUnits;
          NormalizedVertices.Add(newNormalizedVertex);
        }
        if (ExtrusionAxis == AxisDirection.Y)
        {
          PairComm newNormalizedVertex = new PairComm(-temp.Y.Value, temp.X.Value);
          newNormalizedVertex.Name = "Vertex " + count++.ToString();
          // Unlike the X and Z branches, the Y branch swaps the preferred units together with the
          // values.
          newNormalizedVertex.X.PreferredUnits = temp.Y.PreferredUnits;
          newNormalizedVertex.Y.PreferredUnits = temp.X.PreferredUnits;
          NormalizedVertices.Add(newNormalizedVertex);
        }


      }

    }

    /// <summary>
    /// After the translation is stored, vertices are regenerated and Size is recomputed on
    /// CurrentContext, so both reflect the new position.
    /// </summary>
    [Welvoro.Comm.Base.LaunchableMethod("Geometry")]
    public override void SetTranslation(double x, double y, double z)
    {
      Transform.Translation.X.Value = x;
      Transform.Translation.Y.Value = y;
      Transform.Translation.Z.Value = z;
      UpdateVertices(CurrentContext);
      updateSize(CurrentContext);
    }

    /// <summary>
    /// Size is recomputed before the base repair runs.
    /// </summary>
    protected override void repair(Dictionary<string, object> data, ICommContext context)
    {
      updateSize(context);
      base.repair(data, context);
    }
    /// <summary>
    /// The horizontal offset uses translation X and Z, the plane the vertex pairs lie in.
    /// </summary>
    protected override PairComm getAbsoluteOffset(ICommContext context)
    {
      return new PairComm(Transform.Translation.X.Value, Transform.Translation.Z.Value);
    }

    protected override void updateSize(ICommContext context)
    {
      // Fewer than three vertices form no polygon, so Size keeps its previous value.
      if (Vertices.Count <= 2)
      {
        return;
      }

      // Builds the footprint bounding box; each pair's Y component holds the Z coordinate.
      double minX = double.MaxValue;
      double maxX = double.MinValue;
      double minZ = double.MaxValue;
      double maxZ = double.MinValue;
      foreach (PairComm item in Vertices)
      {
        if (item.X.Value > maxX)
        {
          maxX = item.X.Value;
        }
        if (item.X.Value < minX)
        {
          minX = item.X.Value;
        }
        if (item.Y.Value > maxZ)
        {
          maxZ = item.Y.Value;
        }
        if (item.Y.Value < minZ)
        {
          minZ = item.Y.Value;
        }
      }
      
      double dX = maxX - minX;
      double dZ = maxZ - minZ;

      // The extrusion axis gets ExtrusionLength and the other two axes get the footprint spans,
      // each divided by its scale; e.g. axis Y, dX 4, dZ 2, length 3 and unit scale give Size (4,
      // 3, 2).
      switch (ExtrusionAxis)
      {
        case AxisDirection.X:
        case AxisDirection.NegativeX:
          Size.X.Value = ExtrusionLength.Value / Transform.Scale.X.Value;
          Size.Y.Value = dX / Transform.Scale.Y.Value;
          Size.Z.Value = dZ / Transform.Scale.Z.Value;
          break;
        case AxisDirection.Y:
        case AxisDirection.NegativeY:
          Size.X.Value = dX / Transform.Scale.X.Value;
          Size.Y.Value = ExtrusionLength.Value / Transform.Scale.Y.Value;
          Size.Z.Value = dZ / Transform.Scale.Z.Value;
          break;
        case AxisDirection.Z:
        case AxisDirection.NegativeZ:
          Size.X.Value = dX / Transform.Scale.X.Value;
          Size.Y.Value = dZ / Transform.Scale.Y.Value;
          Size.Z.Value = ExtrusionLength.Value / Transform.Scale.Z.Value;
          break;
      }
    }


    /// <summary>
    /// Nothing is cached for an irregular polygon
    /// </summary>
    /// <param name="context"></param>
    public override void RefreshCache(ICommContext context)
    {
      return;
    }

    /// <summary>
    /// this updates the vertex count if you add a new vertex
    /// </summary>
    /// <param name="context"></param>
    public override void UpdateVertices(ICommContext context)
    {
      // The base update runs first, and the vertex count is then synced to the resulting list.
      base.UpdateVertices(context);
      NumberOfVertices.Value = Vertices.Count;
    }


    #endregion
  }//----------------END CLASS---------------//
}

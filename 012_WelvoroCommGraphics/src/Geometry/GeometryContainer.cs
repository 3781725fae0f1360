namespace Welvoro.Comm.Graphics.Geometry {
  using System;
  using System.Collections.Generic;
  using Welvoro.Comm.Base;
  using Welvoro.Comm.Context;
  using Welvoro.Comm.Graphics.Interfaces;
  using Welvoro.Comm.Utils;
  using Welvoro.Comm.Containers;

  /// <summary>Simple container to hold geometries
/// </summary>
  public abstract class GeometryContainer : ContainerOfDocuments , IGeometryContainer {
    /// <summary>Default Constructor
/// </summary>
    public GeometryContainer()
      : base() {
      // Registers the child type that GetGroupType reports, so this container takes geometry
      // children. GetGroupType is virtual, so a subclass override is used here too.
      m_documentTypes.Add(GetGroupType().Name);
      IgnoreCaseForNamesDuringMerge = true;
    }

    /// <summary>Refreshes all objects from there legacy.
/// </summary>
    [LaunchableMethod("GeometryContainer")]
    public virtual void RefreshFromLegacy(ICommContext context) {
      // Child containers refresh before this container's own geometries, so nested content is
      // brought up to date first.
      foreach (IGeometryContainer cont in this.GetCommChildren<IGeometryContainer>()) {
        cont.RefreshFromLegacy(context);
      }
      foreach (IGeometryComm geometry in this.GetCommChildren<IGeometryComm>()) {
        geometry.RefreshFromLegacy(context);
      }
    }

/// <summary>Repairs geometries in the containerr.
/// </summary>
    /// <param name="recurse">Recurse into child containers.</param>
    [LaunchableMethod("GeometryContainer")]
    public virtual void RepairGeometries(bool recurse, ICommContext context) {
      if (recurse) {
        // With recurse set, nested containers are repaired depth first, before this container's
        // own geometries.
        foreach (IGeometryContainer cont in this.GetCommChildren<IGeometryContainer>()) {
          cont.RepairGeometries(recurse, context);
        }
      }

      foreach (IGeometryComm geometry in this.GetCommChildren<IGeometryComm>()) {
        // Inactive geometries are skipped and left as they are.
        if (geometry.IsGeometryActive) {
          geometry.Repair(context);
        }
      }
    }

/// <summary>Reattach all geometries contained in the container to the
/// parent geometry.
/// </summary>
    [LaunchableMethod("GeometryContainer")]
    public virtual void ReattachChildrenToGeometryParent(ICommContext context) {
      // The parent may be null when no geometry or geometry document lies above this container and
      // the context has no geometry root document.
      IGeometryComm parentGeom = this.GetParentGeometry(context);
      if (parentGeom != null) {
        this.SetParentGeometries(parentGeom, context);
      }
    }

/// <summary>Initializes the container if it has not already done so
/// </summary>
    [LaunchableMethod("GeometryContainer")]
    public override void InitializeContainer(ICommContext context) {
      base.InitializeContainer(context);
      // Naming runs after base initialization and before nested containers are initialized, so
      // this container's naming rules are set before its children's.
      InitializeNaming(context);
      foreach (IGeometryComm cont in GetCommChildren<IGeometryComm>()) {
        // Only containers held inside child geometries are initialized here, not containers held
        // directly by this one.
        foreach (IGeometryContainer doc in cont.GetCommChildren<IGeometryContainer>()) {
          doc.InitializeContainer(context);
        }
      }
    }

    /// <summary>Initializes the naming strategy.
/// </summary>
    [LaunchableMethod("GeometryContainer")]
    public virtual void InitializeNaming(ICommContext context) {
      // With no "Preferences" entry, every naming setting stays as it was.
      IPreferencesComm prefs = (IPreferencesComm)context.CurrentApplication["Preferences"];
      if (prefs != null) {
        bool custom = prefs.GetPreferenceAsBool(
          "Graphics/Default Naming",
          "Use Custom Naming", context);
        ChildrenNamingStartAtZero = prefs.GetPreferenceAsBool(
          "Graphics/Default Naming", "Start At Zero", context);
        ChildrenNamingUppercase = prefs.GetPreferenceAsBool(
          "Graphics/Default Naming", "Force Upper Case", context);
        ChildrenNamingRemoveSpaces = prefs.GetPreferenceAsBool(
          "Graphics/Default Naming", "RemoveSpaces", context);
        // The expression and format are read only when custom naming is on. When it is off, the
        // flag is cleared but the old expression and format are kept.
        if (custom) {
          UseChildrenNamingExpression = true;
          ChildrenNamingExpression = prefs.GetPreferenceAsString(
            "Graphics/Default Naming",
          "Regular Expression Match", context);
          ChildrenNamingStringFormat = prefs.GetPreferenceAsString(
            "Graphics/Default Naming",
          "Format", context);
        } else {
          UseChildrenNamingExpression = false;
        }
      }
    }

    /// <summary>Gets the group type for this group
/// </summary>
    /// <returns>The group type</returns>
    [LaunchableMethod("GeometryContainer")]
    public override Type GetGroupType() {
      return typeof(IGeometryComm);
    }

    /// <summary>Removes the object from the collection
/// </summary>
    /// <param name="item">The object to be removed</param>
    [LaunchableMethod("GeometryContainer")]
    public override void Remove(ICommBase item) {
      // A geometry is detached before base removal while it is still a member, so detaching can
      // still reach its container.
      if (item is IGeometryComm) {
        ((IGeometryComm)item).DetachObject(true, CurrentContext);
      }
      base.Remove(item);
    }

    /// <summary>Clear all objects from the object, removing exchange coupling
/// as appropriate and remove translators appropriately.
/// </summary>
    [LaunchableMethod("GeometryContainer")]
    public override void ClearAll() {
      foreach (IGeometryComm obj in this.GetCommChildren<IGeometryComm>()) {
        obj.DetachObject(true, CurrentContext);
        this.Remove(obj);
      }
      base.ClearAll();
    }

    /// <summary>Snaps the given geometry to the given grid divisions.
/// </summary>
    /// <param name="geom">The geometry to be snapped.</param>
    /// <param name="divisions">The divisions along each axis to be snapped to.
/// </param>
    public virtual void SnapGeom(IGeometryComm geom,
      List<List<double>> divisions) {
      List<double> pos = new List<double>();
      // The stored translation is the centre, so half the size is subtracted to get the lower
      // corner that SnapTo expects. Example: centre 5 and size 2 give corner 4.
      pos.Add(geom.Transform.Translation.X.Value - geom.Size.X.Value * 0.5);
      pos.Add(geom.Transform.Translation.Y.Value - geom.Size.Y.Value * 0.5);
      pos.Add(geom.Transform.Translation.Z.Value - geom.Size.Z.Value * 0.5);
      List<double> size = new List<double>();
      size.Add(geom.Size.X.Value);
      size.Add(geom.Size.Y.Value);
      size.Add(geom.Size.Z.Value);
      List<double> snapped = SnapTo(pos, size, divisions);
      // Half the size is added back to turn the snapped corner into a centre again.
      geom.Transform.Translation.X.Value = snapped[0] + geom.Size.X.Value * 0.5;
      geom.Transform.Translation.Y.Value = snapped[1] + geom.Size.Y.Value * 0.5;
      geom.Transform.Translation.Z.Value = snapped[2] + geom.Size.Z.Value * 0.5;
    }

    /// <summary>Snaps the given lower left corner to the given grid division
/// points.
/// </summary>
    /// <param name="pos">The lower left corner to be snapped.</param>
    /// <param name="size">The geometry size.</param>
    /// <param name="divisions">The divisions along each axis to be snapped to.
/// </param>
    /// <returns>The snapped position.</returns>
    public virtual List<double> SnapTo(List<double> pos,
      List<double> size, List<List<double>> divisions) {
      List<double> ans = new List<double>();
      for (int i = 0; i < pos.Count; ++i) {
        ans.Add(0);
        // Takes the first division whose far edge, div plus size, lies past the corner. The
        // divisions must be sorted ascending for this to be the nearest line. Example: divisions
        // 0, 2, 4 with size 1 and corner 2.5 give 2. If no division qualifies, or the list is
        // empty, the axis snaps to 0. Each divisions[i] must exist for every axis in pos.
        for (int j = 0; j < divisions[i].Count; ++j) {
          double div = divisions[i][j];
          if (div + size[i] > pos[i]) {
            ans[i] = div;
            break;
          }
        }
      }
      return ans;
    }

    /// <summary>Snaps
/// </summary>
    public virtual List<double> SnapTo(CBTriple<double> center,
      CBTriple<double> size, CBTriple<double> offset, CBTriple<double> gridSize,
      ICommContext context) {
      return new List<double>();
    }

    /// <summary>Set all contained geometries to have the passed geometry as
/// their parent.
/// </summary>
    /// <param name="parent">Parent geometry.</param>
    public virtual void SetParentGeometries(IGeometryComm parent,
      ICommContext context) {
      foreach (IGeometryComm child in this.GetCommChildren<IGeometryComm>()) {
        // The parent must be non-null here. Each child is linked by GUID, not by reference.
        parent.AddChildGeometry(child.GUID);
      }
    }

    /// <summary>. Merges children after a from object is merged on top of this one
/// </summary>
    /// <param name="from">on top object merged in from.</param>
    public override void PostMergeChildren(ICommBase from,
      DuplicationTypes dupType, DuplicationStatus status,
      IReporter reporter,
      ICommContext context) {
      // Adds nothing beyond the base merge. It is kept as an override point for subclasses.
      base.PostMergeChildren(from, dupType, status, reporter, context);
    }

    /// <summary>Get the next parent geometry IGeometryComm
/// </summary>
    [LaunchableMethod("GeometryContainer")]
    public virtual IGeometryComm GetParentGeometry(ICommContext context) {
      // The nearest geometry ancestor wins. After that comes the nearest geometry document's root,
      // and then the context's root document.
      IGeometryComm geom = (IGeometryComm)this.GetNextCommParentByType("IGeometryComm");
      if (geom == null) {
        IGeometryDocument doc =
          (IGeometryDocument)this.GetNextCommParentByType("IGeometryDocument");
        if (doc != null) {
          geom = doc.GetGeometricRoot(context);
        }
        else if (context.CurrentRootDocument != null &&
          context.CurrentRootDocument is IGeometryDocument) {
          geom = (context.CurrentRootDocument as IGeometryDocument).
            GetGeometricRoot(context);
        }
      }
      return geom;
    }

    /// <summary>Merges from into this adding or merging children into this one.
/// </summary>
    /// <param name="from">on top object merged in from.</param>
    /// <param name="childName">Name of child added/merged.</param>
    /// <param name="isNew">True if child added, false if merged.</param>
    public override void PostMergeChild(ICommBase from,
      string childName, bool isNew, ICommContext context) {
      base.PostMergeChild(from, childName, isNew, context);
      // Only newly added geometry children merged from another geometry container are linked to a
      // parent. Merged-over children keep their existing links.
      if (!isNew || !(from is IGeometryContainer) ||
        !(this[childName] is IGeometryComm)) {
        return;
      }
      IGeometryComm otherChild = (IGeometryComm)this[childName];
      IGeometryComm thisGeomParentIter =
        (IGeometryComm)this.GetNextCommParentByType("IGeometryComm");
      // Unlike GetParentGeometry, this does not fall back to the context's root document, so a
      // child with no geometry or document ancestor is left unlinked.
      if (thisGeomParentIter == null) {
        IGeometryDocument doc =
          (IGeometryDocument)this.GetNextCommParentByType("IGeometryDocument");
        if (doc != null) {
          thisGeomParentIter = doc.GetGeometricRoot(context);
        }
      }
      if (thisGeomParentIter != null) {
        thisGeomParentIter.AddChildGeometry(otherChild.GUID);
      }
    }
  }
}

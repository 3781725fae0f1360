#region --- Using Directives ---

using System.Collections.Generic;
using System.ComponentModel;
using System.Text.RegularExpressions;

using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Utils;

#endregion

namespace Welvoro.Comm.Containers
{
  public abstract class ContainerOfDocuments : DocumentComm, IContainerOfDocuments
  {
    protected bool    m_hideFromBrowserTree;
    protected string  m_browserGrouping;
    protected string  m_browserGroupingDisplay;
    protected List<string>  m_groupBy;
    protected List<string>  m_documentTypes;
    protected string  m_childrenNamingStringFormat;
    private string    m_childrenNamingExpression;
    private bool      m_useChildrenNamingExpression;
    private bool      m_childrenNamingUppercase;
    private bool      m_childrenNamingStartAtZero;
    protected int     m_minimumChildNameLength = 5;
    protected int     m_maximumChildNameLength = 99;
    private bool      m_ignoreNamesDuringMerge;
    private bool      m_ignoreCaseForNamesDuringMerge;
    private bool      m_removeUnmatchedDuringMerge;
    private bool      m_removeAllChildrenDuringMerge;
    private bool      m_childrenNamingRemoveSpaces;

    public ContainerOfDocuments()
    {
      m_documentTypes     = new List<string>();
    }

    #region --- IContainerOfDocuments ------------------------------------------

    [Category("DocumentComm"), Description("")]
    [StateProperty(FieldTypes.Text)]
    public virtual string ChildrenNamingExpression {
      get {
        return m_childrenNamingExpression;
      }
      set {
        m_childrenNamingExpression = value;
      }
    }

    [Category("DocumentComm"), Description("")]
    [StateProperty(FieldTypes.Text)]
    public virtual string ChildrenNamingStringFormat {
      get {
        return m_childrenNamingStringFormat;
      }
      set {
        m_childrenNamingStringFormat = value;
      }
    }

    [Category("DocumentComm"), Description("")]
    [StateProperty(FieldTypes.Boolean    )]
    public virtual bool UseChildrenNamingExpression {
      get {
        return m_useChildrenNamingExpression;
      }
      set {
        m_useChildrenNamingExpression = value;
      }
    }

    [Category("DocumentComm"), Description("")]
    [StateProperty(FieldTypes.Boolean)]
    public virtual bool ChildrenNamingUppercase {
      get {
        return m_childrenNamingUppercase;
      }
      set {
        m_childrenNamingUppercase = value;
      }
    }

    [Category("DocumentComm"), Description("")]
    [StateProperty(FieldTypes.Boolean)]
    public virtual bool ChildrenNamingStartAtZero {
      get {
        return m_childrenNamingStartAtZero;
      }
      set {
        m_childrenNamingStartAtZero = value;
      }
    }

    [Category("DocumentComm"), Description("")]
    [StateProperty(FieldTypes.Integer)]
    public virtual int MinimumChildNameLength {
      get {
        return m_minimumChildNameLength;
      }
      set {
        m_minimumChildNameLength = value;
      }
    }

    [Category("DocumentComm"), Description("")]
    [StateProperty(FieldTypes.Integer)]
    public virtual int MaximumChildNameLength {
      get {
        return m_maximumChildNameLength;
      }
      set {
        m_maximumChildNameLength = value;
      }
    }

    [Category("DocumentComm"), Description("")]
    [StateProperty(FieldTypes.Boolean)]
    public virtual bool IgnoreNamesDuringMerge {
      get {
        return m_ignoreNamesDuringMerge;
      }
      set {
        m_ignoreNamesDuringMerge = value;
      }
    }

    [Category("DocumentComm"), Description("")]
    [StateProperty(FieldTypes.Boolean)]
    public virtual bool RemoveUnmatchedDuringMerge {
      get {
        return m_removeUnmatchedDuringMerge;
      }
      set {
        m_removeUnmatchedDuringMerge = value;
      }
    }

    [Category("DocumentComm"), Description("")]
    [StateProperty(FieldTypes.Boolean)]
    public virtual bool RemoveAllChildrenDuringMerge {
      get {
        return m_removeAllChildrenDuringMerge;
      }
      set {
        m_removeAllChildrenDuringMerge = value;
      }
    }

    [Category("DocumentComm"), Description("")]
    [StateProperty(FieldTypes.Boolean)]
    public virtual bool IgnoreCaseForNamesDuringMerge {
      get {
        return m_ignoreCaseForNamesDuringMerge;
      }
      set {
        m_ignoreCaseForNamesDuringMerge = value;
      }
    }

    [Category("DocumentComm"), Description("")]
    [StateProperty(FieldTypes.Boolean)]
    public virtual bool ChildrenNamingRemoveSpaces {
      get {
        return m_childrenNamingRemoveSpaces;
      }
      set {
        m_childrenNamingRemoveSpaces = value;
      }
    }
    #endregion --- IContainerOfDocuments ------------------------------------------

    [Category("GeometryContainer"), Description(".")]
    [StateProperty(FieldTypes.Boolean)]
    public virtual bool HideFromBrowserTree {
      get {
        return m_hideFromBrowserTree;
      }
      set {
        m_hideFromBrowserTree = value;
      }
    }

    [StateProperty(FieldTypes.Text)]
    [Category("GeometryContainer"), Description("")]
    public virtual string BrowserGrouping {
      get {
        return m_browserGrouping;
      }
      set {
        m_browserGrouping = value;
      }
    }

    [StateProperty(FieldTypes.Text)]
    [Category("GeometryContainer"), Description("")]
    public virtual string BrowserGroupingDisplay {
      get {
        return m_browserGroupingDisplay;
      }
      set {
        m_browserGroupingDisplay = value;
      }
    }

    [StateProperty(FieldTypes.Text)]
    [Category("GeometryContainer"), Description("")]
    public virtual string DocumentTypes {
      get {
        return StringUtilities.JoinByComma(m_documentTypes);
      }
      set {
        // The first assignment replaces the list, while later ones only add new types. So setting
        // this property never removes an accepted type.
        if (m_documentTypes.Count == 0) {
          m_documentTypes = StringUtilities.SplitByComma(value);
        }
        else {
          foreach (string xd in StringUtilities.SplitByComma(value)) {
            if (!m_documentTypes.Contains(xd)) {
              m_documentTypes.Add(xd);
            }
          }
        }
      }
    }

    [StateProperty(FieldTypes.Text)]
    public virtual string GroupBy {
      get {
        // Until GroupBy is assigned, the value comes from getGroupBy, which subclasses may
        // override.
        return (m_groupBy != null) ? StringUtilities.JoinByComma(m_groupBy) : StringUtilities.JoinByComma(getGroupBy());
      }
      set {
        m_groupBy = StringUtilities.SplitByComma(value);
      }
    }

    #region --- Methods --------------------------------------------------------

    public virtual string GetChildIndexAsString(int index) {
      return index.ToString();
    }

    public override bool CanAddObject(ICommBase itemComm) {
      return base.CanAddObject(itemComm) && isAddableObject(itemComm);
    }

    public virtual void InitializeContainer(ICommContext context) {

    }

    protected virtual bool isAddableObject(ICommBase itemComm) {
      if (itemComm is IContainerOfDocuments) {
        return true;
      }
      foreach (string xs in m_documentTypes) {
        if (CommFactory.IsOfType(itemComm.GetType(), xs)) {
          return true;
        }
      }
      // Child containers are always accepted. Other items are accepted if their type matches one
      // listed entry, or if no types are listed at all.
      return (m_documentTypes.Count == 0);
    }

    protected virtual List<string> getGroupBy() {
      return new List<string>();
    }

    public virtual System.Type GetGroupType() {
      return typeof(IDocumentComm);
    }

    [LaunchableMethod("ContainerOfDocuments")]
    public virtual void AutomaticallyRenameAll(string name) {
      AutomaticallyRenameAll<IDocumentComm>(name);
    }

    public virtual void AutomaticallyRenameAll<T>(string name) where T : IDocumentComm {
      // The children are first copied into a separate container because this.Add inside the loop
      // changes the set of children. Re-adding each child and then resetting its name gives it a
      // freshly generated name.
      SimpleContainerComm xsc = new SimpleContainerComm();
      foreach (T xdc in this.GetCommChildren<T>(false)) {
        xsc.Add(xdc);
      }
      foreach (ICommBase xc in xsc) {
        T xdc = (T)xc;
        this.Add(xdc);
        xdc.ResetName();
      }
    }

    public virtual List<T> GetItems<T>(ICommContext context) where T : ICommBase {
      return this.GetCommChildren<T>(false);
    }

    public override IStateApplierContainer GetBrowsableTree(ICommContext context) {
      IStateApplierContainer xdc = new StateApplierContainer();
      xdc.Name = this.Name;
      // When children share a name, the later one overwrites the earlier in dict. Its subtree is
      // then added once for each occurrence of that name in the sorted list.
      Dictionary<string, IDocumentComm> dict = new Dictionary<string, IDocumentComm>();
      List<string> names = new List<string>();
      foreach (IDocumentComm xc in this.GetCommChildren<IDocumentComm>(false)) {
        names.Add(xc.Name);
        dict[xc.Name] = xc;
      }
      // Sorting by name gives a stable browse order that does not depend on insertion order.
      names.Sort();
      foreach (string xs in names) {
        IStateApplierContainer xyz = dict[xs].GetBrowsableTree(context);
        ((IContainerComm)xdc).Add((ICommBase)xyz);
      }
      return xdc;
    }

    public override IStateApplierContainer GetTasksTree(ICommContext context) {
      return null;
    }

    public override IStateApplierContainer GetSummary(ICommContext context) {
      return null;
    }

    /// <summary>
    /// These browser and type settings are excluded from database persistence.
    /// </summary>
    protected override List<string> getNonDatabaseFields() {
      List<string> xs = base.getNonDatabaseFields();
      xs.Add("HideFromBrowserTree");
      xs.Add("BrowserGrouping");
      xs.Add("BrowserGroupingDisplay");
      xs.Add("DocumentTypes");
      xs.Add("GroupBy");
      return xs;
    }

    public override void MergeWith(
      ICommBase comm,
      MergeTypes mergeType,
      List<string> excluded,
      List<string> required,
      IContainerComm recInfo,
      ICommContext context
      ) {
      int xi = 0;
      if (this.RemoveAllChildrenDuringMerge || mergeType.HasFlag(MergeTypes.RemoveAllChildren) ||
          this.RemoveUnmatchedDuringMerge   || mergeType.HasFlag(MergeTypes.RemoveUnmatched)) {
        // Removing all children clears the target before the base merge runs, so every child is
        // recreated. Otherwise the target's count before the merge is kept in xi so the leftover
        // children can be trimmed afterwards.
        if (this.RemoveAllChildrenDuringMerge || mergeType.HasFlag(MergeTypes.RemoveAllChildren)) {
          comm.AsContainer.ClearAll();
        }
        else {
          xi = comm.AsContainer.Count;
        }
      }
      base.MergeWith(comm, mergeType, excluded, required, recInfo, context);
      if (this.RemoveUnmatchedDuringMerge || mergeType.HasFlag(MergeTypes.RemoveUnmatched)) {
        // Trimming happens only if the target had children before the merge. Of the children the
        // target had before the merge, those with no matching child in this container are removed.
        if (xi > 0) {
          int xj = xi - 1;
          IContainerComm xyz = comm.AsContainer;
          for (; xj >= 0; xj--) {
            if (!hasMatchingChild(xyz[xj], xj, mergeType)) {
              xyz.Remove(xyz[xj]);
            }
          }
        }
      }
    }

    private bool hasMatchingChild(ICommBase target, int index, MergeTypes mergeType) {
      if (this.IgnoreNamesDuringMerge || mergeType.HasFlag(MergeTypes.IgnoreChildNames)) {
        return index < this.Count;
      }
      bool xb = this.IgnoreCaseForNamesDuringMerge || mergeType.HasFlag(MergeTypes.IgnoreCaseForChildNames);
      foreach (ICommBase xc in this.Children) {
        if (xb ? xc.Name.ToUpper() == target.Name.ToUpper() : xc.Name == target.Name) {
          return true;
        }
      }
      return false;
    }

    protected override void mergeWithChild(
      string childName,
      bool create,
      bool update,
      ICommBase root,
      ICommBase comm,
      MergeTypes mergeType,
      List<string> excluded,
      List<string> required,
      IContainerComm recInfo,
      ICommContext context
      ) {
      if (this.IgnoreNamesDuringMerge || mergeType.HasFlag(MergeTypes.IgnoreChildNames) ||
          this.IgnoreCaseForNamesDuringMerge || mergeType.HasFlag(MergeTypes.IgnoreCaseForChildNames)) {
        ICommBase xc1 = null;
        ICommBase xc2 = null;
        // Matching by position takes priority. The case-insensitive search below only fills a side
        // that is still null.
        bool ignoreChildNames = this.IgnoreNamesDuringMerge || mergeType.HasFlag(MergeTypes.IgnoreChildNames);
        bool ignoreCaseForChildNames = this.IgnoreCaseForNamesDuringMerge || mergeType.HasFlag(MergeTypes.IgnoreCaseForChildNames);
        if (ignoreChildNames) {
          // Here the child on this side is looked up by name, and the target child is the one at
          // the same index in comm. That requires comm to have at least as many children as that
          // index.
          xc2 = this[childName];
          xc1 = comm.AsContainer[xc2.GetIndexInParent()];
        }
        if (ignoreCaseForChildNames) {
          // ToUpper is culture-sensitive, so the comparison follows the current culture's casing
          // rules.
          string xs = childName.ToUpper();
          if (xc2 == null || xc1 == null) {
            if (xc2 == null) {
              foreach (ICommBase xc in this.Children) {
                if (xc.Name.ToUpper() == xs) {
                  xc2 = xc;
                  break;
                }
              }
            }
            if (xc1 == null) {
              foreach (ICommBase xc in ((IContainerComm)comm).Children) {
                if (xc.Name.ToUpper() == xs) {
                  xc1 = xc;
                  break;
                }
              }
            }
          }
        }
        bool xb = false;
        if (xc1 == null && create) {
          // When no target child is found, a duplicate of the source child is stored in comm under
          // childName. xb tells PostMergeChild that the child was newly created.
          xc1 = xc2.Duplicate(context);
          comm.AsContainer[childName] = xc1;
          xb = true;
        }
        if (xc1 != null && update) {
          xc2.MergeWith(root, xc1, mergeType, excluded, required, recInfo, context);
        }
        comm.AsContainer.PostMergeChild(this, childName, xb, context);
      }
      else {
        base.mergeWithChild(childName, create, update, root, comm,
          mergeType, excluded, required, recInfo, context);
      }
    }

    public override void PostMergeProperties(ICommBase from, MergeTypes mergeType, ICommContext context) {
      base.PostMergeProperties(from, mergeType, context);
    }

    public virtual string GetFormattedChildName(string name, int index, ICommContext context) {
      // The custom format is used only when naming expressions are switched on and a format is
      // set. It receives the base name as {0} and the index as {1}, and the default gives "Part
      // 3".
      return string.Format(UseChildrenNamingExpression && !string.IsNullOrEmpty(ChildrenNamingStringFormat) ?
        ChildrenNamingStringFormat : "{0} {1}", name, index);
    }

    [LaunchableMethod("ContainerOfDocuments")]
    public virtual string GetBaseChildName(string name, out int numberPart, ICommContext context) {
      string xs = name.Trim();
      Regex xr = new Regex(UseChildrenNamingExpression ? ChildrenNamingExpression : @"^(.+)\s+(\d+)$");
      numberPart = ChildrenNamingStartAtZero ? 0 : 1;
      // The match and both captures run on the untrimmed name, while the no-match result is the
      // trimmed copy. A custom expression must define at least two groups, and both must take part
      // in the match, or Captures[0] throws.
      if (xr.IsMatch(name)) {
        string name1 = xr.Match(name).Groups[1].Captures[0].Value.Trim();
        string name2 = xr.Match(name).Groups[2].Captures[0].Value.Trim();
        // TryParse writes 0 to numberPart whenever it fails, so if neither group is numeric the
        // start value set above is lost and numberPart ends as 0. Without a match, numberPart
        // keeps the start value and the trimmed input is returned.
        xs = int.TryParse(name2, out numberPart) ? name1 :
             int.TryParse(name1, out numberPart) ? name2 :
             name1;
      }
      return xs;
    }

    [LaunchableMethod("ContainerOfDocuments")]
    public override string GetNextAvailableName(string name) {
      if (!string.IsNullOrEmpty(name) && this.ChildrenNamingUppercase) {
        name = name.ToUpper();
      }
      bool xb = false;
      if (!string.IsNullOrEmpty(name)) {
        // if the proposed name doesn't already exist as a substring of an existing name
        if (this.m_allNames.FindAll(x => x.IndexOf(name, System.StringComparison.OrdinalIgnoreCase) >= 0).Count == 0) {
          xb = false;
          if (this.ChildrenNamingUppercase) {
            // In uppercase mode an existing name equal to the uppercased proposal also blocks it.
            // The substring check above already covers this case, ignoring case.
            foreach (string yzs in this.m_allNames) {
              if (yzs.ToUpper() == name) {
                xb = true;
                break;
              }
            }
          }
          if (!xb) {
            return name;
          }
        }
      }
      if (string.IsNullOrEmpty(name)) {
        // With no proposal given, the group type's name is used as the base. The spaces and case
        // options are applied to it.
        name = this.GetGroupType().Name;
        if (this.ChildrenNamingRemoveSpaces) {
          name = name.Replace(" ", "");
        }
        if (this.ChildrenNamingUppercase) {
          name = name.ToUpper();
        }
      }
      int xi = this.ChildrenNamingStartAtZero ? 0 : 1;
      string xs1 = GetBaseChildName(name, out xi, this.CurrentContext);
      if (this.ChildrenNamingUppercase) {
        xs1 = xs1.ToUpper();
      }
      foreach (string yzs in this.m_allNames) {
        int yi = xi;
        string ys = GetBaseChildName(this.ChildrenNamingUppercase ? yzs.ToUpper() : yzs, out yi, this.CurrentContext);
        if (this.ChildrenNamingUppercase) {
          ys = ys.ToUpper();
        }
        // Only a larger number moves xi, and it moves to one past that number. With existing "Part
        // 3" and a proposal "Part 1", xi becomes 4. Names with a different base do not count.
        if (ys == xs1 && yi > xi) {
          xi = yi + 1;
        }
      }
      string xs13 = GetFormattedChildName(xs1, xi, this.CurrentContext);
      // Names containing these markers keep their spaces while being probed against m_dataMap. All
      // other names have spaces turned into underscores before each lookup.
      if (xs13.Contains("AdvPostData")) {
        while (this.m_dataMap.ContainsKey(xs13)) {
          xs13 = GetFormattedChildName(xs1, ++xi, this.CurrentContext);
        }
        return xs13;
      }
      else if (xs13.Contains("CFARunContainer")) {
        while (this.m_dataMap.ContainsKey(xs13)) {
          xs13 = GetFormattedChildName(xs1, ++xi, this.CurrentContext);
        }
        return xs13;
      }
      xs13 = xs13.Replace(" ", "_");
      // xi is raised once per taken key, so the loop ends at the first formatted name not in
      // m_dataMap.
      while (this.m_dataMap.ContainsKey(xs13)) {
        xs13 = GetFormattedChildName(xs1, ++xi, this.CurrentContext);
        xs13 = xs13.Replace(" ", "_");
      }
      return xs13.Replace(" ", "_");
    }

    [LaunchableMethod("ContainerOfDocuments")]
    public override string GetNextAvailableName(string name, string objtype) {
      if (!string.IsNullOrEmpty(name) && this.ChildrenNamingUppercase) {
        name = name.ToUpper();
      }
      bool xb = false;
      
      if (!string.IsNullOrEmpty(name)) {
        // if the proposed name doesn't already exist as a substring of an existing name
        if (this.m_allNames.FindAll(x => x.IndexOf(name, System.StringComparison.OrdinalIgnoreCase) >= 0).Count == 0) {
          xb = false;
          if (this.ChildrenNamingUppercase) {
            foreach (string yzs in this.m_allNames) {
              if (yzs.ToUpper() == name) {
                xb = true;
                break;
              }
            }
          }
          if (!xb) {
            return name;
          }
        }
      }
      if (string.IsNullOrEmpty(name)) {
        name = this.GetGroupType().Name;
        if (this.ChildrenNamingRemoveSpaces) {
          name = name.Replace(" ", "");
        }
        if (this.ChildrenNamingUppercase) {
          name = name.ToUpper();
        }
      }
      int xi = this.ChildrenNamingStartAtZero ? 0 : 1;
      string xs1 = GetBaseChildName(name, out xi, this.CurrentContext);
      if (this.ChildrenNamingUppercase) {
        xs1 = xs1.ToUpper();
      }
      foreach (string yzs in this.m_allNames) {
        int yi = xi;
        string ys = GetBaseChildName(this.ChildrenNamingUppercase ? yzs.ToUpper() : yzs, out yi, this.CurrentContext);
        if (this.ChildrenNamingUppercase) {
          ys = ys.ToUpper();
        }
        if (ys == xs1 && yi > xi) {
          xi = yi + 1;
        }
      }
      string xs13 = GetFormattedChildName(xs1, xi, this.CurrentContext);
      xs13 = xs13.Replace(" ", "_");
      // This overload always adds "_01", so with the default format, base "Part" and number 4 it
      // probes "Part_4_01", then "Part_5_01", and so on.
      xs13 += "_01";
      while (this.m_dataMap.ContainsKey(xs13)) {
        xs13 = GetFormattedChildName(xs1, ++xi, this.CurrentContext);
        xs13 = xs13.Replace(" ", "_");
        xs13 += "_01";
      }
      return xs13.Replace(" ", "_");
    }

    #endregion --- Methods -----------------------------------------------------


  }
}

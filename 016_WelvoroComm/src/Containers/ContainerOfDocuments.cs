/*
 * Holds document children and controls which child types may be added, how new child names are
 * built, and how its children are merged into another container. Each naming or merge option is a
 * state property, and the merge options are combined with the MergeTypes flags of each call, so
 * either one turns an option on. To pick a name, GetNextAvailableName calls GetBaseChildName to
 * split a name into base and number, then GetFormattedChildName to rebuild it, and checks each
 * result against m_allNames and m_dataMap. MergeWith records the target's child count before the
 * base merge so that unmatched children can be trimmed afterwards. mergeWithChild matches children
 * by position or by case-insensitive name.
 */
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
    /// <summary>
    /// Stays null until GroupBy is assigned; while null, the GroupBy getter falls back to
    /// getGroupBy().
    /// </summary>
    protected List<string>  m_groupBy;
    /// <summary>
    /// Type names that isAddableObject accepts for non-container children; an empty list accepts
    /// every child.
    /// </summary>
    protected List<string>  m_documentTypes;
    /// <summary>
    /// Composite format with {0} for the base name and {1} for the number; GetFormattedChildName
    /// uses it only when UseChildrenNamingExpression is set and this is non-empty.
    /// </summary>
    protected string  m_childrenNamingStringFormat;
    /// <summary>
    /// Used by GetBaseChildName when UseChildrenNamingExpression is set; groups 1 and 2 of a match
    /// are read, so the expression needs two capture groups that both take part in any match.
    /// </summary>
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

    /// <summary>
    /// Starts the type list empty so that the DocumentTypes getter and isAddableObject can read it
    /// at once; m_groupBy stays null.
    /// </summary>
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

    /// <summary>
    /// When set, GetNextAvailableName uppercases the proposed name, the fallback name, the base
    /// names and the existing names before comparing them.
    /// </summary>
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

    /// <summary>
    /// Chooses 0 or 1 as the number GetBaseChildName returns for a name that does not match the
    /// naming pattern.
    /// </summary>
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

    /// <summary>
    /// Makes merges match children by position instead of by name, the same as passing
    /// MergeTypes.IgnoreChildNames.
    /// </summary>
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

    /// <summary>
    /// After the base merge, removes those of the target's earlier children that have no match in
    /// this container.
    /// </summary>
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

    /// <summary>
    /// Clears the target before the base merge. This takes precedence over
    /// RemoveUnmatchedDuringMerge, whose trimming is then skipped.
    /// </summary>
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

    /// <summary>
    /// Compares child names after ToUpper during merges, the same as
    /// MergeTypes.IgnoreCaseForChildNames.
    /// </summary>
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

    /// <summary>
    /// Applies only to the fallback name taken from GetGroupType when no name is proposed.
    /// </summary>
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

    /// <summary>
    /// Once the list has entries, the setter adds only the new comma-separated types and keeps the
    /// old ones. With "A,B" stored, assigning "B,C" gives "A,B,C". An empty list is replaced by the
    /// split value as it is.
    /// </summary>
    [StateProperty(FieldTypes.Text)]
    [Category("GeometryContainer"), Description("")]
    public virtual string DocumentTypes {
      get {
        return StringUtilities.JoinByComma(m_documentTypes);
      }
      set {
        if (m_documentTypes.Count == 0) {
          m_documentTypes = StringUtilities.SplitByComma(value);
        }
        else {
          foreach (string documentType in StringUtilities.SplitByComma(value)) {
            if (!m_documentTypes.Contains(documentType)) {
              m_documentTypes.Add(documentType);
            }
          }
        }
      }
    }

    /// <summary>
    /// If GroupBy was never assigned, the getter returns the default list from getGroupBy() joined
    /// by commas.
    /// </summary>
    [StateProperty(FieldTypes.Text)]
    public virtual string GroupBy {
      get {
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

    /// <summary>
    /// A child is accepted only if the base check and the type check in isAddableObject both pass.
    /// </summary>
    public override bool CanAddObject(ICommBase itemComm) {
      return base.CanAddObject(itemComm) && isAddableObject(itemComm);
    }

    public virtual void InitializeContainer(ICommContext context) {

    }

    /// <summary>
    /// Nested containers are always accepted. Other children must match at least one listed type
    /// through CommFactory.IsOfType, unless the list is empty, in which case anything is accepted.
    /// </summary>
    protected virtual bool isAddableObject(ICommBase itemComm) {
      if (itemComm is IContainerOfDocuments) {
        return true;
      }
      foreach (string documentType in m_documentTypes) {
        if (CommFactory.IsOfType(itemComm.GetType(), documentType)) {
          return true;
        }
      }
      return (m_documentTypes.Count == 0);
    }

    /// <summary>
    /// Supplies the GroupBy value while m_groupBy is null; this default is empty.
    /// </summary>
    protected virtual List<string> getGroupBy() {
      return new List<string>();
    }

    /// <summary>
    /// Its Name becomes the base for generated child names when GetNextAvailableName receives no
    /// name, for example "IDocumentComm" here.
    /// </summary>
    public virtual System.Type GetGroupType() {
      return typeof(IDocumentComm);
    }

    [LaunchableMethod("ContainerOfDocuments")]
    public virtual void AutomaticallyRenameAll(string name) {
      AutomaticallyRenameAll<IDocumentComm>(name);
    }

    /// <summary>
    /// The children of type T are copied into a separate container first, so Add and ResetName run
    /// over that copy and not over this container's own child list. Each document is added to this
    /// container again and then renamed through ResetName.
    /// </summary>
    public virtual void AutomaticallyRenameAll<T>(string name) where T : IDocumentComm {
      SimpleContainerComm snapshot = new SimpleContainerComm();
      foreach (T document in this.GetCommChildren<T>(false)) {
        snapshot.Add(document);
      }
      foreach (ICommBase child in snapshot) {
        T document = (T)child;
        this.Add(document);
        document.ResetName();
      }
    }

    public virtual List<T> GetItems<T>(ICommContext context) where T : ICommBase {
      return this.GetCommChildren<T>(false);
    }

    /// <summary>
    /// Builds a tree named after this container with one subtree per child, sorted by child name.
    /// If two children share a name, the dictionary keeps the later one, so its subtree is added
    /// once for each occurrence. For children "B", "A", "B", the tree holds A, then the second B
    /// twice.
    /// </summary>
    public override IStateApplierContainer GetBrowsableTree(ICommContext context) {
      IStateApplierContainer tree = new StateApplierContainer();
      tree.Name = this.Name;
      Dictionary<string, IDocumentComm> dict = new Dictionary<string, IDocumentComm>();
      List<string> names = new List<string>();
      foreach (IDocumentComm document in this.GetCommChildren<IDocumentComm>(false)) {
        names.Add(document.Name);
        dict[document.Name] = document;
      }
      names.Sort();
      foreach (string childName in names) {
        IStateApplierContainer childTree = dict[childName].GetBrowsableTree(context);
        tree.Add(childTree);
      }
      return tree;
    }

    /// <summary>
    /// No tasks tree is produced; callers receive null.
    /// </summary>
    public override IStateApplierContainer GetTasksTree(ICommContext context) {
      return null;
    }

    /// <summary>
    /// No summary is produced; callers receive null.
    /// </summary>
    public override IStateApplierContainer GetSummary(ICommContext context) {
      return null;
    }

    /// <summary>
    /// Appends the five browser and grouping property names to the list from the base class and
    /// returns that list.
    /// </summary>
    protected override List<string> getNonDatabaseFields() {
      List<string> fields = base.getNonDatabaseFields();
      fields.Add("HideFromBrowserTree");
      fields.Add("BrowserGrouping");
      fields.Add("BrowserGroupingDisplay");
      fields.Add("DocumentTypes");
      fields.Add("GroupBy");
      return fields;
    }

    public override void MergeWith(
      ICommBase comm,
      MergeTypes mergeType,
      List<string> excluded,
      List<string> required,
      IContainerComm recInfo,
      ICommContext context
      ) {
      // Stays 0 when the target is cleared or neither removal option is on, and then the trimming
      // below is skipped.
      int previousCount = 0;
      if (this.RemoveAllChildrenDuringMerge || mergeType.HasFlag(MergeTypes.RemoveAllChildren) ||
          this.RemoveUnmatchedDuringMerge   || mergeType.HasFlag(MergeTypes.RemoveUnmatched)) {
        // Removing all children clears the target before the base merge runs, so every child is
        // recreated. Otherwise the target's count before the merge is kept in previousCount so the
        // leftover children can be trimmed afterwards.
        if (this.RemoveAllChildrenDuringMerge || mergeType.HasFlag(MergeTypes.RemoveAllChildren)) {
          comm.AsContainer.ClearAll();
        }
        else {
          previousCount = comm.AsContainer.Count;
        }
      }
      base.MergeWith(comm, mergeType, excluded, required, recInfo, context);
      if (this.RemoveUnmatchedDuringMerge || mergeType.HasFlag(MergeTypes.RemoveUnmatched)) {
        // Trimming happens only if the target had children before the merge. Of the children the
        // target had before the merge, those with no matching child in this container are removed.
        if (previousCount > 0) {
          // Walks from the last earlier index down to 0, so removing one child does not shift the
          // positions still to be checked. With previousCount 3, indices 2, 1 and 0 are tested.
          int index = previousCount - 1;
          IContainerComm target = comm.AsContainer;
          for (; index >= 0; index--) {
            if (!hasMatchingChild(target[index], index, mergeType)) {
              target.Remove(target[index]);
            }
          }
        }
      }
    }

    /// <summary>
    /// With names ignored, a target child at a given position matches if this container has a child
    /// at that position. With 2 children here and 4 in the target before the merge, positions 3 and
    /// 2 are removed. Otherwise it matches if any child here has the same name, compared in upper
    /// case when case is ignored.
    /// </summary>
    private bool hasMatchingChild(ICommBase target, int index, MergeTypes mergeType) {
      if (this.IgnoreNamesDuringMerge || mergeType.HasFlag(MergeTypes.IgnoreChildNames)) {
        return index < this.Count;
      }
      bool ignoreCase = this.IgnoreCaseForNamesDuringMerge || mergeType.HasFlag(MergeTypes.IgnoreCaseForChildNames);
      foreach (ICommBase child in this.Children) {
        if (ignoreCase ? child.Name.ToUpper() == target.Name.ToUpper() : child.Name == target.Name) {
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
      // The custom matching below runs only when names or letter case are ignored; exact-name
      // matching is left to the base class.
      if (this.IgnoreNamesDuringMerge || mergeType.HasFlag(MergeTypes.IgnoreChildNames) ||
          this.IgnoreCaseForNamesDuringMerge || mergeType.HasFlag(MergeTypes.IgnoreCaseForChildNames)) {
        ICommBase targetChild = null;
        ICommBase sourceChild = null;
        bool ignoreChildNames = this.IgnoreNamesDuringMerge || mergeType.HasFlag(MergeTypes.IgnoreChildNames);
        bool ignoreCaseForChildNames = this.IgnoreCaseForNamesDuringMerge || mergeType.HasFlag(MergeTypes.IgnoreCaseForChildNames);
        // Positional match: the source child named childName is paired with the target child at
        // the same index in comm.
        if (ignoreChildNames) {
          sourceChild = this[childName];
          targetChild = comm.AsContainer[sourceChild.GetIndexInParent()];
        }
        // Fills whichever side is still unset with the first child whose uppercased name equals
        // the uppercased childName.
        if (ignoreCaseForChildNames) {
          string upperChildName = childName.ToUpper();
          if (sourceChild == null || targetChild == null) {
            if (sourceChild == null) {
              foreach (ICommBase child in this.Children) {
                if (child.Name.ToUpper() == upperChildName) {
                  sourceChild = child;
                  break;
                }
              }
            }
            if (targetChild == null) {
              foreach (ICommBase child in ((IContainerComm)comm).Children) {
                if (child.Name.ToUpper() == upperChildName) {
                  targetChild = child;
                  break;
                }
              }
            }
          }
        }
        bool created = false;
        if (targetChild == null && create) {
          // When no target child is found, a duplicate of the source child is stored in comm under
          // childName. The created flag tells PostMergeChild that the child was newly created.
          targetChild = sourceChild.Duplicate(context);
          comm.AsContainer[childName] = targetChild;
          created = true;
        }
        // Merges the source child into the matched or newly created target child only when
        // updating is requested.
        if (targetChild != null && update) {
          sourceChild.MergeWith(root, targetChild, mergeType, excluded, required, recInfo, context);
        }
        // PostMergeChild is called whether or not a child was created or merged.
        comm.AsContainer.PostMergeChild(this, childName, created, context);
      }
      else {
        base.mergeWithChild(childName, create, update, root, comm,
          mergeType, excluded, required, recInfo, context);
      }
    }

    public override void PostMergeProperties(ICommBase from, MergeTypes mergeType, ICommContext context) {
      base.PostMergeProperties(from, mergeType, context);
    }

    /// <summary>
    /// With the default format, base "Part" and index 4 give "Part 4".
    /// </summary>
    public virtual string GetFormattedChildName(string name, int index, ICommContext context) {
      return string.Format(UseChildrenNamingExpression && !string.IsNullOrEmpty(ChildrenNamingStringFormat) ?
        ChildrenNamingStringFormat : "{0} {1}", name, index);
    }

    [LaunchableMethod("ContainerOfDocuments")]
    public virtual string GetBaseChildName(string name, out int numberPart, ICommContext context) {
      string baseName = name.Trim();
      Regex namePattern = new Regex(UseChildrenNamingExpression ? ChildrenNamingExpression : @"^(.+)\s+(\d+)$");
      numberPart = ChildrenNamingStartAtZero ? 0 : 1;
      if (namePattern.IsMatch(name)) {
        string firstPart = namePattern.Match(name).Groups[1].Captures[0].Value.Trim();
        string secondPart = namePattern.Match(name).Groups[2].Captures[0].Value.Trim();
        baseName = int.TryParse(secondPart, out numberPart) ? firstPart :
             int.TryParse(firstPart, out numberPart) ? secondPart :
             firstPart;
      }
      return baseName;
    }

    [LaunchableMethod("ContainerOfDocuments")]
    public override string GetNextAvailableName(string name) {
      if (!string.IsNullOrEmpty(name) && this.ChildrenNamingUppercase) {
        name = name.ToUpper();
      }
      bool nameTaken = false;
      if (!string.IsNullOrEmpty(name)) {
        // if the proposed name doesn't already exist as a substring of an existing name
        if (this.m_allNames.FindAll(x => x.IndexOf(name, System.StringComparison.OrdinalIgnoreCase) >= 0).Count == 0) {
          nameTaken = false;
          if (this.ChildrenNamingUppercase) {
            foreach (string existingName in this.m_allNames) {
              if (existingName.ToUpper() == name) {
                nameTaken = true;
                break;
              }
            }
          }
          if (!nameTaken) {
            return name;
          }
        }
      }
      // No name was proposed, so the group type's name becomes the base.
      if (string.IsNullOrEmpty(name)) {
        name = this.GetGroupType().Name;
        if (this.ChildrenNamingRemoveSpaces) {
          name = name.Replace(" ", "");
        }
        if (this.ChildrenNamingUppercase) {
          name = name.ToUpper();
        }
      }
      int number = this.ChildrenNamingStartAtZero ? 0 : 1;
      // The initial number is overwritten by the out parameter of GetBaseChildName.
      string baseName = GetBaseChildName(name, out number, this.CurrentContext);
      if (this.ChildrenNamingUppercase) {
        baseName = baseName.ToUpper();
      }
      foreach (string existingName in this.m_allNames) {
        int existingNumber = number;
        string existingBase = GetBaseChildName(this.ChildrenNamingUppercase ? existingName.ToUpper() : existingName, out existingNumber, this.CurrentContext);
        if (this.ChildrenNamingUppercase) {
          existingBase = existingBase.ToUpper();
        }
        // Only a larger existing number moves number, and it moves to one past that existing number.
        // With existing "Part 3" and a proposal "Part 1", number becomes 4. Names with a different
        // base do not count.
        if (existingBase == baseName && existingNumber > number) {
          number = existingNumber + 1;
        }
      }
      string candidate = GetFormattedChildName(baseName, number, this.CurrentContext);
      // Candidates containing either of these two markers keep their spaces and are checked
      // against m_dataMap as formatted. All other candidates are checked with underscores in place
      // of spaces.
      if (candidate.Contains("AdvPostData")) {
        while (this.m_dataMap.ContainsKey(candidate)) {
          candidate = GetFormattedChildName(baseName, ++number, this.CurrentContext);
        }
        return candidate;
      }
      else if (candidate.Contains("CFARunContainer")) {
        while (this.m_dataMap.ContainsKey(candidate)) {
          candidate = GetFormattedChildName(baseName, ++number, this.CurrentContext);
        }
        return candidate;
      }
      // With the default format, "Part 4" becomes "Part_4". If m_dataMap already has "Part_4", the
      // next candidate is "Part_5".
      candidate = candidate.Replace(" ", "_");
      // number is raised once per taken key, so the loop ends at the first formatted name not in
      // m_dataMap.
      while (this.m_dataMap.ContainsKey(candidate)) {
        candidate = GetFormattedChildName(baseName, ++number, this.CurrentContext);
        candidate = candidate.Replace(" ", "_");
      }
      return candidate.Replace(" ", "_");
    }

    [LaunchableMethod("ContainerOfDocuments")]
    public override string GetNextAvailableName(string name, string objtype) {
      if (!string.IsNullOrEmpty(name) && this.ChildrenNamingUppercase) {
        name = name.ToUpper();
      }
      bool nameTaken = false;
      
      if (!string.IsNullOrEmpty(name)) {
        // if the proposed name doesn't already exist as a substring of an existing name
        if (this.m_allNames.FindAll(x => x.IndexOf(name, System.StringComparison.OrdinalIgnoreCase) >= 0).Count == 0) {
          nameTaken = false;
          if (this.ChildrenNamingUppercase) {
            foreach (string existingName in this.m_allNames) {
              if (existingName.ToUpper() == name) {
                nameTaken = true;
                break;
              }
            }
          }
          if (!nameTaken) {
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
      // As in the overload above, this starting value is overwritten by GetBaseChildName.
      int number = this.ChildrenNamingStartAtZero ? 0 : 1;
      string baseName = GetBaseChildName(name, out number, this.CurrentContext);
      if (this.ChildrenNamingUppercase) {
        baseName = baseName.ToUpper();
      }
      foreach (string existingName in this.m_allNames) {
        int existingNumber = number;
        string existingBase = GetBaseChildName(this.ChildrenNamingUppercase ? existingName.ToUpper() : existingName, out existingNumber, this.CurrentContext);
        if (this.ChildrenNamingUppercase) {
          existingBase = existingBase.ToUpper();
        }
        // Only a larger existing number with the same base moves number, to one past that number.
        if (existingBase == baseName && existingNumber > number) {
          number = existingNumber + 1;
        }
      }
      string candidate = GetFormattedChildName(baseName, number, this.CurrentContext);
      candidate = candidate.Replace(" ", "_");
      candidate += "_01";
      // The suffix is added again after each reformat, so every key looked up ends in "_01".
      while (this.m_dataMap.ContainsKey(candidate)) {
        candidate = GetFormattedChildName(baseName, ++number, this.CurrentContext);
        candidate = candidate.Replace(" ", "_");
        candidate += "_01";
      }
      return candidate.Replace(" ", "_");
    }

    #endregion --- Methods -----------------------------------------------------


  }
}

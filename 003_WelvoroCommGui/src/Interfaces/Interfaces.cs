/*
 * Declares the shared vocabulary of the GUI layer: enums for standard dialog forms, mouse and key
 * actions and tab styles, and interfaces for rule systems, state appliers, tree nodes, value and
 * range holders, and view specs. Interface members have no bodies, so each implementing type must
 * supply every one. The view-spec interfaces form one chain, ITreeNodeViewSpec to IViewBuilder to
 * IViewSpec, and IValueSpec, ITabsViewSpec and the range specs build on it, so a member added low
 * in the chain must be implemented by every type above it. Most IViewSpec methods take an
 * ICommContext plus a recurse flag, and the Fire methods take a trailing fireEvent flag.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Expressions;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using System.Drawing;
using System.Windows.Forms.VisualStyles;
using System.Collections;
using System.IO;

namespace Welvoro.Comm.Gui.Interfaces {
    //--Enums
    public enum StandardFormType {
        /// <summary>
        /// Members take the default numbers from 0 upward in order, so NoIcon is 0 and is what an
        /// unset field of this type holds; inserting a member before Manual moves Manual from 5 to
        /// 6.
        /// </summary>
        NoIcon,
        Alert,
        Question,
        Input,
        Error,
        Manual
    }
    public enum StandardFormSizeType {
        /// <summary>
        /// SmallSmall is 0 and so the default for an unset field; Manual is 7, the last member,
        /// just as Manual is last in each of the form enums here.
        /// </summary>
        SmallSmall,
        Small,
        SmallMedium,
        Medium,
        LargeMedium,
        LargeMediumTall,
        Large,
        Manual
    }
    public enum StandardFormLayout {
        /// <summary>
        /// Table is 0, so a form whose layout was never set gets Table rather than AutoVertical.
        /// </summary>
        Table,
        AutoVertical,
        Manual
    }
    public enum StandardFormButtonType {
        /// <summary>
        /// CancelOk is 0 and so the default; NoButton and Manual sit at 9 and 10, after the
        /// three-button variants.
        /// </summary>
        CancelOk,
        DoneOnly,
        OKOnly,
        CloseOnly,
        CancelOnly,
        YesNo,
        Button1Button2,
        CancelButton2Button3,
        Button1Button2Button3,
        NoButton,
        Manual
    }
    public enum StandardFormPositionType {
        /// <summary>
        /// ScreenCentered is 0 and therefore the default placement.
        /// </summary>
        ScreenCentered,
        ApplicationCentered,
        ContainerCentered,
        BeneathCursor,
        Manual
    }
    public enum MouseActions {
        /// <summary>
        /// The Down actions occupy 0 to 4 and the matching Release actions 5 to 9 in the same
        /// button order, so a release value is its down value plus 5, for example RightDown 1 and
        /// RightRelease 6; reordering either block breaks that offset.
        /// </summary>
        LeftDown,
        RightDown,
        MiddleDown,
        X1Down,
        X2Down,
        LeftRelease,
        RightRelease,
        MiddleRelease,
        X1Release,
        X2Release,
        DragStart,
        DragOver,
        DragEnd,
        WheelUp,
        WheelDown,
        Move,
        MoveDown,
        Enter,
        Leave,
        Hover
    }
    public enum KeyStrokeActions {
        /// <summary>
        /// KeyDown is 0, the default value.
        /// </summary>
        KeyDown,
        KeyUp,
        KeyPressed,
        KeyAllUp
    }
    public enum TabDisplayStyles {
        /// <summary>
        /// None is 0, so an unset TabsStyle on ITabsViewSpec is None rather than Default.
        /// </summary>
        None,
        Default,
        VisualStudio,
        Rounded,
        Angled,
        Chrome,
        IE8,
        VS2010
    }
    //--PartialEnums
    //--Delegates
    //--Interfaces
    public interface IRuleSpecSystem : IRuleSystemBase, ISpecSystem {
        /// <summary>
        /// Read-only through this interface; CacheRun is the only member here that takes a run
        /// together with a name.
        /// </summary>
        IContainerComm RecentRuns { get; }
        void AddDirectAccessKey(string key, IRulesContainer rule);
        /// <summary>
        /// Returns a list, so one key can yield several rules, while AddDirectAccessKey registers
        /// one rule per call; RefreshAccessKeys stands alone, so the interface sets no rule on when
        /// keys are rebuilt.
        /// </summary>
        List<IRulesContainer> GetDirectAccess(string key);
        void RefreshAccessKeys();
        void CacheRun(IContainerComm run, string name);
    }
    public interface IRulesContainer : ICommandBase, IContainerComm {
        /// <summary>
        /// A rules container is both a command and a comm container; RuleKeys here has the same
        /// name and type as IViewSpec.RuleKeys, but the two are separate members on unrelated
        /// interfaces.
        /// </summary>
        string ViewSpecPath { get; set; }
        string RuleKeys { get; set; }
        /// <summary>
        /// Rule and action are plain strings, so a misspelled name is not caught at compile time.
        /// </summary>
        void RunRule(string rule, string action, ICommContext context);
    }
    internal interface ISpecExpObjectValue : IExpressionValue, IExpressionBase, IContainerComm {
        /// <summary>
        /// Internal, so only this assembly can see or implement it, unlike the public interfaces
        /// around it; it exposes both ValueObject and an untyped GetValue result.
        /// </summary>
        ICommBase ValueObject { get; }
        Object GetValue();
    }
    public interface IStandardFormView : IFormViewSpec, ISideHierarchy, IStateApplierUser {
        /// <summary>
        /// ButtonLabels and DialogResults are plain strings beside the enum-typed form members, so
        /// their format is left to implementers.
        /// </summary>
        bool IsModal { get; set; }
        bool IsResizable { get; set; }
        bool ControlBox { get; set; }
        bool AllowMinimize { get; set; }
        string ButtonLabels { get; set; }
        string DialogResults { get; set; }
        bool TakeOwnership { get; set; }
        StandardFormType FormType { get; set; }
        StandardFormLayout FormLayout { get; set; }
        StandardFormSizeType FormSizeType { get; set; }
        StandardFormButtonType FormButtonType { get; set; }
        StandardFormPositionType FormPositionType { get; set; }
        /// <summary>
        /// The auxiliary checkbox members are spelled both AuxCheckbox and AuxCheckBox, so a text
        /// search for one spelling misses the other.
        /// </summary>
        bool AuxCheckboxIsChecked { get; set; }
        string AuxCheckboxKey { get; set; }
        string AuxCheckBoxLabel { get; set; }
        int AuxCheckBoxAssocValue { get; set; }

        /// <summary>
        /// Each Fire method takes a trailing fireEvent flag, the same pattern IViewSpec and
        /// IValueSpec use for theirs.
        /// </summary>
        void FireDialogClosingResults(string results, bool fireEvent);
        void FireDialogButtonPressed(string label, bool fireEvent);
        void FireDialogAuxCheckboxChanged(bool isChecked, bool fireEvent);
        void FireDialogWantsTopMost(bool wantsTop, bool fireEvent);
    }
    public interface IStateApplierAction : IActionGuiCommand, IActionHandler {
        /// <summary>
        /// Takes the view spec directly, while IStateApplierSpecSystem.RunStateApplier takes an
        /// ICommBase and an applier path string.
        /// </summary>
        void RunStateApplier(IViewSpec spec, ICommContext context);
    }
    public interface IStateApplierSpecSystem : ISpecSystem {
        /// <summary>
        /// Each operation comes as a pair, with and without an ICommContext; the CreateNew methods
        /// take a full type name or a guid string and return the created object as ICommBase or
        /// IDocumentComm.
        /// </summary>
        void RunStateApplier(ICommBase spec, string applierPath, ICommContext context);
        void RunStateApplier(ICommBase target, string applierPath);
        ICommBase CreateNewCommAndRunStateApplier(string fullType, string applierPath, ICommContext context);
        ICommBase CreateNewCommAndRunStateApplier(string fullType, string applierPath);
        IDocumentComm CreateNewReferenceAndRunStateApplier(string guid, string applierPath, ICommContext context);
        IDocumentComm CreateNewReferenceAndRunStateApplier(string guid, string applierPath);
    }
    public interface ITable {
        /// <summary>
        /// Row data arrives as nested lists of untyped objects, so no cell type is checked by the
        /// compiler.
        /// </summary>
        bool DataIsFrozen { get; set; }
        void SetRowData(List<List<Object>> rowData);
    }
    public interface ITabsViewSpec : IViewSpec, ISideHierarchy, IStateApplierUser {
        bool ShowTabsAtBottom { get; set; }
        bool IsRightToLeft { get; set; }
        TabDisplayStyles TabsStyle { get; set; }
    }
    public interface ITreeItemProxy : IControlProxy {
        /// <summary>
        /// Settable, so the node a proxy wraps can be swapped after creation.
        /// </summary>
        ITreeNode Node { get; set; }
    }
    public interface ITreeNode {
        /// <summary>
        /// NodeCollection is a non-generic IList, so children come back typed as object.
        /// </summary>
        Color BackColor { get; set; }
        Color ForeColor { get; set; }
        string Text { get; set; }
        string Name { get; set; }
        string ImageKey { get; set; }
        string ToolTipText { get; set; }
        Font NodeFont { get; set; }
        bool Checked { get; set; }
        bool IsSelected { get; }
        string FullPath { get; }
        ITreeViewControl TreeViewControl { get; }
        IList NodeCollection { get; }
        bool IsExpanded { get; }
        object Tag { get; set; }
        ITreeNode Parent { get; }
        bool IsVisible { get; }
        void EnsureVisible();
        void Expand();
        void Collapse();
        /// <summary>
        /// Overload with an ignoreChildren flag; the parameterless Collapse leaves that choice to
        /// the implementer.
        /// </summary>
        void Collapse(bool ignoreChildren);
        int GetNodeCount(bool includeSubTrees);
    }
    public interface ITreeNodeViewSpec : IGuiSpec, ISideHierarchy {
        /// <summary>
        /// Its AddChildViewSpec takes a type name and a properties string, and IViewBuilder adds
        /// two ICommBase overloads, so an IViewSpec implementer must supply all three.
        /// </summary>
        bool PassEventsToActions { get; set; }
        bool DontCheckTriggers { get; set; }
        ITreeNodeViewSpec AddChildViewSpec(String viewSpecType, String properties);
    }
    public interface ITreeViewControl {
        ITreeNode SelectedNode { get; set; }
        String PathSeparator { get; set; }
        bool ShowColumnOptions { get; set; }
        bool ShowImages { get; set; }
        IList NodeCollection { get; }
        bool AllowMultiline { get; set; }
        bool FullRowSelect { get; set; }
        /// <summary>
        /// Declared on both ITreeViewControl and ITreeViewProxy, which share no base interface
        /// here; one public method with this signature satisfies both on a type implementing both.
        /// </summary>
        ITreeNode GetNewTreeNode();
    }
    public interface ITreeViewProxy : IControlProxy
    {
        ITreeNode GetNewTreeNode();
    }
    public interface IUnitsView {
        /// <summary>
        /// Quantity, Units and AcceptableUnits are all strings, so unit parsing and checks are not
        /// typed by this interface.
        /// </summary>
        string Quantity { get; set; }
        string Units { get; set; }
        string AcceptableUnits { get; set; }
        bool CalculateWithoutOffset { get; set; }
        string FormatString { get; set; }
        string FormatStringSpecial { get; set; }
    }
    public interface IValue {
        object RawValue { get; set; }
        string StringValue { get; set; }
    }
    public interface IValueRange {
        /// <summary>
        /// Declares range members as an object pair, a string pair and separate minimum and maximum
        /// values in both forms; nothing here ties them to each other.
        /// </summary>
        CBPair<object, object> RawRange { get; set; }
        CBPair<string, string> StringRange { get; set; }
        object RawMinimum { get; set; }
        object RawMaximum { get; set; }
        string MinimumAsString { get; set; }
        string MaximumAsString { get; set; }
    }
    public interface IValueRangeSpec : IValueSpec {
        /// <summary>
        /// AllowOutOfRange is only a flag here; any enforcement of the minimum and maximum is done
        /// by implementers.
        /// </summary>
        bool AllowOutOfRange { get; set; }
        object ProxyRawMinimum { get; set; }
        object ProxyRawMaximum { get; set; }
        String ProxyMinimumAsString { get; set; }
        String ProxyMaximumAsString { get; set; }
    }
    public interface IValueRangeSpec<T> : IValueRangeSpec {
        T ProxyRangeMinimum { get; set; }
        T ProxyRangeMaximum { get; set; }
    }
    public interface IValueRange<T> : IValueRange {
        CBPair<T, T> Range { get; set; }
        T RangeMinimum { get; set; }
        T RangeMaximum { get; set; }
    }
    public interface IValueRanges {
        /// <summary>
        /// Lists of range pairs, in raw and string form.
        /// </summary>
        List<CBPair<object, object>> RawRanges { get; set; }
        List<CBPair<string, string>> StringRanges { get; set; }
    }
    public interface IValueRanges<T> : IValueRanges {
        List<CBPair<T, T>> Ranges { get; set; }
    }
    public interface IValueSpec : IViewSpec, ISideHierarchy {
        /// <summary>
        /// LastRawValue is a string even though ProxyRawValue is an object.
        /// </summary>
        object ProxyRawValue { get; set; }
        string ProxyStringValue { get; set; }
        string LastRawValue { get; set; }

        void FireValueChanged(bool fireEvent);
        IValue GetValueProxy(ICommContext context);
    }
    /// <summary>
    /// Relists ISideHierarchy although IValueSpec already inherits it; C# allows the repetition and
    /// it adds nothing.
    /// </summary>
    public interface IValueSpec<T> : IValueSpec, ISideHierarchy {
        T ProxyValue { get; set; }

        T GetDataValue(ICommContext context);
        IValue<T> GetValueTProxy(ICommContext context);
    }
    public interface IValue<T> : IValue {
        /// <summary>
        /// Adds a typed Value alongside the untyped RawValue and the StringValue inherited from
        /// IValue.
        /// </summary>
        T Value { get; set; }
    }
    public interface IViewBuilder : ITreeNodeViewSpec, ISideHierarchy, IStateApplierUser {
        IViewSpec AddChildViewSpec(ICommBase data, string property, bool recurse);
        IViewSpec AddChildViewSpec(ICommBase data, bool recurse);
    }
    public interface IViewSpec : IViewBuilder {
        bool PipeVisible { get; set; }
        bool PipeExpanded { get; set; }
        bool PipeEnabled { get; set; }
        bool PipeChecked { get; set; }
        bool PipeSelected { get; set; }
        bool IsManuallyBuilt { get; set; }
        bool HandleAutoContext { get; set; }
        string Rules { get; set; }
        string RuleKeys { get; set; }
        string BuddyId { get; set; }
        string ReferenceTypeId { get; set; }
        string MethodsRun { get; set; }
        /// <summary>
        /// MethodsRun and MethodsRunAsList are both settable; the interface does not say whether
        /// setting one updates the other.
        /// </summary>
        List<string> MethodsRunAsList { get; set; }
        bool SetAutoSizeAtLayout { get; set; }
        bool AutoDarken { get; set; }
        bool IsBusy { get; set; }
        bool NeverCanBeBusy { get; set; }
        IControlProxy ControlProxy { get; set; }
        ControlTypes ControlType { get; }
        String ControlIdentifier { get; set; }
        IGuiSpecSystem SpecSystem { get; set; }
        /// <summary>
        /// Executors, Triggers and Anchors have no setter, so the reference cannot be replaced
        /// through this interface.
        /// </summary>
        List<IExecutionContainer> Executors { get; }
        List<ICommandBase> Triggers { get; }
        IContainerComm Anchors { get; }
        bool IsInitialized { get; set; }
        /// <summary>
        /// The Skip flags are declared apart from the lifecycle methods further down, and nothing
        /// in the interface links a flag to a method; any gating is done by implementers.
        /// </summary>
        bool SkipEvents { get; set; }
        bool SkipControl { get; set; }
        bool SkipInitialize { get; set; }
        bool SkipRebuild { get; set; }
        bool SkipBusy { get; set; }
        bool SkipActivate { get; set; }
        bool SkipValidation { get; set; }
        bool SkipReset { get; set; }
        bool SkipRefresh { get; set; }
        bool SkipPlay { get; set; }
        bool SkipApply { get; set; }
        bool SkipCloseOut { get; set; }
        String PropertyWatcher { get; set; }
        String PropertyWatcherEvents { get; set; }
        List<List<String>> PropertyWatcherEventsRecent { get; set; }
        IStateApplierContainer StateApplier { get; }
        Stream GetResourceAsStream();
        void AddBeforeAnchor(String name, IViewSpec spec, bool becomeAnchor, ICommContext context);
        void AddAfterAnchor(String name, IViewSpec spec, bool becomeAnchor, ICommContext context);
        void AddAnchor(string name, string path, ICommContext context);
        void AddTrigger(ICommandBase trigger, List<ICommandBase> actions);
        void AddMouseActionTrigger(MouseActions mouseType, List<ICommandBase> actions);
        void AddCheckedTrigger(List<ICommandBase> actions);
        void AddSelectedTrigger(List<ICommandBase> actions);
        void AddDoubleClickedTrigger(List<ICommandBase> actions);
        void AddDroppedTrigger(List<ICommandBase> actions);
        void FireEvent(CommandEventArgs args, bool fireEvent);
        void FireChecked(bool fireEvent);
        void FireChecked(Point screenCoords, bool fireEvent);
        void FireSelected(bool fireEvent);
        void FireDragStarted(Point screenCoords, bool fireEvent);
        void FireDragEnded(bool fireEvent);
        void FireDropped(IViewSpec from, Point screenCoords, bool fireEvent);
        void FireGuidsDropped(List<string> guids, IViewSpec from, Point screenCoords, bool fireEvent);
        void FireDoubleClicked(bool fireEvent);
        void FireDoubleClicked(Dictionary<string, object> data, bool fireEvent);
        void FireMouseAction(MouseActions mouseType, Dictionary<string, object> data, bool fireEvent);
        void FireKeyStrokeAction(KeyStrokeActions keyStrokeType, Dictionary<string, object> data, bool fireEvent);
        void FireShowObjectTasks(IViewSpec from, string guid, CBPair<double, double> coordinates, bool fireEvent);
        bool IsSuspended(ICommContext context);
        /// <summary>
        /// Lifecycle methods take the context first and the recurse flag second.
        /// </summary>
        void Rebuild(ICommContext context, bool recurse);
        void InitializeControl(ICommContext context, bool recurse);
        void ApplyValues(ICommContext context, bool recurse);
        void RefreshValues(ICommContext context, bool recurse);
        void ValidateValues(ICommContext context, bool recurse);
        void Activate(ICommContext context, bool recurse);
        void Reset(ICommContext context, bool recurse);
        void MinimalReset(ICommContext context, bool recurse);
        void PerformLayout(ICommContext context, bool recurse);
        void PreLayout(ICommContext context, bool recurse);
        void InnerDoLayout(ICommContext context, bool recurse);
        void PostLayout(ICommContext context, bool recurse);
        void DetachEvents(ICommContext context, bool recurse);
        void AttachEvents(ICommContext context, bool recurse);
        void ReadyForUserInput(ICommContext context, bool recurse);
        bool GetIsReadyForUserInput();
        void SuspendGuiUpdates(ICommContext context);
        /// <summary>
        /// The bool overloads of SuspendGuiUpdates and ResumeGuiUpdates put recurse before context,
        /// the reverse of the lifecycle methods, so positional calls must follow each signature.
        /// </summary>
        void SuspendGuiUpdates(bool recurse, ICommContext context);
        void ResumeGuiUpdates(ICommContext context);
        void ResumeGuiUpdates(bool recurse, ICommContext context);
        string GetAnalysisDetail(ICommContext context);
        void PrepareForCloseOut(ICommContext context);
        void RedoAll(ICommContext context, bool recurse);
        void RebuildControls(ICommContext context, bool recurse);
        List<ICommBase> GetData(ICommContext context);
        bool CanRemoveProxy();
        void DoIntermediateUpdates(ICommContext context, bool recurse);
        /// <summary>
        /// Start and End are declared as a pair; the interface itself does not check that calls are
        /// matched.
        /// </summary>
        void StartBlockOperation(ICommContext context, bool recurse);
        void EndBlockOperation(ICommContext context, bool recurse);
    }
    public interface IWindowUpdate {
        /// <summary>
        /// StopUpdates returns a bool while BeginUpdates returns nothing.
        /// </summary>
        bool StopUpdates();
        void BeginUpdates();
    }
}

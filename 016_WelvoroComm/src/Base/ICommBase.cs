/*
 * Defines the shared contract for every node in a tree of named objects. Each node has a container
 * parent, can read and write properties or atom-held values by name, and can save, load, duplicate
 * and merge itself. State goes out through GetState into a StateBuilder filtered by StateTypes,
 * and comes back in through SetState or SetStateMap. An IReporter carries progress and an
 * ICommContext is passed to most operations. Duplication and merging each have a matching
 * post-step hook that receives the source object.
 */
#region "Using Declarations"

    using System;
    using System.Collections.Generic;
    using System.Text;
    using Welvoro.Comm.Context;
    using Welvoro.Comm.Commands;
    using Welvoro.Comm.Containers;
    using Welvoro.Comm.Extensions;
    using Welvoro.Comm.Utils;
#endregion

namespace Welvoro.Comm.Base
{
    #region Delegates
    /// <summary>
    /// Old and new values are passed as object, so value-type properties arrive boxed; a handler
    /// must compare them with Equals, because == on two boxed objects compares references.
    /// </summary>
    public delegate void PropertyChangeHandler(ICommBase comm, string name, object oldValue, object newValue);
    public delegate void MethodProfilePacket(CommMethodProfilePacket packet);
    #endregion

    /// <summary>
    /// Inheriting ICloneable means implementers also provide Clone, which returns object, whereas
    /// the Duplicate overloads below return ICommBase.
    /// </summary>
    public interface ICommBase : ICloneable, IName
    {
        String State { get; set; }
        Dictionary<string, object> StateMap { get; set; }

        String Name { get; set; }
        string Description { get; set; }
        /// <summary>
        /// Parent has no setter on this interface, so a caller that holds only ICommBase cannot
        /// assign it through the property.
        /// </summary>
        IContainerComm Parent { get; }

        object Tag { get; set; }

        String Type { get; set; }
        string ObjectType { get; }
        string FullType { get; }

        string ValidNameRegex { get; }

        bool IsClosingOut { get; }
        string MatchablePropertyNames { get; }
        bool HasBeenDisarmed { get; }
        IContainerComm AsContainer { get; }
        IAtomComm AsAtom { get; }
        ICommContext CurrentContext { get; set; }
        string SupportedEventChainGroups { get; set; }

        event PropertyChangeHandler PropertyChange;

        object GetPropertyOrAtomValue( string name );
        object GetPropertyOrAtomValue( string name, bool asString );
        /// <summary>
        /// This overload returns the value and also reports, through out parameters, its Type and
        /// the IAtomComm found for the name, all in one lookup. The shorter overloads return only
        /// the value.
        /// </summary>
        object GetPropertyOrAtomValue( string name, bool asString, out Type type, out IAtomComm atom );
        void SetPropertyOrAtomValue( string name, object value );
        bool IsPropertyAnAtom( string name );
        bool IsValidObjectName( string name );
        void ResetName();
        void NotifyContainerChange( String change, object info );
        List<CBPair<string, object>> GetNamesAndValues();
        IContainerComm GetNextCommParentByType( string ofType );
        T GetNextParentByType<T>() where T : IContainerComm;
        List<string> GetNames();
        string GetValuesString(String names, ICommContext context);
        ICommBase GetChildByName(string name);
        ICommBase GetChildByIndex(int index);
        void ForceParentAssignment(IContainerComm parent);

        string GetRelativePath(ICommBase other, ICommContext context);

        IGuidComm GetParentGuid();
        string GetCurrentNamePath();

        T GetCommParent<T>() where T : ICommBase;
        List<IContainerComm> GetParents();

        int GetIndexInParent();
        void RemoveFromParent();
        void CloseOut(ICommContext context);
        IContainerComm GetCommParentByName( string name );

        /// <summary>
        /// T is constrained to ICommBase, so the requested type must be ICommBase or derive from
        /// it.
        /// </summary>
        T FindObject<T>( string path, ICommContext context ) where T : ICommBase;

        /// <summary>
        /// ParseField selects its processing with ParseTypes, from NoParsing through the script and
        /// template modes, each with or without new lines.
        /// </summary>
        String ParseField(String fieldName, ParseTypes parseType, ICommContext context);
        void Invalidate();

        /// <summary>
        /// SetStateMap takes the state as a name-to-object dictionary, while SetState takes only
        /// the StateBuilder. GetState fills a StateBuilder and takes a StateTypes flag set, so one
        /// call can request several categories, for example Storage | Document.
        /// </summary>
        void SetStateMap(StateBuilder builder, Dictionary<string, object> state, IReporter reporter, ICommContext context);
        void SetState( StateBuilder builder, IReporter reporter, ICommContext context);
        void GetState(StateBuilder builder, StateTypes types, IReporter reporter, ICommContext context);

        List<string> GetPropertyGroups( ICommContext context);
        List<string> GetPropertiesInGroup( string group, ICommContext context);

        /// <summary>
        /// SetProperty and GetProperty work with object values, and GetPropertyType returns the
        /// Type a caller can convert to before setting.
        /// </summary>
        void SetProperty( string name, object value );
        object GetProperty( string name );
        Type GetPropertyType(string name);

        string GetProperFieldName(String fieldName);
        string GetProperShortFieldName(string fieldName);
        bool HasFieldName(string fieldName);
        bool CanFieldNameBeProper(string fieldName);

        void SaveComm( string filename );
        void LoadComm( string filename );

        bool IsOfType( string type );

        string GetDebugTreeDisplay(Dictionary<string, object> data, ICommContext context);
        Dictionary<string, object> QueryForInfo(Dictionary<string, object> data, ICommContext context);

        bool CanUpdateProperty( string propertyName );
        bool CanBeUsedInSearchResult(ICommContext context);
        Dictionary<string, List<string>> GetAvailableMethods( string group );
        Dictionary<string, List<string>> GetAvailableMethods();
        List<CBPair<Type, string>> GetAvailableMethodArgs(string methodName);

        void InstallChainHandlersForGroup(List<string> groups, ICommContext context);
        void InstallChainHandlerForGroup(string group, ICommContext context);
        void UninstallChainHandlersForGroup(List<string> groups, ICommContext context);
        void UninstallChainHandlerForGroup(string group, ICommContext context);
        void AddChainedEventHandler(string group, EventChainHandlerDlgt<IEventChainArgs> fcn, ICommContext context);
        void RemoveChainedEventHandler(string group, EventChainHandlerDlgt<IEventChainArgs> fcn, ICommContext context);

        void VirtualRemoveFromParent( string data, ICommContext context );

        List<FieldInfoPacket> GetAllFieldsAndType();
        List<FieldInfoPacket> GetLocalFieldsAndType();
        List<FieldInfoPacket> GetLocalFieldsAndType(StateTypes type);

        string Tr(string text, ICommContext context);
        void RaiseException(Exception exception);

        bool IsDescendentOf( IContainerComm obj );

        bool CanMergeProperty(string name, ICommContext context);

        /// <summary>
        /// The short Duplicate forms take only a name or only a context. The longer forms add a
        /// target parent and an info-record container, and the V1, limited and shallow variants
        /// also take an IReporter. DuplicateLimited adds a list of names, and DuplicateDirect takes
        /// DuplicationTypes and an info dictionary instead of a name.
        /// </summary>
        ICommBase Duplicate(string name);
        ICommBase Duplicate(ICommContext context);
        ICommBase Duplicate(string name, IContainerComm parent, IContainerComm infoRec, ICommContext context);
        ICommBase DuplicateV1(string name, IContainerComm parent, IContainerComm infoRec, IReporter reporter, ICommContext context);
        ICommBase DuplicateV1(string name, ICommContext context);
        ICommBase DuplicateDirect(IContainerComm parent, IContainerComm infoRec, DuplicationTypes dupType, Dictionary<string, object> info, ICommContext context);
        ICommBase DuplicateLimited(String name, IContainerComm parent, IContainerComm infoRec, List<string> names, IReporter reporter, ICommContext context);
        ICommBase DuplicateShallow(String name, IContainerComm parent, IContainerComm infoRec, IReporter reporter, ICommContext context);
        ICommBase GetDefaultCopy(bool includeChildren, IContainerComm recInfo, ICommContext context);

        /// <summary>
        /// DuplicateStatusInformer receives the original and the copy together with the
        /// DuplicationTypes and DuplicationStatus values, the same pair that PostDuplicate takes.
        /// </summary>
        void DuplicateStatusInformer(ICommBase orig, ICommBase copy, DuplicationTypes dupType, DuplicationStatus status, Dictionary<string, object> info, ICommContext context);
        /// <summary>
        /// MergeTypes is a flag set, so options combine; for example, DontIncludeEmpty |
        /// RemoveUnmatchedChildren is 9. The excluded and required name lists sit beside flags such
        /// as DoOnlyRequired and RemoveExcludedChildren. This overload also takes a root object
        /// ahead of the source.
        /// </summary>
        void MergeWith(ICommBase root, ICommBase comm, MergeTypes mergeType, List<string> excluded, List<string> required, IContainerComm recInfo, ICommContext context);
        void MergeWith(ICommBase comm, MergeTypes mergeType, List<string> excluded, List<string> required, IContainerComm recInfo, ICommContext context);
        void MergeProperty(string propertyName, ICommBase comm, MergeTypes mergeType, ICommContext context);
        void MergePropertyOrAtomValue(string propertyName, ICommBase comm, MergeTypes mergeType, ICommContext context);

        /// <summary>
        /// PostMergeProperties, PostDuplicate and PostContruct are named after the step they
        /// follow; the first two take the source object as an argument.
        /// </summary>
        void PostMergeProperties(ICommBase from, MergeTypes mergeType, ICommContext context);
        void PostDuplicate( ICommBase from, DuplicationTypes dupType, DuplicationStatus status, IReporter reporter, ICommContext context );
        void PostContruct(ICommContext context);

        string ToHTMLQuickSummary(ICommContext context);
        StringBuilder GetStatusInformation(Dictionary<string, object> info, ICommContext context);

        /// <summary>
        /// CopyAllPropertiesTo takes its target as an argument and returns void, unlike the
        /// Duplicate family, which returns a new ICommBase.
        /// </summary>
        void CopyAllPropertiesTo( ICommBase other, bool recurseChildren, DuplicationTypes dupType, ICommContext context );
    }
}

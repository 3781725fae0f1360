/*
 * Extends the node contract to nodes that hold children. Children are reached by position or name
 * through indexers, by enumeration, or by generic lookups filtered by type, name or name-value
 * pairs with optional recursion. AddChild and RemoveChild events are declared alongside the add
 * and remove methods, together with name reservation, state-driven child creation and merge hooks
 * for children.
 */
namespace Welvoro.Comm.Base
{
    using System;
    using System.Collections.Generic;
    using System.Security.Permissions;
    using Welvoro.Comm.Base;
    using Welvoro.Comm.Commands;
    using Welvoro.Comm.Containers;
    using Welvoro.Comm.Context;
    using Welvoro.Comm.Extensions;
    using Welvoro.Comm.Utils;

    #region Delegates
    public delegate void RemoveChildHandler(ICommBase comm);
    #endregion

    /// <summary>
    /// Implementing IEnumerable&lt;ICommBase&gt; lets a container be used directly in foreach and
    /// LINQ over ICommBase items.
    /// </summary>
    public interface IContainerComm : ICommBase, ICloneable, IEnumerable<ICommBase>
    {        
        /// <summary>
        /// The two indexers work by position and by name, and both have getters and setters.
        /// </summary>
        ICommBase this[int index] { get; set; }
        ICommBase this[string index] { get; set; }
        
        #region Public Properties

            List<ICommBase> Children { get; }
            
            String DatabaseOnlyFields { get; set; }
            
            /// <summary>
            /// Count is int while TotalChildren is long; GetTotalNumberChildren also returns Int64
            /// and additionally takes a context.
            /// </summary>
            int Count { get; }
            string Path { get; }
            
            long TotalChildren { get; }

            bool DisableSearchingAnyContents { get; set; }
            
            bool CanCreateChildAutomatically { get; set; }

            bool ContainerNotStoredInDB { get; set; }

        #endregion Public Properties

        #region Events
            event AddChildHandler AddChild;
            event RemoveChildHandler RemoveChild;
        #endregion Events

        #region Public Methods

                /// <summary>
                /// There are four add paths: with an explicit name, from the item alone, at an
                /// insertion index, and Insert, which takes both a name and an index.
                /// </summary>
                void Add(String name, ICommBase item);
                void Add(ICommBase item);
                void Add(ICommBase item, int insertAt);
                void Insert(String name, int index, ICommBase itemComm);

                void ClearAll();
                /// <summary>
                /// Removal works by object or by name. CanRemoveObject and CanRemoveChild mirror
                /// those two forms, and CanRemoveChildAt adds a check by position.
                /// </summary>
                void Remove(ICommBase itemComm);
                void Remove(String commName);
                bool Contains(String commName);

                /// <summary>
                /// SetFieldValue and GetFieldValue are generic over T with no constraint, so any
                /// type, including value types, can be passed.
                /// </summary>
                void SetFieldValue<T>(String name, T value) ;
                T GetFieldValue<T>(String name);

                double GetQuantityValue(string name, string units);

                bool IsPropertyAnAtom(string property, ICommContext context);
                IAtomComm GetPropertyAtom(string property, ICommContext context);
                String GetFormattedPropertyValue(string property, ICommContext context);
                List<object> GetPropertyValues(List<string> properties, ICommContext context);
                List<Type> GetPropertyTypes(List<string> properties, ICommContext context);
                Type GetPropertyType(string property, ICommContext context);
                
                List<ICommBase> GetCommChildrenByNameValue(string byName, object byVal, bool recurse);
                List<ICommBase> GetCommChildrenByNamesValues(List<string> byNames, List<object> byVals, bool recurse);
                List<ICommBase> GetCommChildrenByType( string ofType, bool recurse );

                /// <summary>
                /// ReserveName returns a bool and is paired with UnreserveName and with
                /// ApplyReserved, which takes a name together with a child.
                /// </summary>
                string GetNextAvailableName(string name);
                bool ReserveName(string name);
                void UnreserveName(string name);

                void ApplyReserved(string name, ICommBase child);
                
                /// <summary>
                /// The second overload adds an overwrite argument that the first omits.
                /// </summary>
                void LoadCommAsChild( string filename, bool skipTopNode, ICommContext context);
                void LoadCommAsChild( string filename, bool skipTopNode, bool overwrite, ICommContext context);
                
                List<ICommBase> Splice( String splice );
                
                /// <summary>
                /// Clear&lt;T&gt; and the generic child lookups constrain T to ICommBase, while
                /// GetCommChildContainers&lt;T&gt; constrains it to IContainerComm.
                /// </summary>
                void Clear<T>() where T : ICommBase;
                List<T> GetCommChildrenByName<T>( string name, bool recurse ) where T : ICommBase;
                List<T> GetCommChildrenByNameValue<T>(string byName, object byVal, bool recurse) where T : ICommBase;
                List<T> GetCommChildrenByNamesValues<T>(List<string> byNames, List<object> byVals, bool recurse) where T : ICommBase;

                T GetCommChildByName<T>( string name, bool recurse ) where T : ICommBase;

                /// <summary>
                /// recurse defaults to false. C# fills optional arguments at the call site, so a
                /// change to the default reaches callers only after they are recompiled.
                /// </summary>
                List<T> GetCommChildren<T>(bool recurse = false) where T : ICommBase;
                List<T> GetCommChildContainers<T>() where T : IContainerComm;

                Int64 GetTotalNumberChildren(ICommContext context);

                /// <summary>
                /// UpdateProgress passes start, value and length as long alongside the IReporter.
                /// </summary>
                void UpdateProgress(IReporter reporter, long start, long value, long length, ICommContext context);

                int GetChildIndex(string name);
                bool HasChild(string name);
                bool CanAddObject(ICommBase itemComm);
                bool CanRemoveChild(string name);
                bool CanRemoveChildAt(int index);
                bool CanRemoveObject(ICommBase itemComm);

                void VirtualAddChild(string vertParent, ICommContext context);
                ICommBase AddChildFromState( string state, ICommContext context );

                void PostMergeChildren(ICommBase from, DuplicationTypes dupType, DuplicationStatus status, IReporter reporter, ICommContext context);
                void PostMergeChild(ICommBase from, String childName, bool isNew, ICommContext context);
        #endregion
    }
}

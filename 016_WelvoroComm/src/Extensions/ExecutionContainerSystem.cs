/*
 * Dispatches objects to child execution containers and caches which run result answered a request.
 * Play first checks whether any child container of type T can run the object's type, and this
 * answer is memoized. It then looks for a cached run under a key built from the cache key, the
 * originator and the object, and compares the stored values against the object's cache pivot. On a
 * hit, the stored run goes into the context as CurrentRun; otherwise each child that can run the
 * type receives a PlayExecutionContainer command. When a child reports ExecutionContainerFinished,
 * HandleCommandEvent loads the run into CurrentRun, and processRun records its GUID and pivot
 * values in the nested "Cache" container. Both sides read OriginatingActor and CacheKey from the
 * context, so these must be set before Play for caching to apply.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing.Design;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Utils;
using System.Linq;

namespace Welvoro.Comm.Extensions
{
    [CategoryOrder("Display", 3)]
    [CategoryOrder("ExecutionContainerSystem", 2)]
    [CategoryOrder("Miscellaneous", 1)]
    [Serializable]
    public class ExecutionContainerSystem: SpecSystem, IExecutionContainerSystem
    {
        /// <summary>
        /// Memo of CanPlayType answers, keyed by the container type's full name and the object type
        /// joined with '|'.
        /// </summary>
        protected Dictionary<String, bool> m_registeredTypes;
        protected Dictionary<String, bool> m_objectCacheStatus;
        /// <summary>
        /// Run results by GUID, used only through AddGuidToCache, GetCachedResultForGuid and
        /// ClearCacheForGuid, and separate from the nested Cache container.
        /// </summary>
        protected Dictionary<String, IRunResultComm> m_guidRunCache;
        protected StateApplierContainer m_cache;

        public ExecutionContainerSystem()
        {
            m_registeredTypes = new Dictionary<string, bool>();
            m_guidRunCache = new Dictionary<String, IRunResultComm>();
            m_objectCacheStatus = new Dictionary<string, bool>();
            // Root of the nested result cache: CacheObject builds one child container per dotted
            // key segment beneath it.
            m_cache = new StateApplierContainer();
            m_cache.Name = "Cache";
            Add(m_cache);
        }

        public virtual void AddGuidToCache(String guid, IRunResultComm result)
        {
            // Overwrites any result already stored for the same GUID.
            m_guidRunCache[guid] = result;
        }

        public virtual IRunResultComm GetCachedResultForGuid(String guid)
        {
            if (m_guidRunCache.ContainsKey(guid))
            {
                return m_guidRunCache[guid];
            }
            return null;
        }

        public virtual void ClearCacheForGuid(String guid)
        {
            if (m_guidRunCache.ContainsKey(guid))
            {
                m_guidRunCache.Remove(guid);
            }
        }

        public override void InitializeSystem(ICommContext context)
        {
            base.InitializeSystem(context);
        }

        public virtual bool CanPlayType<T>(String type) where T : IExecutionContainer
        {
            // The memo key includes T, so CanPlayType<IExecutionContainer>("x") and the same call
            // with a narrower T are answered and stored separately.
            String registeredKey = typeof(T).FullName + "|" + type;
            if (m_registeredTypes.ContainsKey(registeredKey))
            {
                return m_registeredTypes[registeredKey];
            }

            List<T> executionContainers = GetExecutionContainers<T>();
            bool result = false;
            if (executionContainers != null && executionContainers.Count > 0)
            {
                foreach (T executionContainer in executionContainers)
                {
                    if (executionContainer.CanRunType(type))
                    {
                        result = true;
                        break;
                    }
                }
            }
            // The answer is stored even when false and returned on later calls without checking
            // the containers again, so containers added or changed afterwards do not alter it.
            m_registeredTypes[registeredKey] = result;
            return result;
        }

        [LaunchableMethod( "ExecutionContainer")]
        public virtual bool CanPlayType(String type)
        {
            return CanPlayType<IExecutionContainer>(type);
        }

        [LaunchableMethod("ExecutionContainer")]
        public virtual void Play<T>(ICommBase obj, ICommContext context) where T: IExecutionContainer
        {
            // Without an OriginatingActor, both cache branches are skipped and the object goes
            // straight to the containers.
            IGuidComm originator = (IGuidComm) context.GetObject("OriginatingActor");
            // A missing CacheKey counts as "Auto".
            String cacheKey = context.HasDataItem( "CacheKey" ) ? (String) context.GetDataItem("CacheKey") : "Auto";

            bool result = false;
            if (CanPlayType<T>(obj.FullType))
            {
                IRunResultComm run = null;

                // First lookup uses a key specific to this originator and object, laid out as
                // cacheKey.originatorType.objectType.originatorGuid.objectGuid, the same layout
                // processRun writes. It hits only when every pivot pair from the object matches
                // the stored values.
                if (originator != null && obj is IGuidComm && HasCachedObject( buildCacheString( 
                    cacheKey,
                    originator.FullType,
                    obj.FullType,
                    originator.GUID,
                    ((IGuidComm)obj).GUID), ((IGuidComm)obj).GetCachePivot( context ) ))
                {
                     String guid = GetCachedObject( buildCacheString( 
                        cacheKey,
                        originator.FullType,
                         obj.FullType, 
                        originator.GUID,
                        ( (IGuidComm) obj ).GUID));
                     // On a hit no container runs: the stored run GUID is resolved and placed in
                     // the context as CurrentRun, which getArgs then reports.
                     run = context.CurrentApplication.FindObject<IRunResultComm>(guid, context);
                     context.AddObjectItem( "CurrentRun", run );
                     result = true;
                }
                // this assumes that only one expression container handles an obj type.
                else if (cacheKey != "Manual" && originator != null && obj is IGuidComm && HasCachedObject( buildCacheString( 
                    cacheKey, 
                    "NonSpecific", 
                    obj.FullType, 
                    originator.FullType,
                    "NonSpecific" 
                    ), ((IGuidComm)obj).GetCachePivot( context ) ))
                {
                    // Second lookup, skipped when CacheKey is "Manual", uses a key with
                    // "NonSpecific" in place of the originator type and the object GUID, and the
                    // originator's type in the fourth position.
                    String guid = GetCachedObject( buildCacheString( 
                        cacheKey, 
                        "NonSpecific", 
                        obj.FullType, 
                        originator.FullType,
                        "NonSpecific" ) );
                    run = context.CurrentApplication.FindObject<IRunResultComm>(guid, context);
                    context.AddObjectItem( "CurrentRun", run );
                    result = true;
                }
                else
                {
                    // With no cache hit, every child container that can run the object's type gets
                    // its own PlayExecutionContainer command, not just the first one.
                    List<T> executionContainers = GetExecutionContainers<T>();
                   
                    if (executionContainers != null && executionContainers.Count > 0)
                    {
                        foreach (T executionContainer in executionContainers)
                        {
                            if (executionContainer.CanRunType(obj.FullType))
                            {
                                Dictionary<String, Object> data = new Dictionary<string, object>();
                                data["ForObjectType"] = obj.FullType;
                                if (obj is IGuidComm)
                                {
                                    // ForObjectType is always set, while ForObjectId is set only
                                    // for objects that carry a GUID.
                                    data["ForObjectId"] = ((IGuidComm)obj).GUID;
                                }
                                CommandEventArgs args = new CommandEventArgs("PlayExecutionContainer", this, context, data);
                                executionContainer.Run(this, args);
                                result = true;
                            }
                        }
                    }
                }
            }
            // ExecutionRunFinished is raised only after a cache hit or when at least one container
            // was started; an object that no container can run raises nothing.
            if (result)
            {
                RaiseEvent(this, getArgs( context ));
            }
        }

        [LaunchableMethod("ExecutionContainerSystem")]
        public virtual void Play(ICommBase obj, ICommContext context)
        {
            Play<IExecutionContainer>(obj, context);
        }

        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            if (args.CommandName == "ExecutionContainerFinished")
            {
                // Only finish events from this system's own children that have at least one run
                // are handled.
                if (this.Contains(sender))
                {
                    if (sender is IExecutionContainer)
                    {
                        if (((IExecutionContainer) sender).Runs.Count > 0)
                        {
                            // this is setting the current runs result in the context
                            // on the global level.
                            IRunResultComm obj = args.Context.CurrentApplication.FindObject<IRunResultComm>((String) args.Data["Run"], args.Context );
                            // CurrentRun is set even when the GUID in Data["Run"] resolves to
                            // nothing; caching happens only for a run that was found.
                            args.Context.AddObjectItem( "CurrentRun", obj );
                            if (obj != null)
                            {
                                processRun(obj, args);
                            }
                        }
                    }
                }
            }
        }

        protected virtual void processRun( IRunResultComm run, CommandEventArgs args )
        {
            String objGuid = run.ForObjectId;
            IGuidComm obj = args.Context.CurrentApplication.FindObject<IGuidComm>(objGuid, args.Context);
            String forObjectType = (String)args.Data["ForObjectType"];

            IGuidComm originator = (IGuidComm)args.Context.GetObject("OriginatingActor");
            // Without an OriginatingActor in the context, the run is not cached.
            if (originator == null)
            {
                return;
            }

            // firstly build local cache

            String originatorType = originator.FullType;
            String originatorId = originator.GUID;            
            List<CBPair<String, String>> properties = obj.GetCachePivot( args.Context );
            String cacheKey = args.Context.HasDataItem( "CacheKey" ) ? (String) args.Context.GetDataItem("CacheKey") : "Auto";

            // With the automatic key, when the originator is the run's own object, the key is
            // taken from the object named by OriginatingTargetId, if the context has one.
            if ( cacheKey == "Auto" )
            {
                if ( originatorId == objGuid )
                {
                    if ( args.Context.HasDataItem( "OriginatingTargetId" ) )
                    {
                        cacheKey = args.Context.CurrentApplication.FindObject<IGuidComm>( (string) args.Context.GetDataItem( "OriginatingTargetId" ), args.Context ).GetCacheKey(args.Context);
                    }

                }
            }
            // An entry whose pivot values all still match is left alone. Otherwise the run GUID
            // and the current pivot values are written, overwriting that key's old values.
            if (!HasCachedObject( buildCacheString( cacheKey,
                    originatorType,
                    forObjectType,
                    originatorId,
                    objGuid ),
                    properties ))
            {
                CacheObject( buildCacheString( cacheKey,
                    originatorType,
                    forObjectType,
                    originatorId,
                    objGuid ), run.GUID, properties );
            }
        }

        protected virtual String buildCacheString(String cacheKey, String data1, String data2, String data3, String data4)
        {
            // Parts are joined with '.', and CacheObject splits on '.' to build one nested
            // container per part; every part except cacheKey passes through ReplacePeriods first.
            // Five parts give five nesting levels under Cache.
            return StringUtilities.JoinByString(new List<string>() { cacheKey,
                    StringUtilities.ReplacePeriods( data1 ),
                    StringUtilities.ReplacePeriods( data2 ),
                    StringUtilities.ReplacePeriods( data3 ),
                    StringUtilities.ReplacePeriods( data4 ) }, ".");
        }

        public List<T> GetExecutionContainers<T>() where T : IExecutionContainer
        {
            return GetCommChildren<T>(false);
        }

        protected virtual CommandEventArgs getArgs(ICommContext context)
        {
            Dictionary<String, Object> data = new Dictionary<string, object>();
            ICommBase obj = context.GetObject( "CurrentRun" );
            // Without a run in CurrentRun, the event carries an empty data dictionary.
            if (obj != null && obj is IRunResultComm)
            {
                IRunResultComm run = (IRunResultComm)obj;
                data["LastResultSuccessfull"] = run.ResultSuccessfull.ToString();
                data["LastResult"] = run.GUID;
                data["LastRunExpression"] = run.ExpressionString;
            }
            return new CommandEventArgs("ExecutionRunFinished", this, context, data, "", CommandMode.Targeted);

        }
        
        public virtual bool HasCachedObject(String cacheKey, List<CBPair<String, String>> props)
        {
            // The container is fetched with the whole dotted key, and a missing entry means no
            // hit. An empty pivot list matches any existing entry.
            StateApplierContainer container = (StateApplierContainer) m_cache[cacheKey];
            if (container != null)
            {
                foreach (CBPair<String, String> prop in props)
                {
                    String propName = prop.First;
                    if (!container.Contains(propName))
                    {
                        return false;
                    } 
                    
                    // Values are compared as strings, so a stored "1" against a current "2" counts
                    // as a miss.
                    if (((StateApplierProperty) container[propName]).PropertyValue != prop.Second)
                    {
                        return false;
                    }
                }
                return true;
            }
            return false; 
        }

        public virtual String GetCachedObject(String cacheKey)
        {
            // Reads the ResultId property that CacheObject stored under the same key; Play calls
            // this only after HasCachedObject has found that key.
            return ( (StateApplierProperty) m_cache[ cacheKey + ".ResultId" ] ).PropertyValue;
        }

        public virtual void CacheObject(String cacheKey, String key, List<CBPair<String, String>> props)
        {
            List<String> levels = StringUtilities.SplitByString(cacheKey, ".");
            StateApplierContainer container = m_cache;
            // Missing levels are created on the way down, so writing "Auto.A.B.C.D" into an empty
            // cache makes containers Auto, A, B, C and D, each inside the previous one.
            foreach (String level in levels)
            {
                if (!container.Contains(level))
                {
                    StateApplierContainer newContainer = new StateApplierContainer();
                    newContainer.Name = level;
                    container.Add(newContainer);
                }
                container = (StateApplierContainer) container[level];
            }

            StateApplierProperty resultIdProperty = null;

            // ResultId and each pivot property are reused when present and created otherwise, so
            // storing the same key again overwrites values in place. A pivot name repeated in the
            // list keeps its last value.
            if (container.Contains("ResultId"))
            {
                resultIdProperty = (StateApplierProperty)container["ResultId"];
            }
            else
            {
                resultIdProperty = new StateApplierProperty();
                resultIdProperty.Name = "ResultId";
                resultIdProperty.PropertyName = "ResultId";
                container.Add(resultIdProperty);
            }
            resultIdProperty.PropertyValue = key;

            foreach (CBPair<String, String> item in props)
            {
                StateApplierProperty prop = null;

                if (container.Contains(item.First))
                {
                    prop = (StateApplierProperty)container[item.First];
                }
                else
                {
                    prop = new StateApplierProperty();
                    prop.Name = item.First;
                    prop.PropertyName = item.First;
                    container.Add(prop);
                }
                prop.PropertyValue = item.Second;
            }
        }
    }
}

/*
 * Turns type-name strings into comm instances and Type objects, and inspects or converts comm
 * types through reflection. Names are resolved through three static maps before ordinary type
 * lookup: labels, overrides and best-instance entries. Lookup then searches a registered assembly
 * list, and GetComm also tries creation handlers added through AddFactory. The reflection helpers
 * work only on public methods marked with LaunchableMethodAttribute, and RunMethod calls a method
 * chosen by name and the runtime types of its arguments. ConvertToComm recursively wraps plain
 * .NET values into atom or container comms.
 */
using System;
using System.IO;
using System.Reflection;
using System.Collections.Generic;
using System.Linq;
using System.ComponentModel;
using System.Text;

using Welvoro.Comm.Context;
using Welvoro.Comm.Base;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Base
{
	/// <summary>
	/// A factory to help ease the creation and modification of ICommBase objects.
	/// </summary>
	public static class CommFactory
	{
		/// <summary>
		/// Created on the first AddFactory call; while it is null no handlers are registered, and
		/// GetComm checks for that before looping.
		/// </summary>
		static private List<CreateCommHandler> m_factoryHandlers;
		static private Dictionary<string, List<Type>> m_assemblyTypes = new Dictionary<string, List<Type>>();
		static private List<Assembly> m_assemblies = new List<Assembly>();
		
		/// <summary>
		/// Memoizes IsOfType results keyed by the type and the name left after label and override
		/// resolution; entries are never removed.
		/// </summary>
		static private Dictionary<CBPair<Type, string>, bool> s_isOfTypeCache = new Dictionary<CBPair<Type, string>,bool>();
		/// <summary>
		/// Alias name to another type string; GetComm, GetCommType and IsOfType all follow it
		/// recursively.
		/// </summary>
		static private Dictionary<string, string> s_globalTypeLabels = new Dictionary<string, string>();
		static private Dictionary<string, string> s_globalTypeOverrides = new Dictionary<string, string>();
		static private Dictionary<string, string> s_globalBestInstanceForInterface = new Dictionary<string, string>();

		/// <summary>
		/// The executing assembly is always searched first; GetEntryAssembly can return null, for
		/// example under an unmanaged host, and the Contains check avoids a second entry when this
		/// library is itself the entry assembly.
		/// </summary>
		static CommFactory()
		{
			m_assemblies.Add(Assembly.GetExecutingAssembly());

			if( Assembly.GetEntryAssembly() != null && !m_assemblies.Contains(Assembly.GetEntryAssembly()) )
				m_assemblies.Add(Assembly.GetEntryAssembly());
		}

		/// <summary>
		/// Allows the addition of a handler that is called to create ICommBase derivatives.
		/// </summary>
		/// <param name="handler">The additional handler.</param>
		static public void AddFactory(CreateCommHandler handler, Assembly assembly)
		{
			if( m_factoryHandlers == null )
				m_factoryHandlers = new List<CreateCommHandler>();

			// Each assembly is listed once, but the handler is appended on every call, so
			// registering the same handler twice makes it run twice.
			if( !m_assemblies.Contains(assembly) )
				m_assemblies.Add(assembly);

			m_factoryHandlers.Add(handler);
		}

		static public List<Assembly> GetAssemblies()
		{
			// Returns a copy so callers cannot change the registered search list.
			return new List<Assembly>(m_assemblies);
		}

		static public void AddGlobalLabel(string name, string type)
		{
			// Indexer assignment replaces an existing mapping for the same name instead of
			// throwing.
			s_globalTypeLabels[name] = type;
		}

		static public void AddBestInstanceForInteface(string name, string type)
		{
			s_globalBestInstanceForInterface[name] = type;
		}

		static public void AddGlobalOverride(string typeOriginal, string typeNew)
		{
			s_globalTypeOverrides[typeOriginal] = typeNew;
		}

		static public Dictionary<string, string> GetGlobalLabelInfo()
		{
			return new Dictionary<string, string>(s_globalTypeLabels);
		}

		static public Dictionary<string, string> GetGlobalOverrideInfo()
		{
			return new Dictionary<string, string>(s_globalTypeOverrides);
		}
		
		/// <summary>
		/// Calls internal and external factories to generate an appropriate ICommBase within the namespace 
		/// </summary>
		static public ICommBase GetComm(string type)
		{
			object comm = null;

			// Maps are tried in the order labels, overrides, best instance, each by recursing on
			// the mapped string, so chains are followed: with label "A"→"B" and override "B"→"C",
			// GetComm("A") calls GetComm("B"), which calls GetComm("C").
			if( s_globalTypeLabels.ContainsKey(type) )
				return GetComm(s_globalTypeLabels[type]);

			if( s_globalTypeOverrides.ContainsKey(type) )
				return GetComm(s_globalTypeOverrides[type]);

			if( s_globalBestInstanceForInterface.ContainsKey(type) )
				return GetComm(s_globalBestInstanceForInterface[type]);

			// Without an assembly-qualified name, Type.GetType searches only the calling assembly
			// and the core library; a type found there is built through its public parameterless
			// constructor, and the ?. gives null when it has none.
			Type t = System.Type.GetType(type);
			if( t != null )
				comm = t.GetConstructor(Type.EmptyTypes)?.Invoke(null);
			else if( m_factoryHandlers != null )
			{
				// Handlers are consulted only when Type.GetType finds nothing, in registration
				// order; the first one returning an ICommBase wins.
				foreach( CreateCommHandler handler in m_factoryHandlers )
				{
					comm = handler(type);
					if( comm is ICommBase )
						break;
				}
			}

			return (ICommBase)comm;
		}

		static public Type GetCommType(string type)
		{
			// Unlike GetComm, an override here is applied once without recursion, and the
			// best-instance map is not consulted.
			if( s_globalTypeLabels.ContainsKey(type) )
				return GetCommType(s_globalTypeLabels[type]);

			if( s_globalTypeOverrides.ContainsKey(type) )
				type = s_globalTypeOverrides[type];

			foreach( Assembly assembly in m_assemblies )
			{
				// Lookup ignores case (third argument true) and does not throw; the first
				// registered assembly holding a match wins.
				Type found = assembly.GetType(type, false, true);
				if( found != null )
					return found;
			}
			
			return null;
		}

		static public Dictionary<string, List<Type>> GetAllAvailableCommTypes<T>() where T : ICommBase
		{
			// Results are keyed by assembly full name; assemblies with no matching type are left
			// out.
			Dictionary<string, List<Type>> returnVal = new Dictionary<string, List<Type>>();

			foreach( Assembly assembly in m_assemblies )
			{
				List<Type> types = new List<Type>();
				string name = assembly.GetName().FullName;

				if( !returnVal.ContainsKey(name) )
				{
					foreach( Type t in assembly.GetTypes() )
					{
						Type find = typeof(T);

						bool derivesFrom = t.IsSubclassOf(find);
						Type[] inherits = t.GetInterfaces();

						if( t.IsClass && !t.IsAbstract )
						{
							// Only concrete classes count; GetInterfaces also lists inherited
							// interfaces, so a class implementing T through a base class is
							// included.
							if( derivesFrom || inherits.Contains(find) )
								types.Add(t);
						}
					}

					if( types.Count > 0 )
						returnVal.Add(assembly.GetName().FullName, types);
				}
			}

			return returnVal;
		}

		/// <summary>
		/// Creates an ICommBase from the supplied XML, defined by the CommContext.
		/// </summary>
		/// <param name="commXML">Either a filename or a block of XML (XML determined by the ICommContext)</param>
		/// <param name="context">Custom tag container to parse XML into internal bits</param>
		//NOT FUNCTIONAL
		static public ICommBase CreateCommFromStream(object commXML, ICommContext context)
		{
			StateBuilder stateRead = new StateBuilder();

			stateRead.InitiateStateAsSAXInMemory(context);
			stateRead.SetStream(commXML, context);
			return null;
		}

		/// <summary>
		/// Creates an ICommBase from a string of XML that was derived from comm.State
		/// </summary>
		static public ICommBase CreateCommFromString(ref string commXML)
		{
			// The fragment is wrapped in a "Comms" root so the document container parses it and
			// hands back its first child; "<X/>" becomes "<Comms><X/></Comms>". The ref string is
			// not changed.
			return new Containers.DocumentComm() { State = string.Format("<{0}>{1}</{0}>", "Comms", commXML) }[0];
		}

		/// <summary>
		/// Uses the SAX builder to load from disk, using a fileName that is loaded in as the context.XMLString.
		/// </summary>
		/// <returns>The loaded object.</returns>
		static public ICommBase LoadCommFromDisk(string path, ICommContext context)
		{
			// Null comes back when the file is missing, no type name was read, or the builder is
			// not left in Reading status; the builder is retired on every path that created it.
			if( File.Exists(path) )
			{
				StateBuilder state = new StateBuilder();

				string type = state.InitiateStateAsSAXAndGetType(path, context);

				if( !string.IsNullOrEmpty(type) && state.Status == StateBuilder.BuilderStatusType.Reading )
				{
					ICommBase comm = GetComm(type);
					comm.SetState(state, null, context);

					state.Retire(true, context);
					return comm;
				}
				state.Retire(true, context);
			}
			return null;
		}

		/// <summary>
		/// Save objects to disk using StateBuilder under the CommContext specified by context.
		/// </summary>
		/// <param name="path">File to save to.</param>
		/// <param name="comm">The comm to save to disk.</param>
		/// <param name="context">The comm context to use.</param>
		static public void SaveCommToDisk(string path, ICommBase comm, ICommContext context)
		{
			// The builder is filled with Storage state and retired first; the written file comes
			// from comm.State, encoded as UTF-8.
			StateBuilder state = new StateBuilder();
			state.InitiateStateAsSAX(path, false, context);
			comm.GetState(state, StateTypes.Storage, null, context);

			state.Retire(true, context);

			File.WriteAllText(path, comm.State, UTF8Encoding.UTF8);
		}

		static public Dictionary<string, List<string>> GetAvailableMethodsForComm(ICommBase comm)
		{
			return GetAvailableMethodsForType(comm.GetType());
		}

		static public bool IsComm(Type type)
		{
			// Matching is by name, so any type implementing an interface named "ICommBase"
			// qualifies, whatever its namespace.
			return IsOfType(type, "ICommBase");
		}

		static public bool IsCommTypeOfType(string commType, string isofCommType)
		{
			Type type = CommFactory.GetCommType(commType);
			return type != null && IsOfType(type, isofCommType);
		}

		static public bool IsOfType(Type type, string typeName)
		{
			// A label is followed recursively, while an override only renames typeName once before
			// the cache lookup.
			if( s_globalTypeLabels.ContainsKey(typeName) )
				return IsOfType(type, s_globalTypeLabels[typeName]);

			if( s_globalTypeOverrides.ContainsKey(typeName) )
				typeName = s_globalTypeOverrides[typeName];

			CBPair<Type, string> type_name_pair = new CBPair<Type, string>(type, typeName);

			if( s_isOfTypeCache.ContainsKey(type_name_pair) )
				return s_isOfTypeCache[type_name_pair];

			// A short name or a full name both match, checked on the type itself, then on each of
			// its interfaces, then up the base-class chain.
			bool result = type.Name == typeName || type.FullName == typeName;
			if( !result )
			{
				foreach( Type iface in type.GetInterfaces() )
				{
					if( iface.Name == typeName || iface.FullName == typeName )
					{
						result = true;
						break;
					}
				}

				if( !result )
				{
					Type baseType = type.BaseType;
					// Recursing caches the result for each base type too, so later checks on those
					// types are lookups.
					if( baseType != null )
						result = IsOfType(baseType, typeName);
				}
			}

			s_isOfTypeCache[type_name_pair] = result;

			return result;
		}

		static public Dictionary<string, List<string>> GetAvailableMethodsForType(Type commType)
		{
			Dictionary<string, List<string>> returnList = new Dictionary<string, List<string>>();

			MethodInfo[] info = commType.GetMethods();

			foreach( MethodInfo method in info )
			{
				// The array returned holds only LaunchableMethodAttribute instances, so the as
				// cast yields a typed array; false limits the search to attributes on the method
				// itself.
				Object attribute = method.GetCustomAttributes(typeof(LaunchableMethodAttribute), false);
				LaunchableMethodAttribute[] launchAttributes = attribute as LaunchableMethodAttribute[];

				if( launchAttributes.Length > 0 )
				{
					// Only the first attribute's Group is used, and overloads add their shared
					// name once each.
					string group = launchAttributes[0].Group;

					if( !returnList.ContainsKey(group) )
						returnList[group] = new List<string>();

					returnList[group].Add(method.Name);
				}
			}

			return returnList;
		}

		static public List<CBPair<Type, string>> GetAvailableMethodArgsForComm(ICommBase comm, string methodName)
		{
			return GetAvailableMethodArgsForType(comm.GetType(), methodName);
		}

		static public List<CBPair<Type, string>> GetAvailableMethodArgsForType(Type type, string methodName)
		{
			List<CBPair<Type, string>> list = new List<CBPair<Type, string>>();

			MethodInfo[] info = type.GetMethods();
			MethodInfo myMethod = null;

			foreach( MethodInfo method in info )
			{
				Object attribute = method.GetCustomAttributes(typeof(LaunchableMethodAttribute), false);
				LaunchableMethodAttribute[] launchAttributes = attribute as LaunchableMethodAttribute[];

				if( launchAttributes.Length > 0 )
				{
					// methodName may be a bare name or a signature-like string: "Run(int a)"
					// matches a launchable method named Run. The first match in GetMethods order
					// is taken, and that order is not specified.
					if( method.Name == methodName || methodName.StartsWith(method.Name + "(") )
					{
						myMethod = method;
						break;
					}
				}
			}

			if( myMethod == null )
				return list;

			foreach( ParameterInfo param in myMethod.GetParameters() )
				list.Add(new CBPair<Type, string>(param.ParameterType, param.Name));

			return list;
		}

		static public CBPair<Type, string> GetReturnArgForComm(ICommBase comm, string methodName)
		{
			return GetReturnArgForType(comm.GetType(), methodName);
		}

		static public CBPair<Type, string> GetReturnArgForType(Type type, string methodName)
		{
			CBPair<Type, string> arg = new CBPair<Type, string>();

			MethodInfo[] info = type.GetMethods();
			MethodInfo myMethod = null;

			foreach( MethodInfo method in info )
			{
				Object attribute = method.GetCustomAttributes(typeof(LaunchableMethodAttribute), false);
				LaunchableMethodAttribute[] launchAttributes = attribute as LaunchableMethodAttribute[];

				// Only an exact name matches here, unlike the "(" form accepted for arguments;
				// when nothing matches, the pair is returned as constructed.
				if( launchAttributes.Length > 0 && method.Name == methodName )
				{
					myMethod = method;
					break;
				}
			}

			if( myMethod != null )
			{
				ParameterInfo param = myMethod.ReturnParameter;
				arg.First = param.ParameterType;
				arg.Second = param.Name;
			}

			return arg;
		}

		static public object RunMethod(ICommBase comm, string methodName, List<object> args)
		{
			Type type = comm.GetType();
			List<Type> argTypes = new List<Type>();

			object result = new object();

			foreach( object arg in args )
			{
				if( arg == null )
					return false;

				argTypes.Add(arg.GetType());
			}

			// The public method is chosen by name together with the runtime types of the
			// arguments, so values must be non-null to supply a type.
			MethodInfo method = type.GetMethod(methodName, argTypes.ToArray());
			if( method != null )
				result = method.Invoke(comm, args.ToArray());

			// When no method matches, the result is a fresh plain object rather than null; a void
			// method invoked through reflection returns null.
			return result;
		}

		static public ICommBase ConvertToComm(object obj)
		{
			ICommBase result = null;
			// An existing comm is duplicated under its own name and returned early, so its
			// Description is not overwritten.
			if( obj is ICommBase )
				return ((ICommBase)obj).Duplicate(((ICommBase)obj).Name);
			else if( obj is Int16 )
				result = new Atoms.IntegerComm() { Name = "Int16 Value", Value = (int)(Int16)obj };
			else if( obj is Int32 )
				result = new Atoms.IntegerComm() { Name = "Int32 Value", Value = (int)obj };
			else if( obj is Int64 )
				result = new Atoms.IntegerComm() { Name = "Int64 Value", Value = (int)(Int64)obj };
			else if( obj is float )
				result = new Atoms.DoubleComm() { Name = "Single Value", Value = (double)(float)obj };
			else if( obj is double )
				result = new Atoms.DoubleComm() { Name = "Double Value", Value = (double)obj };
			else if( obj is bool )
				result = new Atoms.BoolComm() { Name = "Boolean Value", Value = (bool)obj };
			else if( obj is string )
				result = new Atoms.StringComm() { Name = "String Value", Value = (string)obj };
			else if( obj is Dictionary<string, List<string>> )
			{
				Dictionary<string, List<string>> t = obj as Dictionary<string, List<string>>;
				result = new Atoms.StringComm() { Name = "Named List Value", Value = DataUtilities.GetNamedDataFromDictionary(t) };
			}
			else if( obj is CBTriple<double> )
				result = new AtomLists.TripletComm((CBTriple<double>)obj) { Name = "Vector" };
			else if( obj is System.Collections.ICollection )
			{
				Containers.SimpleContainerComm c;
				result = c = new Containers.SimpleContainerComm() { Name = "Collection" };

				System.Collections.ICollection collect = (System.Collections.ICollection)obj;
				// Each element is converted recursively; a null element falls through to the last
				// branch and becomes a "NULL" string comm.
				foreach( object subobj in collect )
				{
					ICommBase comm = CommFactory.ConvertToComm(subobj);
					if( comm != null )
						c.Add(comm);
				}
			}
			else if( obj is System.Collections.IEnumerable )
			{
				Containers.SimpleContainerComm c;
				result = c = new Containers.SimpleContainerComm() { Name = obj.GetType().Name };

				System.Collections.IEnumerable enumerable = (System.Collections.IEnumerable)obj;

				System.Collections.IEnumerator e = enumerable.GetEnumerator();
				while( e.MoveNext() )
				{
					ICommBase comm = CommFactory.ConvertToComm(e.Current);
					if( comm != null )
						c.Add(comm);
				}
			}
			else if( obj is Enum )
				result = new Atoms.StringComm() { Name = "Enum Value", Value = obj.ToString() };
			else if( obj is ICBPair )
			{
				Containers.SimpleContainerComm c = new Containers.SimpleContainerComm() { Name = "Pair" };
				ICBPair pair = (ICBPair)obj;
				// Pair and triple members become named children "First", "Second" and "Third",
				// each converted recursively.
				c.Add("First", ConvertToComm(pair.FirstObject));
				c.Add("Second", ConvertToComm(pair.SecondObject));

				result = c;
			}
			else if( obj is ICBTriple )
			{
				Containers.SimpleContainerComm c = new Containers.SimpleContainerComm() { Name = "Triple" };
				ICBTriple triple = (ICBTriple)obj;
				c.Add("First", ConvertToComm(triple.FirstObject));
				c.Add("Second", ConvertToComm(triple.SecondObject));
				c.Add("Third", ConvertToComm(triple.ThirdObject));

				result = c;
			}
			else if( obj is FieldInfoPacket )
			{
				Containers.SimpleContainerComm c = new Containers.SimpleContainerComm();
				c.Name = ((FieldInfoPacket)obj).FieldName;

				c.Add("ProperName", ConvertToComm(((FieldInfoPacket)obj).ProperName));
				c.Add("ProperNameShort", ConvertToComm(((FieldInfoPacket)obj).ProperNameShort));
				c.Add("TypeName", ConvertToComm(((FieldInfoPacket)obj).FieldType));

				// "Value" is added only when present, while the three descriptive fields are
				// always added.
				if( ((FieldInfoPacket)obj).Value != null )
					c.Add("Value", ConvertToComm(((FieldInfoPacket)obj).Value));

				result = c;
			}
			else
				result = new Atoms.StringComm() { Name = "Unhandled Value", Value = (obj != null) ? obj.ToString() : "NULL" };

			// Records the runtime type name, so converting 5 gives Description "System.Int32"; a
			// null input gives "NULL".
			result.Description = ((obj != null) ? obj.GetType().FullName : "NULL");
			return result;
		}
	}
}

using System;
using System.Collections.Generic;
using System.Reflection;

namespace Welvoro.Comm.Utils
{
    /// <summary>
    /// Holds C# script implementations keyed by script name.  Registration makes the
    /// name resolve to a statically-compiled <see cref="ScriptEntry"/>.
    /// </summary>
    public static class CompiledScripts
    {
        public static void Register(string name, Func<ScriptEntry> factory)
        {
            lock (s_lock)
            {
                s_factories[name] = factory;
            }
        }

        /// <summary>
        /// Register every <see cref="ScriptEntry"/> subclass in the assembly that
        /// carries a <see cref="CompiledScriptAttribute"/>, instantiating it via its
        /// public parameterless constructor.  Each assembly is scanned once.
        /// </summary>
        public static void RegisterAssembly(Assembly assembly)
        {
            lock (s_lock)
            {
                if (!s_scanned.Add(assembly))
                {
                    return;
                }
            }

            Type[] types;
            try
            {
                types = assembly.GetTypes();
            }
            catch (ReflectionTypeLoadException ex)
            {
                types = ex.Types;
            }

            foreach (Type type in types)
            {
                try
                {
                    if (type == null || type.IsAbstract || !typeof(ScriptEntry).IsAssignableFrom(type))
                    {
                        continue;
                    }
                }
                catch (TypeLoadException)
                {
                    // A type with a field whose type cannot load here (Mono has no
                    // WindowsFormsIntegration, for one) is no script entry.
                    continue;
                }
                CompiledScriptAttribute attr = type.GetCustomAttribute<CompiledScriptAttribute>();
                if (attr == null)
                {
                    continue;
                }
                Type entryType = type;
                Register(attr.Name, () => (ScriptEntry)Activator.CreateInstance(entryType));
            }
        }

        public static bool IsRegistered(string name)
        {
            lock (s_lock)
            {
                return name != null && s_factories.ContainsKey(name);
            }
        }

        public static bool TryCreate(string name, out ScriptEntry entry)
        {
            entry = null;
            if (name == null)
            {
                return false;
            }
            Func<ScriptEntry> factory;
            lock (s_lock)
            {
                if (!s_factories.TryGetValue(name, out factory))
                {
                    return false;
                }
            }
            entry = factory();
            return entry != null;
        }

        private static readonly Dictionary<string, Func<ScriptEntry>> s_factories =
            new Dictionary<string, Func<ScriptEntry>>(StringComparer.Ordinal);
        private static readonly HashSet<Assembly> s_scanned = new HashSet<Assembly>();
        private static readonly object s_lock = new object();
    }
}

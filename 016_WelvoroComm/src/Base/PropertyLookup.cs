using System;
using System.Collections.Generic;
using System.Reflection;

namespace Welvoro.Comm.Base
{
    /// <summary>
    /// Finds a public instance property of a type by name, and keeps what it found per type and
    /// name so that the reflection lookup runs once. Returns null when the type has no such property.
    /// </summary>
    public static class PropertyLookup
    {
        private static readonly Dictionary<Type, Dictionary<string, PropertyInfo>> s_cache = new Dictionary<Type, Dictionary<string, PropertyInfo>>();

        public static PropertyInfo GetPropertyCached(Type type, string name)
        {
            if (type == null || string.IsNullOrEmpty(name))
                return null;
            lock (s_cache)
            {
                Dictionary<string, PropertyInfo> byName;
                if (!s_cache.TryGetValue(type, out byName))
                {
                    byName = new Dictionary<string, PropertyInfo>();
                    s_cache[type] = byName;
                }
                PropertyInfo property;
                if (!byName.TryGetValue(name, out property))
                {
                    // A name declared again in a derived class (new) is found once, most derived first.
                    try
                    {
                        property = type.GetProperty(name);
                    }
                    catch (AmbiguousMatchException)
                    {
                        for (Type t = type; t != null && property == null; t = t.BaseType)
                            property = t.GetProperty(name, BindingFlags.Public | BindingFlags.Instance | BindingFlags.DeclaredOnly);
                    }
                    byName[name] = property;
                }
                return property;
            }
        }
    }
}

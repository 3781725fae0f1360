using System;

namespace Welvoro.Comm.Utils
{
    /// <summary>
    /// Marks a <see cref="ScriptEntry"/> subclass as a compiled script registered under the given name.
    /// </summary>
    [AttributeUsage(AttributeTargets.Class, AllowMultiple = false)]
    public sealed class CompiledScriptAttribute : Attribute
    {
        public string Name { get; }

        public CompiledScriptAttribute(string name)
        {
            Name = name;
        }
    }
}

#if !WELVORO_COMM_EXPORT_ASSEMBLIES
namespace System.Runtime.CompilerServices
{
    [AttributeUsage(AttributeTargets.Module, AllowMultiple = false, Inherited = false)]
    sealed class RefSafetyRulesAttribute : Attribute
    {
        public readonly int Version;
        public RefSafetyRulesAttribute(int version)
        {
            Version = version;
        }
    }
}
#endif


#if !WELVORO_COMM_EXPORT_ASSEMBLIES
namespace Microsoft.CodeAnalysis
{
    internal sealed class EmbeddedAttribute : System.Attribute
    {
        public EmbeddedAttribute() { }
    }
}
#endif

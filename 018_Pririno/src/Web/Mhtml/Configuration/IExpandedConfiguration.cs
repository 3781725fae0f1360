using System.Xml;

namespace Pririno.Web.Mhtml.Configuration
{
    /// <summary>
    /// Provides support for executing object-dependent configuration evaluations.
    /// </summary>
    public interface IExpandedConfiguration
    {
        /// <summary>
        /// Implementers read their own settings from the given node.
        /// </summary>
        void InitializeContext(XmlNode context);
    }
}

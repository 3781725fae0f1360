using System;
using System.Collections.Generic;

using Pririno.MhtmlLib.Media.Artifacts;

namespace Pririno.MhtmlLib.Media.Resolvers
{
  public abstract class LinkResolverBase : ILinkResolver
  {
    /// <summary>
    /// Search the documnet content for resource references
    /// </summary>
    /// <param name="contentData">A text aritfact in which to search for referenced resources</param>
    /// <param name="baseUrl">The base Url from which to create absolute resource links</param>
    /// <returns>Collection of absolute links</returns>
    public abstract LinkIdentification[] LocateReferences(TextArtifact contentData, Uri baseUrl);

    /// <summary>
    /// This event is fired for each new hyperlink found
    /// </summary>
    public event HyperlinkFoundEventHandler HyperlinkFound;

    /// <summary>
    /// Fire this event to notify our helpers
    /// </summary>
    protected void OnHyperlinkFound(HyperlinkFoundEventArgs ea){
      // Resolvers in this static chain are shared process-wide, so handlers attached to an
      // instance fire for every document it scans.
      if (HyperlinkFound != null) {
          HyperlinkFound(this, ea);
      }
    }

    /// <summary>
    /// Register an instance of a link resolver with the base class container.
    /// A "name" or "alias"-like string is used for registration to allow for 
    /// multiple registrations of each instance.
    /// </summary>
    /// <param name="name">A unique name for instance of a link resolver in the chain.</param>
    /// <param name="linkResolver">An instance of a link resolver implementation.</param>
    /// <exception cref="ArgumentNullException"></exception>
    public static void Register(string name, ILinkResolver linkResolver){
      // An empty name throws ArgumentException, not ArgumentNullException, despite what the XML
      // doc says.
      if (String.IsNullOrEmpty(name))
        throw new ArgumentException("name");

      if (linkResolver == null)
        throw new ArgumentNullException("linkResolver");

      // The names are not checked for uniqueness; Unregister removes only the first match.
      m_nameLst.Add(name);
      m_resolverLst.Add(linkResolver);
    }

    /// <summary>
    /// Unregister a resolver from the static chain
    /// </summary>
    /// <param name="name"></param>
    public static void Unregister(string name){
      if (String.IsNullOrEmpty(name))
        throw new ArgumentException("name");

      // An unknown name gives -1, and RemoveAt then throws ArgumentOutOfRangeException.
      int index = m_nameLst.IndexOf(name);      
      // Both lists are removed at the same index, so they must always be changed together.
      m_nameLst.RemoveAt(index);
      m_resolverLst.RemoveAt(index);
    }

    public static ILinkResolver[] RegisteredResolvers{
      get{
        // A copy is returned, so callers cannot change the chain through it.
        return m_resolverLst.ToArray();
      }
    }

    /// <summary>
    /// These static lists have no locking, so concurrent registration is not guarded.
    /// </summary>
    private static List<string> m_nameLst = new List<string>();
    private static List<ILinkResolver> m_resolverLst = new List<ILinkResolver>();
  }
}

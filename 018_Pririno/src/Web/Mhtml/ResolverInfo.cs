using System;
using Pririno.MhtmlLib.Media.Handlers;
using Pririno.MhtmlLib.Media.Artifacts;

namespace Pririno.Web.Mhtml
{
  /// <summary>
  /// Holds an instance of a link resolver together with its name
  /// </summary>
  public class ResolverInfo
  {    
    /// <summary>
    /// The name defaults to empty rather than null so callers can compare it without a null check.
    /// </summary>
    public String Name = "";
    public Pririno.MhtmlLib.Media.Resolvers.ILinkResolver Resolver = null; 
  }
}

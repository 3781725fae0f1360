using System;
using Pririno.MhtmlLib.Media.Artifacts;

namespace Pririno.MhtmlLib.Media.Resolvers
{
    /// <summary>
    /// Provies a method for resolving references to linked resources in
    /// an artifact.
    /// </summary>
	public interface ILinkResolver
	{
        /// <summary>
        /// baseUrl is passed alongside the content so that relative links can be resolved against
        /// it.
        /// </summary>
        LinkIdentification[] LocateReferences(TextArtifact contentData, Uri baseUrl);
	}
}

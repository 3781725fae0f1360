/*
 * Declares a public class whose only member is a parameterless constructor.
 */
using Pririno.MhtmlLib.Media.Artifacts;
using Pririno.MhtmlLib.Media.Resolvers;

namespace Pririno.Web.Mhtml
{
	public class ReferenceSubsituteHandler
	{
		public ReferenceSubsituteHandler()
		{
			
		}
	}
}

/*
 * Two named modes; MhtmlDocument's ReferenceMode getter returns ReferenceByLocation.
 */
namespace Pririno.Web.Mhtml
{
	public enum ReferenceMode
	{
		ReferenceByLocation,
		ReferenceByIdentifier,
	}
}

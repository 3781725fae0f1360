 
/*
 * Declares a contract with a single parameterless Transform method returning bool.
 */
namespace Pririno.Web.Mhtml
{
	public interface IContentDecorator
	{
		bool Transform();
	}
}

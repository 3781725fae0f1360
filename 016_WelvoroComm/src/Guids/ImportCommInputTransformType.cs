/*
 * Import input formats and transform kinds; XML and XSL are each 0.
 */
namespace Welvoro.Comm.Guids
{
    public enum ImportCommInputType { XML, CSV, CSO }

    public enum ImportCommTransformType { XSL, Direct }
}

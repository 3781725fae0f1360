namespace Welvoro.Comm.Extensions
{
    /**
     * \brief A data signatory for the root document.
     */
    public class RootDocumentDataSignatory : DataSignatory, IRootDocumentDataSignatory
    {
    }
}

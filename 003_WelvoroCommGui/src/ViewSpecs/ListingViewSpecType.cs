/*
 * Lists the listing view styles with explicit numbers, so a default-initialized value means
 * Automatic.
 */
namespace Welvoro.Comm.Gui.ViewSpecs
{
    public enum ListingViewSpecType
    {
        Automatic = 0,
        ListBox = 1,
        FormattedText = 2,
        LayoutTable = 3,
        DataGrid = 4
    }
}

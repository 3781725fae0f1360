/*
 * Adds no members; it behaves exactly as ActionPathPropertyApply under its own type name.
 */
namespace Welvoro.Comm.Gui.Actions
{
    public class ActionApplyStateSpec : ActionPathPropertyApply
    {
    }
}

/*
 * Adds no members to ExpressionOp; the spec operators in this namespace derive from it.
 */
namespace Welvoro.Comm.Gui.Expressions
{
    using Welvoro.Comm.Expressions;


    public class SpecExpOp : ExpressionOp
    {
    }
}

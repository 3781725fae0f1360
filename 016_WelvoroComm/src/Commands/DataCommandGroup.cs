/*
 * A command group that adds no behaviour of its own to CommandGroup.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;



namespace Welvoro.Comm.Commands
{
    public class DataCommandGroup : CommandGroup
    {
        public DataCommandGroup()
            : base()
        {
        }
    }
}

/*
 * A plain carrier for a command's name, target, group, mode and data, with the context and sender
 * held as strings; every field is public and starts unset.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Commands
{
    public class ArgPacket
    {
        public string CommandName;
        public string Target;
        public string Group;
        public CommandMode Mode;
        public DictionaryProxy<string, object> Data;
        public string Context;
        public string Sender;

        public ArgPacket()
        {
        }
    }
}

/*
 * Declares a template group where templates are added one at a time and run by name to produce a
 * string.
 */
using Welvoro;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;

namespace Welvoro.Comm.Containers
{
    public interface ITemplateGroupComm : IGuidComm
    {
        void AddTemplate(ITemplateComm template);

        string RunTemplate(string name);
    }
}

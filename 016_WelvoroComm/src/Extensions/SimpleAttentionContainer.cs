/*
 * An attention container specialized to IDocumentComm items, with only a constructor that defers
 * to the base.
 */
using Welvoro.Comm.Containers;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Extensions
{
    public class SimpleAttentionContainer: ApplicationAttentionContainer<IDocumentComm>
    {
        public SimpleAttentionContainer():base()
        {
        }
    }
}

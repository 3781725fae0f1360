/*
 * Adds a persisted free-text Category to the generic attention container and has no behaviour
 * beyond storing it.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using System.ComponentModel;

namespace Welvoro.Comm.Extensions
{
    public class CategorizedAttentionContainer<T> : ApplicationAttentionContainer<T>, ICatagorizedAttentionContainer<T>
        where T : IDocumentComm
    {
        private string m_category;
        [StateProperty(FieldTypes.Text)]
        [Category("CategorizedAttentionContainer"),
        Description("")]
        public virtual string Category { get { return m_category; } set { m_category = value; } }
    }
}

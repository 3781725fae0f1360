/*
 * A GUID-bearing container that holds only templates and runs one by name in its document's
 * current context.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Extensions;

namespace Welvoro.Comm.Containers
{
    public class TemplateGroupComm : GuidComm, ITemplateGroupComm
    {
        #region ITemplateGroupComm Members
        [LaunchableMethod("Container")]
        public void AddTemplate(ITemplateComm template)
        {
            Add(template);
        }
        /// <summary>
        /// Items that are not ITemplateComm are dropped silently.
        /// </summary>
        public override void Add(ICommBase itemComm)
        {
            if (itemComm is ITemplateComm)
            {
                base.Add(itemComm);
            }
        }
        /// <summary>
        /// The template must exist under name and an IDocumentComm ancestor must exist.
        /// </summary>
        public string RunTemplate(string name)
        {

            return ((ITemplateComm)this[name]).Process(this.GetCommParent<IDocumentComm>().CurrentContext);
        }

        #endregion
    }
}

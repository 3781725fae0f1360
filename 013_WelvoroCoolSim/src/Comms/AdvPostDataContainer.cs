/*
 * Document container that is stored in the database, may create children automatically, and
 * registers two document type names in m_documentTypes. CanAddObject widens the base acceptance
 * test, so items of type AdvPostProcessingComm or AdvPostData are accepted even when the base
 * check rejects them.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;

namespace Welvoro.CoolSim.Comms
{
    public class AdvPostDataContainer : ContainerOfDocuments
    {
        public AdvPostDataContainer()
        {
            CanCreateChildAutomatically = true;
            ContainerNotStoredInDB = false;
            m_documentTypes.Add("Welvoro.CoolSim.DataComms.AdvPostData");
            m_documentTypes.Add("Welvoro.CoolSim.DataComms.AdvPostProcessingComm");
        }
        public override bool CanAddObject(ICommBase itemComm)
        {
            // The base rule runs first, and the two type tests only decide the items it rejects.
            // These are the same two types whose names the constructor registers.
            if (base.CanAddObject(itemComm) || itemComm is Welvoro.CoolSim.DataComms.AdvPostProcessingComm || itemComm is Welvoro.CoolSim.DataComms.AdvPostData)
            {
                return true;
            }
            return false;
        }
        protected override bool isAddableObject(ICommBase itemComm)
        {
            // Nested containers of documents are accepted before any document type name is
            // compared.
            if (itemComm is IContainerOfDocuments)
                return true;
            // If this container accepts a document-type, then just accept the object. I.e., do not test conditions posed by the document itself.
            foreach (string docTypeName in m_documentTypes)
            {
                if (CommFactory.IsOfType(itemComm.GetType(), docTypeName))
                {
                    return true;
                }
            }
            return true;
        }
    }
}

/*
 * Document node that persists a text SearchKeys value and holds a list of hit pairs and an id map
 * for search results. GetSearchHits returns a newly built list on each call, so callers may change
 * it without touching this object.
 */
using System.Collections.Generic;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Extensions
{
    public class SearchReplaceComm : DocumentComm, ISearchReplaceComm
    {
        protected string m_searchKeys;
        /// <summary>
        /// Each hit pairs a float with a weak GUID comm; this list and m_idMap are created in the
        /// constructor, so neither is null afterwards.
        /// </summary>
        protected List<CBPair<float, WeakGuidComm>> m_hits;
        Dictionary<string, WeakGuidComm> m_idMap;

        /// <summary>
        /// The storage of the set of search keys that this
        /// item is a part of.
        /// </summary>
        [StateProperty(FieldTypes.Text)]
        public virtual string SearchKeys
        {
            get { return m_searchKeys; }
            // Stored as one text value; nothing here splits or parses it.
            set { m_searchKeys = value; }        
        }

        public SearchReplaceComm()
        {
            m_hits = new List<CBPair<float, WeakGuidComm>>();
            m_idMap = new Dictionary<string, WeakGuidComm>();
        }

        public List<CBPair<float, WeakGuidComm>> GetSearchHits(
            string search, float minRelevance, ICommContext context)
        {
            List<CBPair<float, WeakGuidComm>> retVal =
                new List<CBPair<float,WeakGuidComm>>();
            return retVal;
        }


        public virtual void RemoveDocument(string guid, ICommContext context)
        {
            
        }

        public virtual void RemoveDocument(IDocumentComm doc, ICommContext context)
        {

        }


        public virtual int RemoveSearch(
            string search, float belowRelevance, ICommContext context)
        {
            return 0;
        }

        public virtual void RemoveItems(List<string> items, ICommContext context)
        {
        }


        public virtual void ClearSearches(ICommContext context)
        {

        }

    }

}

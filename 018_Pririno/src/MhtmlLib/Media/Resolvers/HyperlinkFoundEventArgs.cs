using System;

namespace Pririno.MhtmlLib.Media.Resolvers
{
    public class HyperlinkFoundEventArgs
    {
        //  URL that was found.
        private Uri m_url = null;


        public HyperlinkFoundEventArgs(Uri url)
        {
            m_url = url;
        }

        /// <summary>
        /// Link that was located.
        /// </summary>
        public Uri HyperlinkLocated
        {
            get { return m_url; }
        }
    }
}

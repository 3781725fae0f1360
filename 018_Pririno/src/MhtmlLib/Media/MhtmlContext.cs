/*
 * Each new context gets its own empty GraphCollection, kept as a private page map.
 */
using Pririno.MhtmlLib.Collections;

namespace Pririno.MhtmlLib.Media
{
    public class MhtmlContext
    {
        private GraphCollection m_pageMap = new GraphCollection();

        public MhtmlContext()
        {
        }
    }
}

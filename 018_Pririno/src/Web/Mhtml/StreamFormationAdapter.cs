using Pririno.MhtmlLib;
using Pririno.MhtmlLib.IO;

namespace Pririno.Web.Mhtml
{
    /// <summary>
    /// Responsible for transforming web documents into mht objects.
    /// </summary>
    public class StreamFormationAdapter
    {
        /// <summary>
        /// Initialize the adapter instance.
        /// </summary>
        public StreamFormationAdapter()
        {
        }
    }
}
